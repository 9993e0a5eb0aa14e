Module ProbeValidation

    ''' <summary>
    ''' Returns False without checking when the ProbeValidation setting is off; an exception is
    ''' logged and also yields False.
    ''' </summary>
    Public Function AbortIfCalibrationRequired(routines As List(Of String)) As Boolean
        Try
            If APPSetting.ProbeValidation Then
                Dim objValidation = New ProbeCalibrationValidation(routines)
                Return objValidation.AbortAllMeasurements()
            End If
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, False, False)
        End Try
        Return False
    End Function

End Module
