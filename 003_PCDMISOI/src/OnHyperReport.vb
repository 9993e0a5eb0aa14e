''' <summary>
''' Structure  PCDHyperEventReport open HyperView
''' </summary>
Public Class OnHyperReport

    ''' <summary>
    ''' Get/Set boolean to check if dmis visible
    ''' </summary>
    Public Property PcdIsVisible As Boolean

    ''' <summary>
    ''' Get/Set boolean to check if dmis ist minimized
    ''' </summary>
    Public Property ThisWinState As Windows.Forms.FormWindowState


End Class
