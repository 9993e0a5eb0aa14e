' Holds part of the settings form's state: a bindable list of start-offset entries and two Boolean
' flags.
Imports System.ComponentModel
Imports PCDMIS_OI.Enums
Imports PCDMIS_OI.PalletRun

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmEinstellungen
    Inherits System.Windows.Forms.Form

    'Wird vom Windows Form-Designer benötigt.

    Private myStartOffset As BindingList(Of PalletRun.Cls_StartOffset)
    ''' <summary>
    ''' Fields declared with Dim at class level are Private, so only this form can use them.
    ''' </summary>
    Dim useMPDefOffset As Boolean
    Dim usePresetOffset As Boolean

End Class
