Imports System.Windows.Forms
Imports PCDOIAddOn_OnStartOfOperatorInterface
Imports PCDOIAddOn_AfterPartProgramWasOpen
Imports PCDOIAddOn_AfterCreatingFileForSettingsByPalletRun
Imports PCDOIAddOn_BeforeProgramStart
Imports PCDOIAddOn_BeforeClosingPartProgram
Imports PCDOIAddOn_AfterClosingPartProgram
Imports PCDOIAddOn_AfterReceivedDataFromBarCodeReader
Imports PCDOIAddOn_AfterReceivedDataFromBarCodeReaderByTextbox
Imports PCDOIAddOn_AfterClosingOfPictureForm

Partial Public Class EventsClass

#Region "Konstanten"

    ''' <summary>
    ''' Private to EventsClass, so any of its partial files can use it but outside code cannot; as a
    ''' Const, its value is compiled into each use.
    ''' </summary>
    Private Const conPCDLRN_large_Remove As String = "PCDLRN-large.config"

#End Region

#Region "OnStartOfOperatorInterface"

#End Region

End Class
