Imports PCDOIAddOn_AfterCreatingFileForSettingsByPalletRun
Imports PCDMIS.PCDMISInterfaces
Imports System.Windows.Forms
Imports Newtonsoft.Json

Partial Public Class EventsClass

    Public Function AfterCreatingFileForSettingsByPalletRun_SubHandler(objParam As AfterCreatingFileForSettingsByPalletRun_Params, objResult As AfterCreatingFileForSettingsByPalletRun_Results) As AfterCreatingFileForSettingsByPalletRun_Results

        ' Stores the params, the results and this EventsClass instance on ClsDCCommand; the result
        ' object passed in is returned unchanged.
        ClsDCCommand.AfterCreatingFileForSettingsByPalletRun_Results = objResult
        ClsDCCommand.AfterCreatingFileForSettingsByPalletRun_Params = objParam
        ClsDCCommand.objEventsClass = Me
        Return objResult

    End Function

End Class
