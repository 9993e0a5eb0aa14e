''' <summary>
''' Fetch the PCDMIS Native Messages
''' </summary>
Public Class ClsPcdMsg
    ''' <summary>
    ''' Get the Native Move wrist Message
    ''' </summary>
    Public Property MsgMoveWrist As String
    ''' <summary>
    ''' Get the Native Probeload Message
    ''' </summary>
    Public Property MsgLoadProbe As String

    ''' <summary>
    ''' Get the Native Define Probe Message
    ''' </summary>
    Public Property MsgUndefProb As String
    ''' <summary>
    ''' Get the Native Save As Message
    ''' </summary>
    Public Property MsgPrgSaveAs As String
    ''' <summary>
    ''' Get the Native Collision Warning
    ''' </summary>
    Public Property MsgCollisChk As String
    ''' <summary>
    ''' Get the Native Probe Not Calibrated Message
    ''' </summary>
    Public Property MsgPrbNotCalibrated As String
    ''' <summary>
    ''' Get the Native Probe Not Calibrated Recently Message
    ''' </summary>
    Public Property MsgPrbNotCalibratedRecently As String

End Class
