Imports System.ComponentModel


Namespace CustControl

''' <summary>
''' Draws menu items with a flat highlight, filling each item's background with SelectionBackColor
''' while it is selected and with the item's own BackColor otherwise.
''' </summary>
Public Class CustomToolStripRenderer
    Inherits ToolStripRenderer

    ''' <summary>
    ''' Used only while an item is selected; unselected items keep their own BackColor and
    ''' ForeColor.
    ''' </summary>
    Public Property SelectionBackColor As Color = Color.FromArgb(255, 0, 151, 186) ' Standard-Hervorhebungsfarbe
    Public Property SelectionForeColor As Color = Color.White  ' Textfarbe fÃ¼r ausgewÃ¤hlte MenÃ¼punkte

    ''' <summary>
    ''' The background pass fills the item only; the base text pass in OnRenderItemText writes the
    ''' item text.
    ''' </summary>
    Protected Overrides Sub OnRenderMenuItemBackground(ByVal e As ToolStripItemRenderEventArgs)
        ' Hintergrundrechteck berechnen
        Dim rc As New Rectangle(Point.Empty, e.Item.Size)

        ' Farben fÃ¼r den Hintergrund und den Text bestimmen
        Dim backColor As Color = If(e.Item.Selected, SelectionBackColor, e.Item.BackColor)

        ' Fill the background
        Using brush As New SolidBrush(backColor)
            ' The rectangle starts at Point.Empty with the item's size, so the fill covers the
            ' item in its own coordinates.
            e.Graphics.FillRectangle(brush, rc)
        End Using

    End Sub

    ''' <summary>
    ''' Swaps in SelectionForeColor for the selected item before handing off, so the base renderer
    ''' draws the text with that colour.
    ''' </summary>
    Protected Overrides Sub OnRenderItemText(ByVal e As ToolStripItemTextRenderEventArgs)
        ' Textfarbe anpassen
        e.TextColor = If(e.Item.Selected, SelectionForeColor, e.Item.ForeColor)
        MyBase.OnRenderItemText(e)
    End Sub
End Class

''' <summary>
''' Radio button whose OnPaint replaces the base drawing entirely: a 12-pixel circle at the left, a
''' 6-pixel dot when checked, and the text to the right.
''' </summary>
Class CustRadioButton
    Inherits RadioButton

    ''' <summary>
    ''' These fields are read directly by OnPaint; each matching property setter calls Invalidate so
    ''' a change repaints at once.
    ''' </summary>
    Private checkedColorField As Color = Color.FromArgb(255, 0, 151, 186)
    Private unCheckedColorField As Color = Color.FromArgb(255, 32, 81, 95)
    Private disabledForeColorField As Color = Color.FromArgb(255, 100, 119, 123)
    Private disabledBackColorField As Color = Color.FromArgb(255, 26, 63, 74)
    Private disabledCheckedBackColorField As Color = Color.FromArgb(255, 14, 105, 127)
    ''' <summary>
    ''' When True, an unchecked button shows a filled circle in the unchecked colour instead of an
    ''' outline.
    ''' </summary>
    Private uncheckedSolidStyleField As Boolean = False

    ''' <summary>
    ''' Border/circle color when the control is checked.
    ''' </summary>
    Public Property CheckedColor As Color
        Get
            Return checkedColorField
        End Get
        Set(value As Color)
            checkedColorField = value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Border/circle color when the control is unchecked.
    ''' </summary>
    Public Property UnCheckedColor As Color
        Get
            Return unCheckedColorField
        End Get
        Set(value As Color)
            unCheckedColorField = value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Font and checkmark color when the control is disabled.
    ''' </summary>
    Public Property DisabledForeColor As Color
        Get
            Return disabledForeColorField
        End Get
        Set(value As Color)
            disabledForeColorField = value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Background color when the control is disabled and unchecked.
    ''' </summary>
    Public Property DisabledBackColor As Color
        Get
            Return disabledBackColorField
        End Get
        Set(value As Color)
            disabledBackColorField = value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Background color when the control is disabled and checked.
    ''' </summary>
    Public Property DisabledCheckedBackColor As Color
        Get
            Return disabledCheckedBackColorField
        End Get
        Set(value As Color)
            disabledCheckedBackColorField = value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Whether to use solid style when the control is unchecked
    ''' </summary>
    <DefaultValue(False)>
    Public Property UncheckedSolidStyle As Boolean
        Get
            Return uncheckedSolidStyleField
        End Get
        Set(value As Boolean)
            uncheckedSolidStyleField = value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' A minimum height of 21 keeps the vertically centred circle clear of the edges, since OnPaint
    ''' centres on Height.
    ''' </summary>
    Public Sub New()
        MinimumSize = New Size(0, 21)
        Padding = New Padding(10, 0, 0, 0)
    End Sub

    <DebuggerStepThrough>
    Protected Overrides Sub OnPaint(ByVal pevent As System.Windows.Forms.PaintEventArgs)
        Dim graph As Graphics = pevent.Graphics

        ' Antialiasing smooths the circle and dot edges.
        graph.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

        Dim RADIO_CHECK_SIZE As Single = 12.0F
        Dim RADIO_DOT_SIZE As Single = 6.0F

        ' With Height 21 the circle sits at Y = (21 - 12) / 2 = 4.5, and X = 0.5 keeps the
        ' 1.6-pixel pen from being clipped at the left edge.
        Dim radioCheckRectangle As New RectangleF()
        radioCheckRectangle.X = 0.5F
        radioCheckRectangle.Y = (Height - RADIO_CHECK_SIZE) / 2
        radioCheckRectangle.Width = RADIO_CHECK_SIZE
        radioCheckRectangle.Height = RADIO_CHECK_SIZE

        ' The dot is centred inside the circle: X = 0.5 + (12 - 6) / 2 = 3.5 and, for Height 21, Y
        ' = (21 - 6) / 2 = 7.5.
        Dim radioDotRectangle As New RectangleF()
        radioDotRectangle.X = radioCheckRectangle.X + (radioCheckRectangle.Width - RADIO_DOT_SIZE) / 2
        radioDotRectangle.Y = (Height - RADIO_DOT_SIZE) / 2
        radioDotRectangle.Width = RADIO_DOT_SIZE
        radioDotRectangle.Height = RADIO_DOT_SIZE

        Dim checkColor = checkedColorField
        Dim uncheckColor = unCheckedColorField
        Dim textColor = Me.ForeColor

        ' A disabled control replaces all three colours, so CheckedColor and UnCheckedColor have
        ' no effect until it is enabled again.
        If Not Enabled Then
            textColor = DisabledForeColor
            uncheckColor = DisabledBackColor
            checkColor = DisabledCheckedBackColor
        End If

        Using checkPen As New Pen(checkColor, 1.6F)
            Using checkBrush As New SolidBrush(checkColor)
                Using foreBrush As New SolidBrush(textColor)
                    ' MyBase.OnPaint is not called, so clearing with BackColor is what erases the
                    ' previous frame before drawing.
                    graph.Clear(BackColor)

                    If Checked Then
                        graph.DrawEllipse(checkPen, radioCheckRectangle)
                        graph.FillEllipse(checkBrush, radioDotRectangle)
                    Else
                        ' The same pen serves both states; for the unchecked outline only its
                        ' colour is switched, keeping the 1.6-pixel width.
                        If uncheckedSolidStyleField Then
                            Using uncheckBrush As New SolidBrush(uncheckColor)
                                graph.FillEllipse(uncheckBrush, radioCheckRectangle)
                            End Using
                        Else
                            checkPen.Color = uncheckColor
                            graph.DrawEllipse(checkPen, radioCheckRectangle)
                        End If
                    End If

                    ' Text starts at X = 12 + 6 = 18 and is centred vertically by its measured
                    ' height: with Height 21 and a measured height of 13 it starts at Y = 4.
                    graph.DrawString(
                        Text,
                        Font,
                        foreBrush,
                        RADIO_CHECK_SIZE + 6,
                        (Height - TextRenderer.MeasureText(Text, Font).Height) / 2
                    )
                End Using
            End Using
        End Using
    End Sub

End Class

''' <summary>
''' Label that draws a coloured rectangle over its own window after each normal paint, in the
''' enabled or disabled colour.
''' </summary>
Public Class CustomLabel
    Inherits Label

    ''' <summary>
    ''' Default border colours and a 2-pixel width, read by DrawBorder every time it paints.
    ''' </summary>
    Protected myBorderCol As Color = System.Drawing.Color.FromArgb(0, 151, 186)
    Protected myBorderDisabledCol As Color = System.Drawing.Color.FromArgb(27, 60, 68)
    Protected myBorderSize As Integer = 2

    ''' <summary>
    ''' The base handler runs first so the label's normal painting is finished before the border is
    ''' drawn on top of it.
    ''' </summary>
    <DebuggerStepThrough()>
    Protected Overrides Sub WndProc(ByRef m As Message)
        MyBase.WndProc(m)
        Try
            If (Me.BorderStyle = BorderStyle.FixedSingle) Then
                ' &HF is WM_PAINT; any exception raised while drawing the border is caught and
                ' discarded inside this handler.
                If (m.Msg = &HF) Then
                    DrawBorder()
                End If
            End If
        Catch exception1 As Exception
        End Try
    End Sub

    <Runtime.InteropServices.DllImport("user32", ExactSpelling:=True, CharSet:=System.Runtime.InteropServices.CharSet.Ansi, SetLastError:=True)>
    Private Shared Function ReleaseDC(ByVal hwnd As IntPtr, ByVal hdc As IntPtr) As Integer
    End Function

    <Runtime.InteropServices.DllImport("user32", ExactSpelling:=True, CharSet:=System.Runtime.InteropServices.CharSet.Ansi, SetLastError:=True)>
    Private Shared Function GetDC(ByVal hwnd As IntPtr) As IntPtr
    End Function

    ''' <summary>
    ''' Draws straight onto a device context fetched with GetDC, outside the normal Paint event, so
    ''' it works alongside whatever the base class painted.
    ''' </summary>
    <DebuggerStepThrough()>
    Protected Overridable Sub DrawBorder()
        Dim num2 = GetDC(MyBase.Handle)
        Dim g As Graphics = Graphics.FromHdc(num2)
        ' Width - 1 and Height - 1 keep the right and bottom lines on the last visible pixel
        ' instead of one pixel past the edge.
        Dim rect As New Rectangle(0, 0, MyBase.Width - 1, MyBase.Height - 1)
        Dim borderPen As Pen
        If MyBase.Enabled Then
            borderPen = New Pen(Me.myBorderCol, Me.myBorderSize)
        Else
            borderPen = New Pen(Me.myBorderDisabledCol, Me.myBorderSize)
        End If
        g.DrawRectangle(borderPen, rect)
        ' The pen and Graphics are disposed before ReleaseDC because the Graphics wraps the handle
        ' that is being given back.
        borderPen.Dispose()
        g.Dispose()
        ReleaseDC(MyBase.Handle, num2)
    End Sub

    ''' <summary>
    ''' FixedSingle is what lets WndProc draw the border, so a new label shows it by default.
    ''' </summary>
    Public Sub New()
        MyBase.BorderStyle = BorderStyle.FixedSingle
    End Sub

    Const WM_PAINT As Integer = &HF

    Public Property BorderColor As Color
        Get
            Return Me.myBorderCol
        End Get

        Set(ByVal value As Color)
            Me.myBorderCol = value
            Me.Refresh()
        End Set
    End Property
    Public Property BorderDisabledColor As Color
        Get
            Return Me.myBorderDisabledCol
        End Get

        Set(ByVal value As Color)
            Me.myBorderDisabledCol = value
            Me.Refresh()
        End Set
    End Property
    ''' <summary>
    ''' Unlike the colour setters, this setter does not refresh; a new width shows at the next
    ''' repaint.
    ''' </summary>
    Public Property BorderSize As Integer
        Get
            Return Me.myBorderSize
        End Get

        Set(ByVal value As Integer)
            Me.myBorderSize = value
        End Set
    End Property
End Class

''' <summary>
''' Custom Panel Class to Modify the Design and Appearance
''' </summary>
Public Class CustomPanel
    Inherits Panel

    Private myBorderCol As Color = Color.FromArgb(0, 151, 186)
    Private myBorderSize As Integer = 1

    ''' <summary>Gets or sets the color of the border.</summary>
    ''' <value>The color of the border.</value>
    Public Property BorderColor() As Color
        Get
            Return Me.myBorderCol
        End Get
        Set(ByVal value As Color)
            Me.myBorderCol = value
            Me.Refresh()
        End Set
    End Property

    ''' <summary>Gets or sets the size of the border.</summary>
    ''' <value>The size of the border.</value>
    Public Property BorderSize() As Integer
        Get
            Return Me.myBorderSize
        End Get
        Set(ByVal value As Integer)
            Me.myBorderSize = value
        End Set
    End Property

    ''' <summary>
    ''' UserPaint with AllPaintingInWmPaint hands all painting to OnPaint, DoubleBuffer avoids
    ''' flicker, and ResizeRedraw repaints the whole panel on resize so the border follows the new
    ''' size.
    ''' </summary>
    Public Sub New()
        BorderStyle = BorderStyle.FixedSingle
        SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.ResizeRedraw Or ControlStyles.UserPaint Or ControlStyles.DoubleBuffer, True)
    End Sub

    <DebuggerStepThrough()>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Using b As New SolidBrush(Me.BackColor)
            e.Graphics.FillRectangle(b, Me.ClientRectangle)
        End Using
        ' The pen is created with BorderSize as its width, drawn one pixel inside the client size
        ' on the right and bottom.
        Using p As New Pen(myBorderCol, myBorderSize)
            e.Graphics.DrawRectangle(p, 0, 0, Me.ClientSize.Width - 1, Me.ClientSize.Height - 1)
        End Using
    End Sub

End Class

''' <summary>
''' Text box that draws a border after each WM_PAINT and, while it is empty and unfocused, writes
''' the Hint text in gray italics.
''' </summary>
Public Class CustomTextBox
    Inherits TextBox

    Private myBorderCol As Color = System.Drawing.Color.FromArgb(0, 151, 186)
    Private myBorderDisabledCol As Color = System.Drawing.Color.FromArgb(27, 60, 68)
    Private myBorderSize As Integer = 1

    ''' <summary>
    ''' Hint text to display when the textbox is empty
    ''' </summary>
    Private m_Hint As String

    Public Property BorderColor() As Color
        Get
            Return Me.myBorderCol
        End Get
        Set(ByVal value As Color)
            Me.myBorderCol = value
            Me.Refresh()
        End Set
    End Property

    Public Property BorderDisabledColor() As Color
        Get
            Return Me.myBorderDisabledCol
        End Get
        Set(ByVal value As Color)
            Me.myBorderDisabledCol = value
            Me.Refresh()
        End Set
    End Property

    Public Property BorderSize() As Integer
        Get
            Return Me.myBorderSize
        End Get
        Set(ByVal value As Integer)
            Me.myBorderSize = value
        End Set
    End Property

    ''' <summary>
    ''' Setting the hint invalidates the box so the new text shows without waiting for another
    ''' paint.
    ''' </summary>
    Public Property Hint() As String
        Get
            Return m_Hint
        End Get
        Set(value As String)
            m_Hint = value
            Invalidate()
        End Set
    End Property

    Public Sub New()
        BorderStyle = BorderStyle.FixedSingle
    End Sub

    ''' <summary>
    ''' Handles border and hint drawing in one place because both must happen after the base class
    ''' has painted the text area.
    ''' </summary>
    <DebuggerStepThrough()>
    Protected Overrides Sub WndProc(ByRef m As Message)

        MyBase.WndProc(m)
        Try
            If (Me.BorderStyle = BorderStyle.FixedSingle) Then
                If (m.Msg = &HF) Then
                    DrawBorder()
                End If
            End If
            ' The hint is drawn only when every condition holds: a paint message, no focus, empty
            ' Text and a non-empty Hint.
            If m.Msg = WM_PAINT AndAlso Not Focused AndAlso String.IsNullOrEmpty(Text) AndAlso Not String.IsNullOrEmpty(Hint) Then

                ' Same family and size as the box's Font, only italic, so the hint reads as a
                ' placeholder.
                Using fontHint As New Font(Font.FontFamily, Font.Size, FontStyle.Italic)
                Dim pointHint As New Point(ClientRectangle.Location)
                pointHint.X += 5
                ' With the default BorderSize of 1 the hint starts 5 pixels in and 2 pixels down
                ' from the client origin.
                pointHint.Y += BorderSize * 2

                Dim sizeHint As New Size(ClientRectangle.Size)
                Dim rectHint As New Rectangle(pointHint, sizeHint)
                ' Drawn with its own Graphics from CreateGraphics, on top of what the base class
                ' just painted, in GrayText over BackColor.
                Using Graphics = CreateGraphics
                    TextRenderer.DrawText(Graphics, Hint, fontHint, rectHint, SystemColors.GrayText, BackColor, TextFormatFlags.Default)
                End Using
                End Using
            End If
        Catch exception1 As Exception
        End Try
    End Sub

    <Runtime.InteropServices.DllImport("user32", ExactSpelling:=True, CharSet:=System.Runtime.InteropServices.CharSet.Ansi, SetLastError:=True)>
    Private Shared Function ReleaseDC(ByVal hwnd As IntPtr, ByVal hdc As IntPtr) As Integer
    End Function

    <Runtime.InteropServices.DllImport("user32", ExactSpelling:=True, CharSet:=System.Runtime.InteropServices.CharSet.Ansi, SetLastError:=True)>
    Private Shared Function GetDC(ByVal hwnd As IntPtr) As IntPtr
    End Function

    Const WM_PAINT As Integer = &HF


    ''' <summary>
    ''' Same border drawing as in CustomLabel: fetch the window DC, draw, dispose the pen and
    ''' Graphics, then release the DC.
    ''' </summary>
    <DebuggerStepThrough()>
    Protected Overridable Sub DrawBorder()
        Dim num = GetDC(MyBase.Handle)
        Dim g As Graphics = Graphics.FromHdc(num)
        Dim rect As New Rectangle(0, 0, MyBase.Width - 1, MyBase.Height - 1)
        Dim borderPen As Pen
        If MyBase.Enabled Then
            borderPen = New Pen(Me.myBorderCol, Me.myBorderSize)
        Else
            borderPen = New Pen(Me.myBorderDisabledCol, Me.myBorderSize)
        End If
        g.DrawRectangle(borderPen, rect)
        borderPen.Dispose()
        g.Dispose()
        ReleaseDC(MyBase.Handle, num)

    End Sub


End Class
End Namespace
