Imports System.Windows.Forms
Imports Newtonsoft.Json

Imports System.IO
Imports PCDMIS_OI.PalletRun



Namespace Utils
''' <summary>
''' Holds the row and column lists of TlpCells entries.
''' </summary>
Public Class TlpHelper
    Public Property Row As List(Of TlpCells)
    Public Property Col As List(Of TlpCells)
End Class


Public Class TlpCells
    Public Property Index As Integer
    Public Property Show As Boolean
    Public Property Original As Integer

    ''' <summary>
    ''' Formats the cell as "Index; Original; Show", for example "2; 3; True".
    ''' </summary>
    Public Overrides Function ToString() As String
        Return $"{Index}; {Original}; {Show}"
    End Function
End Class

Module Mdl_Handler

    ''' <summary>
    ''' Swaps DimGray and White in the control's current image to match its new Enabled state:
    ''' enabled turns DimGray to White, disabled turns White to DimGray. A PictureBox is handled
    ''' first and returns early, and senders of any other type are ignored.
    ''' </summary>
    Public Sub MenuItem_EnabledChanged(sender As Object, e As EventArgs)
        Dim P = TryCast(sender, PictureBox)
        If P IsNot Nothing Then
            P.Image = If(P.Enabled, RecolorImage(P.Image, Color.DimGray, Color.White), RecolorImage(P.Image, Color.White, Color.DimGray))
            Return
        End If
        Dim B = TryCast(sender, Button)
        If B IsNot Nothing Then
            B.BackgroundImage = If(B.Enabled, RecolorImage(B.BackgroundImage, Color.DimGray, Color.White), RecolorImage(B.BackgroundImage, Color.White, Color.DimGray))
        End If
    End Sub

    ''' <summary>
    ''' Hover colour comes from the parent's back colour through ChangeColor at 0.6, which moves
    ''' each channel 20% of the way to white: a channel of 100 becomes 155 × 0.2 + 100 = 131.
    ''' </summary>
    Public Sub Control_MouseMove(sender As Object, e As MouseEventArgs)
        Dim C = TryCast(sender, Control)
        If C?.Enabled = True Then
            C.BackColor = ChangeColor(C.Parent.BackColor, 0.6)
        End If

    End Sub

    Public Sub Control_MouseLeave(sender As Object, e As EventArgs)
        Dim C = TryCast(sender, Control)
        ' Disabled controls keep their colour; enabled ones go back to transparent when the mouse
        ' leaves.
        If C?.Enabled = True Then
            C.BackColor = Color.Transparent
        End If
    End Sub

    ''' <summary>
    ''' Alpha is kept. At 0.5 the colour is unchanged. Above 0.5 each channel moves toward 255 by
    ''' (percent − 0.5) × 2 of the gap. Below 0.5 each channel is scaled by percent × 2, so 0.25
    ''' halves it.
    ''' </summary>
    Private Function ChangeColor(ByVal Col As Color, ByVal percent As Double) As Color
        Select Case percent
            Case 0.5
                Return Col
            Case Is > 0.5
                Return Color.FromArgb(Col.A,
                                      CInt((255 - Col.R) * ((percent - 0.5) * 2) + Col.R),
                                      CInt((255 - Col.G) * ((percent - 0.5) * 2) + Col.G),
                                      CInt((255 - Col.B) * ((percent - 0.5) * 2) + Col.B))
            Case Else
                Return Color.FromArgb(Col.A,
                                      CInt(Col.R * percent * 2),
                                      CInt(Col.G * percent * 2),
                                      CInt(Col.B * percent * 2))
        End Select
    End Function
End Module



End Namespace
