' Builds the settings form by running the designer setup first, then copying three offset settings
' from MultiPallet into this form's fields.
Partial Public Class FrmEinstellungen
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        myStartOffset = MultiPallet.DefinedOffset
        useMPDefOffset = MultiPallet.UseDefinedOffset
        usePresetOffset = MultiPallet.PresetDefinedOffset

    End Sub

End Class
