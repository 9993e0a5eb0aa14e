' Stand-in for the maker's host engine library Engine_PCDLRN: class LORROTIX.WinAPI, window and
' process helpers. The same class also stands as Global.LORROTIX.WinAPI, because the program's
' unqualified "LORROTIX.WinAPI" binds to the global namespace LORROTIX (project 001) first.
Imports System.Runtime.InteropServices

Namespace Engine_PCDLRN.LORROTIX

    Public Class WinAPI

        Private ReadOnly _processName As String
        Private ReadOnly _exactName As Boolean

        Public Sub New()
            Me.New("", True)
        End Sub

        ''' <param name="processName">The process that EqualUserPrivileg compares with this one.</param>
        ''' <param name="exactName">False: any process whose name starts with processName.</param>
        Public Sub New(processName As String, exactName As Boolean)
            _processName = If(processName, "")
            _exactName = exactName
        End Sub

        <DllImport("user32.dll", CharSet:=CharSet.Unicode)>
        Private Shared Function FindWindow(lpClassName As String, lpWindowName As String) As IntPtr
        End Function

        <DllImport("advapi32.dll", SetLastError:=True)>
        Private Shared Function OpenProcessToken(process As IntPtr, access As Integer, ByRef token As IntPtr) As Boolean
        End Function

        <DllImport("advapi32.dll", SetLastError:=True)>
        Private Shared Function GetTokenInformation(token As IntPtr, infoClass As Integer, ByRef info As Integer, length As Integer, ByRef returned As Integer) As Boolean
        End Function

        <DllImport("kernel32.dll")>
        Private Shared Function CloseHandle(handle As IntPtr) As Boolean
        End Function

        ''' <summary>Whether a top-level window of that class (and title, if given) exists. Where
        ''' there are no Windows windows (no user32), none exists.</summary>
        Public Function FindApplicationWindow(className As String, windowTitle As String) As Boolean
            Try
                Return FindWindow(className, windowTitle) <> IntPtr.Zero
            Catch ex As Exception When TypeOf ex Is DllNotFoundException OrElse TypeOf ex Is EntryPointNotFoundException
                Return False
            End Try
        End Function

        ''' <summary>Whether the named process runs with the same rights as this one (Windows: both
        ''' elevated or both not; elsewhere: the same effective user). False when it does not run.</summary>
        Public ReadOnly Property EqualUserPrivileg As Boolean
            Get
                Dim mine = Privilege(Process.GetCurrentProcess())
                Dim others = Matching()
                Try
                    Return others.Length > 0 AndAlso mine IsNot Nothing AndAlso others.All(Function(p) mine = Privilege(p))
                Finally
                    For Each p In others : p.Dispose() : Next
                End Try
            End Get
        End Property

        ''' <summary>Asks the process to close (its main window) and waits up to waitSeconds.
        ''' 0: it has ended (or was not there); 1: it still runs.</summary>
        Public Function CloseProcessByPID(pid As Integer, waitSeconds As Integer) As Integer
            Try
                Using p = Process.GetProcessById(pid)
                    p.CloseMainWindow()
                    Return If(p.WaitForExit(Math.Max(waitSeconds, 0) * 1000), 0, 1)
                End Using
            Catch ex As ArgumentException
                Return 0
            Catch ex As InvalidOperationException
                Return 0
            End Try
        End Function

        ''' <summary>Ends every process of that name; returns how many were ended.</summary>
        Public Function KillProcess(processName As String) As Integer
            Dim count = 0
            For Each p In Process.GetProcessesByName(processName)
                Try
                    p.Kill()
                    p.WaitForExit(2000)
                    count += 1
                Catch
                Finally
                    p.Dispose()
                End Try
            Next
            Return count
        End Function

        Private Function Matching() As Process()
            If _processName = "" Then Return New Process() {}
            If _exactName Then Return Process.GetProcessesByName(_processName)
            Return Process.GetProcesses().Where(Function(p) p.ProcessName.StartsWith(_processName, StringComparison.OrdinalIgnoreCase)).ToArray()
        End Function

        ''' <summary>"elevated"/"limited" on Windows, "uid N" elsewhere; Nothing when unreadable.</summary>
        Private Shared Function Privilege(p As Process) As String
            If Environment.OSVersion.Platform = PlatformID.Win32NT Then
                Dim token As IntPtr
                Try
                    If Not OpenProcessToken(p.Handle, &H8, token) Then Return Nothing ' TOKEN_QUERY
                    Dim elevated, size As Integer
                    If Not GetTokenInformation(token, 20, elevated, 4, size) Then Return Nothing ' TokenElevation
                    Return If(elevated <> 0, "elevated", "limited")
                Catch
                    Return Nothing
                Finally
                    If token <> IntPtr.Zero Then CloseHandle(token)
                End Try
            End If
            Try
                Dim uidLine = File.ReadAllLines($"/proc/{p.Id}/status").FirstOrDefault(Function(l) l.StartsWith("Uid:"))
                Return If(uidLine Is Nothing, Nothing, "uid " & uidLine.Split({ControlChars.Tab, " "c}, StringSplitOptions.RemoveEmptyEntries)(2))
            Catch
                Return Nothing
            End Try
        End Function

    End Class

End Namespace

Namespace Global.LORROTIX

    ''' <summary>Engine_PCDLRN.LORROTIX.WinAPI under the name the program also uses.</summary>
    Public Class WinAPI
        Inherits Engine_PCDLRN.LORROTIX.WinAPI

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(processName As String, exactName As Boolean)
            MyBase.New(processName, exactName)
        End Sub

    End Class

End Namespace
