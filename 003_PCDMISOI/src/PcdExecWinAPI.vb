Public Class PcdExecWinAPI
    Public Property Title As String
    Public Property ClassName As String
    Public Property IhWnd As Integer
    Public Property IsEnabled As Boolean
    Public Overrides Function ToString() As String
        ' ClassName is left out, so Title "Cancel", IhWnd 1234 and enabled give "Cancel; 1234;
        ' True".
        Return $"{Title}; {IhWnd}; {IsEnabled}"
    End Function

End Class
