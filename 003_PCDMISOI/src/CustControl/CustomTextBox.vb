' Draws a border and a placeholder hint on top of a standard text box by intercepting its window
' messages. After the base class handles a message, a WM_PAINT draws the border through DrawBorder
' if the border style is FixedSingle, which the constructor sets. It then paints the hint in
' italic gray if the box is unfocused and empty. Both are painted over what the base control
' already drew, so they must come after the base call. Drawing errors are caught and written to
' debug output.
Namespace CustControl
Public Class CustomTextBox
    Inherits TextBox

#Region "Fields"

    ''' <summary>
    ''' Border colour while the control is enabled; on each paint DrawBorder picks this or the
    ''' disabled colour based on Enabled.
    ''' </summary>
    Dim myBorderCol As Color = Color.FromArgb(0, 151, 186)
    Dim myBorderDisabledCol As Color = Color.FromArgb(27, 60, 68)
    ''' <summary>
    ''' Pen width in pixels for the border; the hint is also pushed down by twice this value.
    ''' </summary>
    Dim myBorderSize As Integer = 1
    ''' <summary>
    ''' Windows paint message number that WndProc checks for.
    ''' </summary>
    Const WM_PAINT As Integer = &HF

#End Region

#Region "Dll Imports"

    Private Declare Function ReleaseDC Lib "user32" (ByVal hwnd As IntPtr, ByVal hdc As IntPtr) As Integer
    Private Declare Function GetDC Lib "user32" (ByVal hwnd As IntPtr) As IntPtr

#End Region

#Region "Properties"

    Public Property BorderColor() As Color
        Get
            Return myBorderCol
        End Get
        Set(ByVal value As Color)
            myBorderCol = value
            Me.Refresh()
        End Set
    End Property

    Public Property BorderDisabledColor() As Color
        Get
            Return myBorderDisabledCol
        End Get
        Set(ByVal value As Color)
            myBorderDisabledCol = value
            Me.Refresh()
        End Set
    End Property

    Public Property BorderSize As Integer
        Get
            Return myBorderSize
        End Get
        Set(ByVal value As Integer)
            myBorderSize = value
        End Set
    End Property

    Dim m_Hint As String
    Public Property Hint As String
        Get
            Return m_Hint
        End Get
        Set(value As String)
            m_Hint = value
            Invalidate()
        End Set
    End Property

#End Region

    Public Sub New()
        MyBase.New()
        BorderStyle = Windows.Forms.BorderStyle.FixedSingle
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' The base painting runs first, so the border and hint are drawn over the finished text
        ' box rather than erased by it.
        MyBase.WndProc(m)

        Try
            If BorderStyle = Windows.Forms.BorderStyle.FixedSingle Then
                If m.Msg = WM_PAINT Then
                    DrawBorder()
                End If
            End If

            If m.Msg = WM_PAINT Then
                ' The hint shows only while the box is unfocused, empty and has a hint set, so
                ' focusing or typing hides it on the next paint.
                If Not Focused AndAlso String.IsNullOrEmpty(Text) AndAlso Not String.IsNullOrEmpty(Hint) Then
                    Using ObjectFont As New Font(Font.FontFamily, Font.Size, FontStyle.Italic)

                    Dim RectLocation As New Point(ClientRectangle.Location)
                    ' Offsets the hint inside the border; with BorderSize 1 it starts 5 pixels
                    ' right and 2 pixels down from the client origin.
                    RectLocation.X += 5
                    RectLocation.Y += BorderSize * 2
                    Dim RectSize As New Size(ClientRectangle.Size)

                    Dim ObjectRectangle As New Rectangle(RectLocation, RectSize)

                    Using g = CreateGraphics()
                        TextRenderer.DrawText(g, Hint, ObjectFont, ObjectRectangle, SystemColors.GrayText, BackColor, TextFormatFlags.Default)
                    End Using
                    End Using
                End If
            End If

        Catch ex As Exception
            Debug.WriteLine("Error in WndProc " + ex.Message) ' for debugging
            Debug.WriteLine("StackTrace " + ex.StackTrace) ' for debugging
        End Try

    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Protected Overridable Sub DrawBorder()
        ' Gets a device context for the control's window so the border can be drawn outside a
        ' paint event; ReleaseDC returns it at the end.
        Dim MyForm As IntPtr = GetDC(Handle)
        Dim formGraphics As Graphics = Graphics.FromHdc(MyForm)
        ' Width and height are reduced by 1 because DrawRectangle also fills the right and bottom
        ' edge pixels, which keeps the outline inside the control.
        Dim Rect As Rectangle = New Rectangle(0, 0, Width - 1, Height - 1)
        Dim myPen As Pen

        If Enabled = True Then
            myPen = New Pen(myBorderCol, myBorderSize)
        Else
            myPen = New Pen(myBorderDisabledCol, myBorderSize)
        End If

        formGraphics.DrawRectangle(myPen, Rect)
        myPen.Dispose()
        formGraphics.Dispose()
        ReleaseDC(Handle, MyForm)
    End Sub

End Class
End Namespace
