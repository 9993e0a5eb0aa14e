Imports System.Windows.Forms

Namespace CustControl

''' <summary>
''' Represents a custom Panel control with customizable border color and size.
''' </summary>
Public Class CustomPanel
    Inherits Panel

    ''' <summary>
    ''' Private field to store the border color of the Panel.
    ''' </summary>
    Private myBorderCol As Color = Color.FromArgb(0, 151, 186)

    ' Private field to store the size of the border.
    Private myBorderSize As Integer = 1

    ''' <summary>
    ''' Gets or sets the color of the Panel's border.
    ''' </summary>
    Public Property BorderColor As Color
        Get
            Return myBorderCol
        End Get
        Set(value As Color)
            myBorderCol = value
            ' Refresh repaints at once, so the new colour shows immediately.
            Refresh()
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the size of the Panel's border.
    ''' </summary>
    Public Property BorderSize As Integer
        Get
            Return myBorderSize
        End Get
        Set(value As Integer)
            myBorderSize = value
        End Set
    End Property

    ''' <summary>
    ''' Initializes a new instance of the CustomPanel class.
    ''' </summary>
    Public Sub New()
        BorderStyle = BorderStyle.FixedSingle
        ' UserPaint with AllPaintingInWmPaint routes all drawing through OnPaint. Double buffering
        ' stops flicker, and ResizeRedraw repaints the whole panel on resize so the border follows
        ' the new size.
        SetStyle(ControlStyles.AllPaintingInWmPaint _
                 Or ControlStyles.DoubleBuffer _
                 Or ControlStyles.ResizeRedraw _
                 Or ControlStyles.UserPaint, True)
    End Sub

    ''' <summary>
    ''' Paints the Panel with customizable border color and size.
    ''' </summary>
    ''' <param name="e">The paint event arguments.</param>
    <DebuggerStepThrough>
    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        ' The background is filled first so the border is drawn on top of it.
        Using b As New SolidBrush(BackColor)
            e.Graphics.FillRectangle(b, ClientRectangle)
        End Using

        Using p As New Pen(myBorderCol, myBorderSize)
            ' DrawRectangle covers width + 1 pixels, so the -1 keeps the right and bottom edges
            ' visible; a 100x50 client draws from 0 to 99 and 0 to 49.
            e.Graphics.DrawRectangle(p, 0, 0, ClientSize.Width - 1, ClientSize.Height - 1)
        End Using
    End Sub

End Class
End Namespace
