Namespace CustControl

''' <summary>
''' Represents a custom ToolStrip renderer that allows for customizing the selection background and foreground colors.
''' </summary>
Public Class CustomToolStripRenderer
    Inherits ToolStripRenderer

    ' Custom selection background and foreground colors.
    Public Property SelectionBackColor As Color = Color.FromArgb(255, 0, 151, 186)
    Public Property SelectionForeColor As Color = Color.White

    ''' <summary>
    ''' Overrides the rendering of the menu item background to apply custom colors.
    ''' </summary>
    ''' <param name="e">Provides data for the item background rendering event.</param>
    Protected Overrides Sub OnRenderMenuItemBackground(e As ToolStripItemRenderEventArgs)
        ' The Graphics in this event is item-local, so the background rectangle starts at the
        ' origin.
        Dim bounds As Rectangle = New Rectangle(System.Drawing.Point.Empty, e.Item.Size)
        Dim backColor As Color = If(e.Item.Selected, SelectionBackColor, e.Item.BackColor)
        ' These are shared system brushes and must not be disposed. This colour choice ignores
        ' SelectionForeColor.
        Dim foregroundBrush As SolidBrush = CType(If(e.Item.Selected, Brushes.Black, Brushes.White), SolidBrush)

        ' Fill the background rectangle with the chosen back color.
        Using b As New SolidBrush(backColor)
            e.Graphics.FillRectangle(b, bounds)

            ' Draw the item's text with the chosen text color.
            Dim xy As Point = e.Item.Bounds.Location

            If e.Item.Enabled = True Then
                e.Graphics.DrawString(e.Item.Text, e.Item.Font, foregroundBrush, xy)
            Else
                ' Disabled items always draw light grey text, whether selected or not.
                e.Graphics.DrawString(e.Item.Text, e.Item.Font, Brushes.LightGray, xy)
            End If
        End Using
    End Sub


    ''' <summary>
    ''' Overrides the rendering of the menu item text to apply custom foreground color.
    ''' </summary>
    ''' <param name="e">Provides data for the item text rendering event.</param>
    Protected Overrides Sub OnRenderItemText(e As ToolStripItemTextRenderEventArgs)
        ' SelectionForeColor takes effect only here, through the base text rendering.
        e.TextColor = If(e.Item.Selected, SelectionForeColor, e.Item.ForeColor)
        MyBase.OnRenderItemText(e)
    End Sub

End Class
End Namespace
