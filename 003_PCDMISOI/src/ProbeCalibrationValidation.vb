Imports CsPcdParser
Imports CsPcdParser.ProbeParser

''' <summary>
''' This class checks that the probe tips used by the part programs are defined and calibrated.
''' </summary>
Public Class ProbeCalibrationValidation

#Region "Properties"
    Public Property AbortMeasurement As Boolean = False
#End Region

#Region "Attributes"
    ''' <summary>
    ''' Stays empty when the parameterless constructor is used, so AbortAllMeasurements then returns
    ''' True and the run is stopped.
    ''' </summary>
    Private ReadOnly routines As New List(Of String)

#End Region

#Region "Constructors"

    ''' <summary>
    ''' Constructor starting
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Constructor starting
    ''' </summary>
    ''' <param name="routines">Paths of the part programs to check.</param>
    Public Sub New(routines As List(Of String))
        ' Keeps the caller's list reference rather than a copy, so later changes to that list by
        ' the caller are seen here.
        Me.routines = routines
    End Sub
#End Region

#Region "Bops"

    ''' <summary>
    ''' Returns True to stop the run; routines are checked in order and the first failing one stops
    ''' checking and reports only that problem.
    ''' </summary>
    Public Function AbortAllMeasurements() As Boolean
        Try
            If PCD.App Is Nothing Then
                Return True
            End If
            If routines.Count = 0 Then
                Return True
            End If
            ' Both calibration age limits default to -1 when the key is absent and are passed
            ' unchanged to the probe parser.
            Dim usCalibInterval As Integer = PCD.App.GetRegistryInt("USER_Option", "MaxTipCalibrationDeltaFromTodayInSeconds", -1)
            Dim usTipDeltaCalibInterval As Integer = PCD.App.GetRegistryInt("USER_Option", "MaxTipCalibrationDeltaInProbeFileInSeconds",
                                                                           -1)
            Dim usProbeFilePath As String = PCD.App.GetRegistryString("Option", "LoadProbeUserSearchDirectory", String.Empty)
            Dim iRegistrySearchOrder As Integer = PCD.App.GetRegistryInt("Option", "SearchOrder", 146)
            Dim routinesParser = ParserFactory.CreateRoutineParser()
            Dim routinesParserResult = routinesParser.ParseFiles(routines)
            For Each el In routinesParserResult
                Dim tipNames As HashSet(Of String)
                Dim prbResults = ParserFactory.CreateRoutineParser(el.FilePath, usProbeFilePath, iRegistrySearchOrder,
                                                                   usCalibInterval, usTipDeltaCalibInterval)
                ' An invalid probe file result is reported as an undefined tip with an empty tip
                ' name.
                If prbResults.Any(Function(p) Not p.IsValid) Then
                    TipNotDefined(el.FileName, String.Empty)
                    Return True
                End If
                Dim tips As List(Of PrbTipPosition) = prbResults.SelectMany(Function(p) p.TipPositions).ToList()
                tipNames = New HashSet(Of String)(tips.Select(Function(t) t.Name))
                ' Finds the first tip named by the routine's probes that no probe file defines;
                ' the comparison is case-sensitive, so "T1A0B0" does not match "t1a0b0".
                Dim tip = el.Probes.Values.SelectMany(Function(probe) probe.Tips).FirstOrDefault(Function(t) Not tipNames.Contains(t))
                If Not String.IsNullOrEmpty(tip) Then
                    TipNotDefined(el.FileName, tip)
                    Return True
                End If
                ' Status is tested over every tip in the probe files, including tips the routine
                ' never uses, and Invalid is checked before Expired, so an uncalibrated tip aborts
                ' without asking the operator.
                If tips.Any(Function(x) x.CalibrationStatus = CalibrationStatus.Invalid) Then ' Tip not calibrated
                    TipNotCalibrated(el.FileName)
                    Return True
                End If
                If tips.Any(Function(x) x.CalibrationStatus = CalibrationStatus.Expired) Then
                    ' A False answer stops the run; otherwise checking moves on to the next
                    ' routine.
                    If Not TipNotCalibratedEnough(el.FileName) Then
                        Return True
                    End If
                End If
            Next
        Catch ex As Exception
            ' Any exception is logged and the method returns False, so the run is not stopped.
            Mdl_ErrorLog.WriteError(ex.StackTrace, False, False)
        End Try
        Return False
    End Function
#End Region
End Class
