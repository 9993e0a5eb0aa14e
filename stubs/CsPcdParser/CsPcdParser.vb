' Stand-in for the maker's parser library CsPcdParser, which reads the host's part program and probe
' files without the host. Here it reads the host stand-in's files (stubs/PCDLRN/PartProgram.vb):
' one command a line, "TYPE/ID,FIELD=value,...", "ASSIGN/V1=expr", "#" notes, a leading "~" for a
' command that is not marked (a run skips it). Of these it uses:
'   GET_PROBE_DATA/<probe>[,FILE_NAME=<probe>]   loads a probe (FILE_NAME, else the ID, names it)
'   SET_ACTIVE_TIP/<tip>                          makes a tip of the loaded probe active
'   ASSIGN/<name>=<value> (or ASSIGNMENT/..,DEST_EXPR=..,SRC_EXPR=..)   an assignment
' A probe file is "<probe>.prb" in the routine's folder or the user probe folder, plain text, one tip
' a line: "<tip>[,<calibration time yyyy-MM-dd HH:mm:ss>]" ("#" notes). A tip without a time is not
' calibrated.
Imports System.Globalization
Imports CsPcdParser.ProbeParser

Namespace CsPcdParser

    Public NotInheritable Class ParserFactory

        Private Sub New()
        End Sub

        Public Shared Function CreateRoutineParser() As RoutineParser
            Return New RoutineParser()
        End Function

        ''' <summary>The probe files the routine loads, each read and its tips rated.</summary>
        ''' <param name="probeSearchDirectory">The user probe folder (searched after the routine's folder).</param>
        ''' <param name="searchOrder">The host's search order setting; the stand-in always searches
        ''' the routine's folder first, then the user folder.</param>
        ''' <param name="calibrationIntervalSeconds">A tip calibrated longer ago is Expired (≤ 0: no limit).</param>
        ''' <param name="tipDeltaSeconds">A tip calibrated that much before the newest tip of its probe
        ''' file is Expired (≤ 0: no limit).</param>
        Public Shared Function CreateRoutineParser(routinePath As String, probeSearchDirectory As String, searchOrder As Integer,
                                                   calibrationIntervalSeconds As Integer, tipDeltaSeconds As Integer) As List(Of ProbeFileResult)
            Dim routine = New RoutineParser().ParseFile(routinePath)
            Dim folders = {Path.GetDirectoryName(Path.GetFullPath(routinePath)), probeSearchDirectory}
            Return routine.Probes.Keys.Where(Function(p) p <> "").
                Select(Function(p) ProbeFileResult.Read(p, folders, calibrationIntervalSeconds, tipDeltaSeconds, DateTime.Now)).ToList()
        End Function

        Public Shared Function CreateAssignmentParser(includeUnmarked As Boolean) As AssignmentParser
            Return New AssignmentParser(includeUnmarked)
        End Function

    End Class

    ''' <summary>A command line of a host stand-in file: type, ID, fields, marked.</summary>
    Friend Class CommandLine

        Public Type As String = ""
        Public ID As String = ""
        Public Marked As Boolean = True
        Public ReadOnly Fields As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

        Public Shared Iterator Function ReadAll(file As String) As IEnumerable(Of CommandLine)
            For Each line In IO.File.ReadAllLines(file)
                Dim text = line.Trim()
                If text = "" OrElse text.StartsWith("#") Then Continue For
                Dim cmd As New CommandLine With {.Marked = Not text.StartsWith("~")}
                If Not cmd.Marked Then text = text.Substring(1).TrimStart()
                Dim slash = text.IndexOf("/"c)
                cmd.Type = If(slash < 0, text, text.Substring(0, slash)).Trim().ToUpperInvariant()
                Dim rest = If(slash < 0, "", text.Substring(slash + 1))
                If cmd.Type = "ASSIGN" Then
                    Dim eq = rest.IndexOf("="c)
                    cmd.Fields("DEST_EXPR") = If(eq < 0, rest, rest.Substring(0, eq)).Trim()
                    cmd.Fields("SRC_EXPR") = If(eq < 0, "", rest.Substring(eq + 1).Trim())
                    cmd.Type = "ASSIGNMENT"
                ElseIf cmd.Type <> "COMMENT" AndAlso cmd.Type <> "DIM" Then
                    Dim parts = SplitFields(rest)
                    If parts.Count > 0 Then cmd.ID = parts(0).Trim()
                    For Each part In parts.Skip(1)
                        Dim eq = part.IndexOf("="c)
                        If eq > 0 Then cmd.Fields(part.Substring(0, eq).Trim()) = part.Substring(eq + 1)
                    Next
                End If
                Yield cmd
            Next
        End Function

        ''' <summary>Splits at commas; "\," is a comma, "\n" a line break, "\\" a backslash.</summary>
        Private Shared Function SplitFields(text As String) As List(Of String)
            Dim result As New List(Of String)
            Dim current As New Text.StringBuilder()
            Dim i = 0
            Do While i < text.Length
                If text(i) = "\"c AndAlso i + 1 < text.Length Then
                    i += 1
                    current.Append(If(text(i) = "n"c, vbLf, text(i).ToString()))
                ElseIf text(i) = ","c Then
                    result.Add(current.ToString())
                    current.Clear()
                Else
                    current.Append(text(i))
                End If
                i += 1
            Loop
            If text <> "" Then result.Add(current.ToString())
            Return result
        End Function

        Public Function Field(name As String) As String
            Dim value As String = Nothing
            Return If(Fields.TryGetValue(name, value), value.Trim(), "")
        End Function

    End Class

    Public Class RoutineParser

        Public Function ParseFiles(files As IEnumerable(Of String)) As List(Of RoutineResult)
            Return files.Select(AddressOf ParseFile).ToList()
        End Function

        ''' <summary>The probes the routine's marked commands load, with the tips made active while
        ''' each is loaded (tips before any probe is loaded go to the probe "").</summary>
        Public Function ParseFile(file As String) As RoutineResult
            Dim result As New RoutineResult With {.FilePath = file, .FileName = Path.GetFileName(file)}
            Dim probe As ProbeInfo = Nothing
            For Each cmd In CommandLine.ReadAll(file)
                If Not cmd.Marked Then Continue For
                Select Case cmd.Type
                    Case "GET_PROBE_DATA"
                        Dim name = cmd.Field("FILE_NAME")
                        If name = "" Then name = cmd.ID
                        If Not result.Probes.TryGetValue(name, probe) Then
                            probe = New ProbeInfo With {.Name = name}
                            result.Probes.Add(name, probe)
                        End If
                    Case "SET_ACTIVE_TIP"
                        If probe Is Nothing Then
                            probe = New ProbeInfo With {.Name = ""}
                            result.Probes.Add("", probe)
                        End If
                        If cmd.ID <> "" AndAlso Not probe.Tips.Contains(cmd.ID) Then probe.Tips.Add(cmd.ID)
                End Select
            Next
            Return result
        End Function

    End Class

    Public Class RoutineResult
        Public Property FilePath As String
        Public Property FileName As String
        Public ReadOnly Property Probes As New Dictionary(Of String, ProbeInfo)(StringComparer.OrdinalIgnoreCase)
    End Class

    Public Class ProbeInfo
        Public Property Name As String
        Public ReadOnly Property Tips As New List(Of String)
    End Class

    Public Class AssignmentParser

        Private ReadOnly _includeUnmarked As Boolean

        Friend Sub New(includeUnmarked As Boolean)
            _includeUnmarked = includeUnmarked
        End Sub

        ''' <summary>The routine's assignments in file order, each value as written.</summary>
        Public Function ParseFile(file As String) As AssignmentResult
            Dim result As New AssignmentResult With {.FilePath = file}
            For Each cmd In CommandLine.ReadAll(file)
                If cmd.Type = "ASSIGNMENT" AndAlso (cmd.Marked OrElse _includeUnmarked) Then
                    result.Assignments.Add(New Assignment With {.Name = cmd.Field("DEST_EXPR"), .Value = cmd.Field("SRC_EXPR")})
                End If
            Next
            Return result
        End Function

    End Class

    Public Class AssignmentResult
        Public Property FilePath As String
        Public ReadOnly Property Assignments As New List(Of Assignment)
    End Class

    Public Class Assignment
        Public Property Name As String
        Public Property Value As String
    End Class

End Namespace

Namespace CsPcdParser.ProbeParser

    Public Enum CalibrationStatus
        Valid
        Expired
        Invalid
    End Enum

    Public Class PrbTipPosition
        Public Property Name As String
        Public Property CalibrationStatus As CalibrationStatus
        Public Property CalibrationTime As DateTime?
    End Class

    ''' <summary>One probe file: IsValid False when it is missing or names no tip.</summary>
    Public Class ProbeFileResult

        Public Property ProbeName As String
        Public Property FilePath As String
        Public Property IsValid As Boolean
        Public ReadOnly Property TipPositions As New List(Of PrbTipPosition)

        Friend Shared Function Read(probeName As String, folders As IEnumerable(Of String), intervalSeconds As Integer,
                                    tipDeltaSeconds As Integer, now As DateTime) As ProbeFileResult
            Dim result As New ProbeFileResult With {.ProbeName = probeName}
            result.FilePath = folders.Where(Function(f) Not String.IsNullOrEmpty(f) AndAlso Directory.Exists(f)).
                Select(Function(f) Directory.GetFiles(f).FirstOrDefault(Function(x) String.Equals(Path.GetFileName(x), probeName & ".prb", StringComparison.OrdinalIgnoreCase))).
                FirstOrDefault(Function(x) x IsNot Nothing)
            If result.FilePath Is Nothing Then Return result
            For Each line In File.ReadAllLines(result.FilePath)
                Dim text = line.Trim()
                If text = "" OrElse text.StartsWith("#") Then Continue For
                Dim parts = text.Split({","c}, 2)
                Dim tip As New PrbTipPosition With {.Name = parts(0).Trim()}
                Dim time As DateTime
                If parts.Length > 1 AndAlso DateTime.TryParseExact(parts(1).Trim(), {"yyyy-MM-dd HH:mm:ss", "yyyy-MM-ddTHH:mm:ss", "yyyy-MM-dd"},
                                                                     CultureInfo.InvariantCulture, DateTimeStyles.None, time) Then tip.CalibrationTime = time
                result.TipPositions.Add(tip)
            Next
            Dim calibrated = result.TipPositions.Where(Function(t) t.CalibrationTime.HasValue).ToList()
            Dim newest = If(calibrated.Count > 0, calibrated.Max(Function(t) t.CalibrationTime.Value), now)
            For Each tip In result.TipPositions
                If Not tip.CalibrationTime.HasValue Then
                    tip.CalibrationStatus = CalibrationStatus.Invalid
                ElseIf (intervalSeconds > 0 AndAlso (now - tip.CalibrationTime.Value).TotalSeconds > intervalSeconds) OrElse
                       (tipDeltaSeconds > 0 AndAlso (newest - tip.CalibrationTime.Value).TotalSeconds > tipDeltaSeconds) Then
                    tip.CalibrationStatus = CalibrationStatus.Expired
                Else
                    tip.CalibrationStatus = CalibrationStatus.Valid
                End If
            Next
            result.IsValid = result.TipPositions.Count > 0
            Return result
        End Function

    End Class

End Namespace
