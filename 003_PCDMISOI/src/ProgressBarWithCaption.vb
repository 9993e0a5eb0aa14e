' Draws text over a standard progress bar after the base control paints, showing either the
' computed percentage or a caller-supplied string, centered on one line.
Imports System.ComponentModel
Class ProgressBarWithCaption
    Inherits ProgressBar
    Private Const backgroundName As String = "Open Sans"

    Private ReadOnly flags As TextFormatFlags = TextFormatFlags.HorizontalCenter Or
                                                TextFormatFlags.SingleLine Or
                                                TextFormatFlags.VerticalCenter Or
                                                TextFormatFlags.WordEllipsis

    Public Property DisplayStyle As ProgressBarDisplayText


    Public Property CustomText As String
        Get
            Return _CustomText
        End Get
        Set(value As String)
            _CustomText = value
            ' Forces a repaint so the new text shows at once.
            Invalidate()
        End Set
    End Property


    Private _CustomText As String

    Public Sub New()
        ' Double buffering cuts the flicker from drawing text over the bar.
        SetStyle(ControlStyles.DoubleBuffer Or ControlStyles.AllPaintingInWmPaint, True)
    End Sub

    <DebuggerStepThrough()>
    Protected Overrides Sub WndProc(ByRef m As Message)
        MyBase.WndProc(m)
        ' &HF is WM_PAINT; the text is drawn after the base painting so it stays on top.
        If m.Msg = &HF Then
            Using g As Graphics = Graphics.FromHwnd(Handle), f As New Font(backgroundName, 12)
                If DisplayStyle = ProgressBarDisplayText.Percentage Then
                    ' Nothing is drawn at zero; for example, Value 30 with Maximum 120 shows 25 %.
                    If Value > 0 Then
                        TextRenderer.DrawText(g, $"{CInt(Value / Maximum * 100)} %", f, ClientRectangle, Color.Black, flags)
                    End If
                Else
                    TextRenderer.DrawText(g, CustomText, f, ClientRectangle, Color.Black, flags)
                End If
            End Using
        End If
    End Sub
End Class
