' Stand-in for the maker's host engine library Engine_PCDLRN: class PCDMIS (may the program start,
' start/close the measuring host, its version, the values of a dimension command) and the record
' ClassDimension. The host is the PCDLRN stand-in (stubs/PCDLRN).
Imports System.Globalization
Imports System.Reflection
Imports System.Text.RegularExpressions

Namespace Engine_PCDLRN

    Public Class PCDMIS

        Private Const VersionFile As String = "LastUsedPCDMISVersion.txt"

        ''' <summary>False when another process of this program already runs (one instance only).</summary>
        Public Function ApplicationCanBeStart(assemblyName As String) As Boolean
            Dim current = Process.GetCurrentProcess()
            For Each p In Process.GetProcesses()
                Try
                    If p.Id = current.Id Then Continue For
                    If RunsProgram(p, assemblyName) Then Return False
                Catch
                Finally
                    p.Dispose()
                End Try
            Next
            Return True
        End Function

        ''' <summary>Windows: the process name is the program's; Mono: the program is the exe in the
        ''' command line.</summary>
        Private Shared Function RunsProgram(p As Process, assemblyName As String) As Boolean
            If String.Equals(p.ProcessName, assemblyName, StringComparison.OrdinalIgnoreCase) Then Return True
            Dim cmdLine = "/proc/" & p.Id & "/cmdline"
            If Not File.Exists(cmdLine) Then Return False
            Dim args = File.ReadAllText(cmdLine).Split(ChrW(0))
            Return args.Take(3).Any(Function(a) String.Equals(Path.GetFileName(a), assemblyName & ".exe", StringComparison.OrdinalIgnoreCase))
        End Function

        ''' <summary>Attaches to the running host or starts one, shows or hides it, waits until it is
        ''' ready, and records the version asked for as the last used one in settingsFolder.</summary>
        Public Function StartPCDMISProces(settingsFolder As String, visible As Boolean, version As String, waitUntilReady As Boolean) As PCDLRN.Application
            Dim app As PCDLRN.Application
            Try
                app = CType(HostObjects.GetObject(, "PCDLRN.Application"), PCDLRN.Application)
            Catch
                app = New PCDLRN.Application()
            End Try
            app.Visible = visible
            If waitUntilReady Then app.WaitUntilReady(300)
            If Not String.IsNullOrEmpty(version) AndAlso Not String.IsNullOrEmpty(settingsFolder) AndAlso Directory.Exists(settingsFolder) Then
                File.WriteAllText(Path.Combine(settingsFolder, VersionFile), version)
            End If
            Return app
        End Function

        ''' <summary>Closes the host's part programs and ends host processes (PCDLRN) still running.</summary>
        Public Function ClosePCDMISProces(settingsFolder As String, app As PCDLRN.Application) As Boolean
            Try
                If app IsNot Nothing Then app.PartPrograms.CloseAll()
                Dim w As New LORROTIX.WinAPI()
                For Each p In Process.GetProcessesByName("PCDLRN")
                    If w.CloseProcessByPID(p.Id, 5) > 0 Then p.Kill()
                Next
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>The version last started (recorded in settingsFolder); without one, the version
        ''' of the host that is here (the PCDLRN assembly).</summary>
        Public Function GetLastUsedPCDMISVersion(settingsFolder As String, installedOnly As Boolean) As String
            Dim file = If(String.IsNullOrEmpty(settingsFolder), "", Path.Combine(settingsFolder, VersionFile))
            If file <> "" AndAlso IO.File.Exists(file) Then
                Dim text = IO.File.ReadAllText(file).Trim()
                If text <> "" Then Return text
            End If
            Dim v = GetType(PCDLRN.Application).Assembly.GetName().Version
            Return $"{v.Major}.{v.Minor}"
        End Function

        ''' <summary>"2019 R2", "2019.2", "2019 MR1" → "2019.2"/"2019.1";
        ''' a plain version "14.2.728" → "14.2". "" when no version is in the text.</summary>
        Public Function ConvertPCDMISVersionStringToVersion(settingsFolder As String, versionText As String) As String
            If String.IsNullOrWhiteSpace(versionText) Then Return ""
            Dim m = Regex.Match(versionText, "(\d{4})\s*(?:M?R|\.)\s*(\d+)", RegexOptions.IgnoreCase)
            If m.Success Then Return $"{m.Groups(1).Value}.{m.Groups(2).Value}"
            m = Regex.Match(versionText, "(\d+)\.(\d+)")
            If m.Success Then Return $"{m.Groups(1).Value}.{m.Groups(2).Value}"
            m = Regex.Match(versionText, "\d{4}")
            Return If(m.Success, m.Value & ".0", "")
        End Function

        ''' <summary>The dimension values of cmd: one entry for a dimension command of the host
        ''' stand-in (NOMINAL, MEASURED, PLUSTOL, MINUSTOL, optional AXIS and DIMENSION_TYPE); an
        ''' empty list for other commands; Nothing when there is no command.</summary>
        Public Function DimensionCommand(settingsFolder As String, cmd As PCDLRN.Command, arm As Integer,
                                         dimensionKey As String, geoTolKey As String) As List(Of ClassDimension)
            If cmd Is Nothing Then Return Nothing
            Dim result As New List(Of ClassDimension)
            If Not cmd.IsDimension Then Return result
            Dim nominal = Number(cmd, "NOMINAL"), measured = Number(cmd, "MEASURED")
            Dim plus = Number(cmd, "PLUSTOL"), minus = -Math.Abs(Number(cmd, "MINUSTOL"))
            Dim deviation = measured - nominal
            Dim axis = FieldText(cmd, "AXIS"), kind = FieldText(cmd, "DIMENSION_TYPE")
            result.Add(New ClassDimension With {
                .ID = cmd.ID,
                .AxisLetter = If(axis = "", "M", axis),
                .DimensionType = If(kind = "", "LOCATION", kind),
                .IsFCFCommand = cmd.IsFCFCommand,
                .Nominal = nominal, .Deviation = deviation,
                .UTol = plus, .LTol = minus, .Bonus = 0,
                .OutOfTol = If(deviation > plus, deviation - plus, If(deviation < minus, deviation - minus, 0))})
            Return result
        End Function

        Private Shared Function Number(cmd As PCDLRN.Command, name As String) As Double
            Dim value As Double
            Double.TryParse(FieldText(cmd, name), NumberStyles.Float, CultureInfo.InvariantCulture, value)
            Return value
        End Function

        ''' <summary>A named field of a host stand-in command (its field table is not public).</summary>
        Private Shared Function FieldText(cmd As PCDLRN.Command, name As String) As String
            Dim getter = GetType(PCDLRN.Command).GetMethod("Field", BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public, Nothing, {GetType(String)}, Nothing)
            If getter Is Nothing Then Throw New MissingMethodException("PCDLRN.Command", "Field")
            Return If(CStr(getter.Invoke(cmd, {name})), "")
        End Function

    End Class

    ''' <summary>One dimension (axis) of a dimension command.</summary>
    Public Class ClassDimension
        Public Property ID As String = ""
        Public Property AxisLetter As String = ""
        Public Property DimensionType As String = ""
        Public Property IsFCFCommand As Boolean
        Public Property Nominal As Double
        Public Property Deviation As Double
        Public Property UTol As Double
        Public Property LTol As Double
        Public Property Bonus As Double
        Public Property OutOfTol As Double
    End Class

End Namespace
