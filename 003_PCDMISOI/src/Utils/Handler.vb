Namespace Utils

#Region "class TlpHelper"

Public Class TlpHelper
    Property Row As List(Of TlpCells)
    Property Col As List(Of TlpCells)
End Class
Public Class TlpCells
    Property Index As Integer
    Property Show As Boolean
    Property Original As Integer
    Public Overrides Function ToString() As String
        ' The order is Index, Original, Show, not declaration order.
        Return String.Format("{0}; {1}; {2}", Index, Original, Show)
    End Function
End Class
#End Region

Public Module Mdl_Handler

#Region "RecolorImage"
    ''' <summary>
    ''' The sender must be a PictureBox. DimGray and White are swapped in its image on each change.
    ''' </summary>
    Public Sub MenuItem_EnabledChanged(sender As Object, e As EventArgs)
        Dim pb As PictureBox = sender
        pb.Image = If(pb.Enabled, RecolorImage(pb.Image, Color.DimGray, Color.White), RecolorImage(pb.Image, Color.White, Color.DimGray))
    End Sub
#End Region

#Region "ChangeColor"
    Public Sub Control_MouseMove(sender As Object, e As MouseEventArgs)
        Dim lb As Control = TryCast(sender, Control)
        ' 0.6 moves the parent colour 20 % toward white. A channel of 100 becomes 131.
        If lb?.Enabled Then lb.BackColor = ChangeColor(CType(lb.Parent, Control).BackColor, 0.6)
    End Sub

    Public Sub Control_MouseLeave(sender As Object, e As EventArgs)
        Dim lb As Control = TryCast(sender, Control)
        If lb?.Enabled Then lb.BackColor = Color.Transparent
    End Sub

    ''' <summary>
    ''' 0.5 keeps the colour. Higher values blend toward white, lower ones scale toward black. Alpha
    ''' is kept.
    ''' </summary>
    Private Function ChangeColor(Col As Color, percent As Double) As Color
        Select Case percent
            Case 0.5
                Return Col
            Case Is > 0.5
                Return Color.FromArgb(Col.A, CInt((255 - Col.R) * ((percent - 0.5) * 2) + Col.R), CInt((255 - Col.G) * ((percent - 0.5) * 2) + Col.G), CInt((255 - Col.B) * ((percent - 0.5) * 2) + Col.B))
            Case Else
                Return Color.FromArgb(Col.A, CInt(Col.R * percent * 2), CInt(Col.G * percent * 2), CInt(Col.B * percent * 2))
        End Select
    End Function
#End Region

End Module

End Namespace
