Imports System.Runtime.InteropServices
Namespace CustControl

''' <summary>
''' Represents a custom Label control with customizable border color and size.
''' </summary>
Public Class CustomLabel
    Inherits Label

    ''' <summary>
    ''' Private field to store the border color of the label.
    ''' </summary>
    Private myBorderCol As Color = Color.FromArgb(0, 151, 186)

    ''' <summary>
    ''' Private field to store the disabled border color of the label.
    ''' </summary>
    Private myBorderDisabledCol As Color = Color.FromArgb(27, 60, 68)

    ' Private field to store the size of the border.
    Private myBorderSize As Integer = 2

    ' Windows message constant for WM_PAINT.
    Private Const WM_PAINT As Integer = &HF

    ''' <summary>
    ''' Gets or sets the color of the label's border.
    ''' </summary>
    Public Property BorderColor As Color
        Get
            Return myBorderCol
        End Get
        Set(value As Color)
            myBorderCol = value
            ' Refresh forces an immediate WM_PAINT, so WndProc redraws the border in the new
            ' colour.
            Refresh()
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the color of the label's border when the control is disabled.
    ''' </summary>
    Public Property BorderDisabledColor As Color
        Get
            Return myBorderDisabledCol
        End Get
        Set(value As Color)
            myBorderDisabledCol = value
            Refresh()
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the size of the label's border.
    ''' </summary>
    Public Property BorderSize As Integer
        Get
            Return myBorderSize
        End Get
        Set(value As Integer)
            ' Unlike the colour setters, this does not repaint; the new width appears on the next
            ' WM_PAINT.
            myBorderSize = value
        End Set
    End Property

    ''' <summary>
    ''' Initializes a new instance of the CustomLabel class.
    ''' </summary>
    Public Sub New()
        ' WndProc draws the custom border only in FixedSingle style, so this default turns it on.
        BorderStyle = BorderStyle.FixedSingle
    End Sub

    ''' <summary>
    ''' Custom painting of label's border based on the control's enabled state.
    ''' </summary>
    ''' <param name="m">The window message.</param>
    <DebuggerStepThrough>
    Protected Overrides Sub WndProc(ByRef m As Message)
        ' Let the default label painting take place first.
        MyBase.WndProc(m)

        ' Errors are written to debug output and swallowed, so a failed border draw never escapes
        ' the message loop.
        Try
            ' Other border styles keep the standard label painting untouched.
            If BorderStyle = BorderStyle.FixedSingle Then
                ' If the current border style is FixedSingle, paint the custom border.
                If (m.Msg = WM_PAINT) Then
                    ' This runs after the base WM_PAINT, so the border is drawn over the label's
                    ' own output rather than erased by it.
                    DrawBorder()
                End If
            End If
        Catch ex As Exception
            Debug.WriteLine("Error in WndProc " & ex.Message)
            Debug.WriteLine("StackTrace " & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Draws the custom border using the specified border color and size.
    ''' </summary>
    <DebuggerStepThrough>
    Protected Overridable Sub DrawBorder()
        ' Get the device context of this control's window.
        Dim hdc As IntPtr = GetDC(Handle)
        ' Get a graphics object based on that device's context.
        Dim g As Graphics = Graphics.FromHdc(hdc)

        ' Define a rectangle the size of this control's window.
        Dim rect As New Rectangle(0, 0, Width - 1, Height - 1)

        Dim pen As Pen
        ' Only the colour depends on Enabled; the width is the same in both states.
        If Enabled Then
            pen = New Pen(myBorderCol, myBorderSize)
        Else
            pen = New Pen(myBorderDisabledCol, myBorderSize)
        End If

        g.DrawRectangle(pen, rect)

        ' Dispose the pen and graphics objects so as to reclaim system resources.
        pen.Dispose()
        ' The Graphics wraps the DC, so it must be disposed before ReleaseDC hands the DC back.
        g.Dispose()

        ' Release the device context.
        ReleaseDC(Handle, hdc)
    End Sub

    ''' <summary>
    ''' Releases the device context (DC) for the specified window.
    ''' </summary>
    <DllImport("user32", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)>
    Private Shared Function ReleaseDC(hwnd As IntPtr, hdc As IntPtr) As Integer
    End Function

    ''' <summary>
    ''' Retrieves the device context (DC) for the client area of the specified window.
    ''' </summary>
    <DllImport("user32", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)>
    Private Shared Function GetDC(hwnd As IntPtr) As IntPtr
    End Function

End Class
End Namespace
