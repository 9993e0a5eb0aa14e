''' <summary>
''' One PcdExecWinAPI per run-dialog control; every property starts as Nothing until a caller
''' assigns it, so check it before reading its fields.
''' </summary>
Public Class PcdExecuteDialogAPI
    Public Property CbMessage As PcdExecWinAPI
    Public Property Cancel As PcdExecWinAPI
    ''' <summary>
    ''' Continue, Stop and Erase are Visual Basic keywords, so these names need brackets to serve as
    ''' property names.
    ''' </summary>
    Public Property [Continue] As PcdExecWinAPI
    Public Property [Stop] As PcdExecWinAPI
    Public Property [Erase] As PcdExecWinAPI
    Public Property Skip As PcdExecWinAPI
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
