' Plain data holders: one class groups seventeen named slots, each holding a record of a window's
' title, class name, IhWnd value and enabled flag.
Option Explicit On
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Windows.Forms


Public Class PcdExecuteDialogAPI

    ''' <summary>
    ''' The constructor assigns nothing, so every slot is Nothing until a caller sets it, and
    ''' reading its members before that throws.
    ''' </summary>
    Public Sub New()

    End Sub

    Public Property CbMessage As PcdExecWinAPI
    Public Property Cancel As PcdExecWinAPI
    Public Property [Continue] As PcdExecWinAPI
    Public Property [Stop] As PcdExecWinAPI
    Public Property [Erase] As PcdExecWinAPI
    Public Property [Skip] As PcdExecWinAPI
    Public Property NewRow As PcdExecWinAPI
    Public Property StepNext As PcdExecWinAPI
    Public Property Jump As PcdExecWinAPI
    Public Property ScanDone As PcdExecWinAPI
    Public Property ProgBar As PcdExecWinAPI
    Public Property AnimationSpeed As PcdExecWinAPI
    Public Property TrackBar32 As PcdExecWinAPI
    Public Property SsIconBottom As PcdExecWinAPI
    Public Property CbBottom As PcdExecWinAPI
    Public Property SsIconInfo As PcdExecWinAPI
    Public Property TimeRemaining As PcdExecWinAPI

End Class

Public Class PcdExecWinAPI

    Public Property Title As String
    Public Property ClassName As String
    Public Property IhWnd As Int32
    Public Property IsEnabled As Boolean

    ''' <summary>
    ''' Example: Title "Stop", IhWnd 1234, IsEnabled True gives "Stop; 1234; True". ClassName is
    ''' left out, and a Nothing Title gives an empty first field.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return $"{Title}; {IhWnd}; {IsEnabled}"
    End Function

End Class
