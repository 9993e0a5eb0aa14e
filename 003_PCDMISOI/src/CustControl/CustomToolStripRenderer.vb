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

        ' Fill the background rectangle with the chosen back color; OnRenderItemText draws the text.
        Using b As New SolidBrush(backColor)
            e.Graphics.FillRectangle(b, bounds)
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
