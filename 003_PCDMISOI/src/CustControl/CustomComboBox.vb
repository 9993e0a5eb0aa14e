Imports System.ComponentModel

Namespace CustControl

''' <summary>
''' Combo box that draws its own coloured border and drop-down arrow over the standard one. The
''' border takes BorderFocusColor while the box has the focus. With EnableMouseScroll off, the mouse
''' wheel does not change the selection.
''' </summary>
Public Class CustomComboBox
    Inherits ComboBox

#Region "Fields"

    Dim myBorderCol As Color = Color.FromArgb(0, 151, 186)
    Dim myBorderFocusCol As Color = Color.FromArgb(27, 60, 68)
    Dim myArrowCol As Color = Color.White
    Dim myBorderSize As Integer = 1
    Dim myEnableMouseScroll As Boolean = True
    Const WM_PAINT As Integer = &HF

#End Region

#Region "Properties"

    <Category("Appearance")>
    Public Property BorderColor() As Color
        Get
            Return myBorderCol
        End Get
        Set(ByVal value As Color)
            myBorderCol = value
            Invalidate()
        End Set
    End Property

    <Category("Appearance")>
    Public Property BorderFocusColor() As Color
        Get
            Return myBorderFocusCol
        End Get
        Set(ByVal value As Color)
            myBorderFocusCol = value
            Invalidate()
        End Set
    End Property

    <Category("Appearance")>
    Public Property ArrowColor() As Color
        Get
            Return myArrowCol
        End Get
        Set(ByVal value As Color)
            myArrowCol = value
            Invalidate()
        End Set
    End Property

    <Category("Appearance")>
    Public Property BorderSize As Integer
        Get
            Return myBorderSize
        End Get
        Set(ByVal value As Integer)
            myBorderSize = value
            Invalidate()
        End Set
    End Property

    <Category("Behavior")>
    Public Property EnableMouseScroll As Boolean
        Get
            Return myEnableMouseScroll
        End Get
        Set(ByVal value As Boolean)
            myEnableMouseScroll = value
        End Set
    End Property

#End Region

    Public Sub New()
        MyBase.New()
    End Sub

    Protected Overrides Sub OnMouseWheel(e As MouseEventArgs)
        ' Without mouse scrolling the wheel is marked as handled, so the selection stays as it was
        ' while the list is closed. An open list still scrolls.
        If Not myEnableMouseScroll AndAlso Not DroppedDown Then
            Dim he = TryCast(e, HandledMouseEventArgs)
            If he IsNot Nothing Then he.Handled = True
            Exit Sub
        End If
        MyBase.OnMouseWheel(e)
    End Sub

    Protected Overrides Sub OnGotFocus(e As EventArgs)
        MyBase.OnGotFocus(e)
        Invalidate()
    End Sub

    Protected Overrides Sub OnLostFocus(e As EventArgs)
        MyBase.OnLostFocus(e)
        Invalidate()
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' The base paint runs first, so border and arrow are drawn over the finished combo box.
        MyBase.WndProc(m)

        Try
            If m.Msg = WM_PAINT AndAlso FlatStyle <> FlatStyle.System Then
                DrawBorderAndArrow()
            End If
        Catch ex As Exception
            ' Painting errors are only written to debug output, so they never leave WndProc.
            Debug.WriteLine("Error in WndProc " + ex.Message)
            Debug.WriteLine("StackTrace " + ex.StackTrace)
        End Try
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Protected Overridable Sub DrawBorderAndArrow()
        Using g As Graphics = Graphics.FromHwnd(Handle)
            ' DrawRectangle includes the right and bottom edges, so a 100 by 20 box spans 0 to 99
            ' and 0 to 19.
            Dim rect As New Rectangle(0, 0, Width - 1, Height - 1)
            Using borderPen As New Pen(If(Focused, myBorderFocusCol, myBorderCol), myBorderSize)
                g.DrawRectangle(borderPen, rect)
            End Using

            ' The arrow is a small triangle centred in the drop-down button area at the right.
            Dim btnWidth As Integer = SystemInformation.VerticalScrollBarWidth
            Dim centerX As Integer = Width - btnWidth \ 2 - 1
            Dim centerY As Integer = Height \ 2
            Dim arrow As Point() = {New Point(centerX - 4, centerY - 2),
                                    New Point(centerX + 4, centerY - 2),
                                    New Point(centerX, centerY + 3)}
            Using arrowBrush As New SolidBrush(If(Enabled, myArrowCol, SystemColors.GrayText))
                g.FillPolygon(arrowBrush, arrow)
            End Using
        End Using
    End Sub

End Class
End Namespace
