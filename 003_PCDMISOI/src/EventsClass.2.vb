Imports PCDOIAddOn_AfterPartProgramWasOpen
Imports Newtonsoft.Json

Partial Public Class EventsClass

    Public Function AfterPartProgramWasOpen_SubHandler(objParam As AfterPartProgramWasOpen_Params, objResult As AfterPartProgramWasOpen_Results) As AfterPartProgramWasOpen_Results

        ' Records this instance in pobjEventsClass, then hands back the same objResult it
        ' received, so the caller sees no change to the result.
        pobjEventsClass = Me
        Try
            Return objResult
        Catch ex As Exception

        End Try
    End Function

End Class
