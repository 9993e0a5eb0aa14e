''' <summary>
''' Windows API declarations used to find, place and read the windows of the measuring software
''' and of this program. Handles are passed as Integer, as the rest of the program stores them,
''' except where the callers hold an IntPtr.
''' </summary>
Module mdlAPI

    ''' <summary>
    ''' Window rectangle in screen coordinates, as GetWindowRect fills it.
    ''' </summary>
    <Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Sequential)>
    Public Structure RECT
        Public Left As Integer
        Public Top As Integer
        Public Right As Integer
        Public Bottom As Integer
    End Structure

    ''' <summary>
    ''' Returns the handle of the top-level window with the given class and title, or 0. A class
    ''' or title of Nothing matches any.
    ''' </summary>
    Public Declare Auto Function FindWindow Lib "user32" (<Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPTStr)> ByVal lpClassName As String, <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPTStr)> ByVal lpWindowName As String) As Integer

    ''' <summary>
    ''' Returns the child of hwndParent after hwndChildAfter (0 for the first) that has the given
    ''' class and title, or 0. Nothing matches any class or title.
    ''' </summary>
    Public Declare Auto Function FindWindowEx Lib "user32" (ByVal hwndParent As Integer, ByVal hwndChildAfter As Integer, <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPTStr)> ByVal lpszClass As String, <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPTStr)> ByVal lpszWindow As String) As Integer

    Public Declare Function SetWindowPos Lib "user32" (ByVal hWnd As IntPtr, ByVal hWndInsertAfter As IntPtr, ByVal X As Integer, ByVal Y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal uFlags As UInteger) As Boolean

    Public Declare Auto Function SendMessage Lib "user32" (ByVal hWnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer

    Public Declare Function SetForegroundWindow Lib "user32" (ByVal hWnd As Integer) As Boolean

    Public Declare Function SetActiveWindow Lib "user32" (ByVal hWnd As Integer) As Integer

    Public Declare Function IsWindowEnabled Lib "user32" (ByVal hWnd As IntPtr) As Boolean

    Public Declare Function GetWindowRect Lib "user32" (ByVal hWnd As IntPtr, ByRef lpRect As RECT) As Boolean

    ''' <summary>
    ''' Restores a minimised window to its previous size and position.
    ''' </summary>
    Public Declare Function OpenIcon Lib "user32" (ByVal hWnd As Integer) As Boolean

    Public Declare Function IsIconic Lib "user32" (ByVal hWnd As Integer) As Boolean

    Public Declare Function IsZoomed Lib "user32" (ByVal hWnd As Integer) As Boolean

    Public Declare Auto Function GetClassName Lib "user32" (ByVal hWnd As Integer, ByVal lpClassName As System.Text.StringBuilder, ByVal nMaxCount As Integer) As Integer

End Module
