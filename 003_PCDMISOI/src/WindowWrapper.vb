''' <summary>
''' Wraps a raw window handle so it can be passed where an IWin32Window is expected.
''' </summary>
Public Class WindowWrapper
    Implements System.Windows.Forms.IWin32Window

    Private ReadOnly iHwnd As IntPtr
    ReadOnly Property Handle As IntPtr Implements IWin32Window.Handle
        Get
            Return iHwnd
        End Get
    End Property

    Public Sub New(ByVal handle As IntPtr)
        iHwnd = handle
    End Sub
End Class
