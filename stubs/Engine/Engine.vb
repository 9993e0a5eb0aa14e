' Stand-in for the maker's general library "Engine": the settings folder (Applications), access
' checks by trial (UserAccessRights), a folder picker (OpenFolderDialog) and the release of COM
' objects (ReleaseComObjects). Only the members the program calls.
Imports System.Runtime.InteropServices
Imports System.Threading.Tasks
Imports Microsoft.Win32

Namespace Engine

    Public Class Applications

        ''' <summary>The folder for settings shared by all users of vendor\product (vendor "" is left
        ''' out), created if missing. Windows: under CommonApplicationData; elsewhere (no shared,
        ''' writable data folder): under the user's profile (LocalApplicationData).</summary>
        Public Function GetPathFolderAllUserSettings(vendor As String, product As String, Optional subFolder As String = Nothing) As String
            Dim root = Environment.GetFolderPath(If(Environment.OSVersion.Platform = PlatformID.Win32NT,
                                                    Environment.SpecialFolder.CommonApplicationData,
                                                    Environment.SpecialFolder.LocalApplicationData))
            Dim folder = root
            For Each part In {vendor, product, subFolder}
                If Not String.IsNullOrEmpty(part) Then folder = Path.Combine(folder, part)
            Next
            Directory.CreateDirectory(folder)
            Return folder
        End Function

    End Class

    ''' <summary>Checks a right by trying it: read the folder or file, create and delete a probe file
    ''' or folder. A check that does not end within the time-out (network paths) fails.</summary>
    Public Class UserAccessRights

        Private ReadOnly _path As String

        Public Sub New(Optional path As String = "")
            _path = path
        End Sub

        ''' <param name="right">FileRead, FileCopy, FileWrite, FileDelete or MkDir.</param>
        Public Function DirectoryPermissionsExist(logFolder As String, fileOrDir As String, right As String,
                                                  Optional unused As Object = Nothing, Optional timeoutMs As Integer = 0) As Boolean
            Dim target = If(String.IsNullOrEmpty(fileOrDir), _path, fileOrDir)
            Try
                Dim check = Task.Run(Function() Probe(target, right))
                If timeoutMs > 0 AndAlso Not check.Wait(timeoutMs) Then
                    EngineLog.Write(logFolder, $"Access check timed out: {right} on {target}")
                    Return False
                End If
                If Not check.Result Then EngineLog.Write(logFolder, $"No right {right} on {target}")
                Return check.Result
            Catch ex As Exception
                EngineLog.Write(logFolder, $"Access check {right} on {target} failed: {ex.GetBaseException().Message}")
                Return False
            End Try
        End Function

        Private Shared Function Probe(target As String, right As String) As Boolean
            If String.IsNullOrEmpty(target) Then Return False
            Dim isFile = File.Exists(target)
            Dim folder = If(isFile OrElse (Not Directory.Exists(target) AndAlso Path.HasExtension(target)), Path.GetDirectoryName(target), target)
            Try
                Select Case right.ToUpperInvariant()
                    Case "FILEREAD"
                        If isFile Then
                            Using File.OpenRead(target) : End Using
                        Else
                            Directory.GetFileSystemEntries(folder)
                        End If
                    Case "FILEWRITE", "FILECOPY", "FILEDELETE"
                        If isFile AndAlso right.ToUpperInvariant() = "FILEWRITE" Then
                            Using New FileStream(target, FileMode.Open, FileAccess.Write, FileShare.ReadWrite) : End Using
                        End If
                        If isFile AndAlso right.ToUpperInvariant() = "FILEDELETE" AndAlso
                           (File.GetAttributes(target) And FileAttributes.ReadOnly) <> 0 Then Return False
                        Dim probeFile = Path.Combine(folder, "~rights_" & Guid.NewGuid().ToString("N") & ".tmp")
                        File.WriteAllText(probeFile, "")
                        File.Delete(probeFile)
                    Case "MKDIR"
                        Dim parent = target
                        Do While Not String.IsNullOrEmpty(parent) AndAlso Not Directory.Exists(parent)
                            parent = Path.GetDirectoryName(parent.TrimEnd("\"c, "/"c))
                        Loop
                        If String.IsNullOrEmpty(parent) Then Return False
                        Dim probeDir = Path.Combine(parent, "~rights_" & Guid.NewGuid().ToString("N"))
                        Directory.CreateDirectory(probeDir)
                        Directory.Delete(probeDir)
                    Case Else
                        Return False
                End Select
                Return True
            Catch ex As UnauthorizedAccessException
                Return False
            Catch ex As IOException
                Return False
            Catch ex As Security.SecurityException
                Return False
            End Try
        End Function

        ''' <summary>Whether the key (e.g. "HKEY_CURRENT_USER\Software\X\") can be opened for writing;
        ''' a key not there yet is judged by its nearest existing parent.</summary>
        Public Function WritePermissionsForRegistryExist(logFolder As String, keyPath As String) As Boolean
            Try
                Dim parts = keyPath.Trim("\"c).Split("\"c)
                Dim hive As RegistryKey
                Select Case parts(0).ToUpperInvariant()
                    Case "HKEY_CLASSES_ROOT", "HKCR" : hive = Registry.ClassesRoot
                    Case "HKEY_CURRENT_USER", "HKCU" : hive = Registry.CurrentUser
                    Case "HKEY_LOCAL_MACHINE", "HKLM" : hive = Registry.LocalMachine
                    Case "HKEY_USERS", "HKU" : hive = Registry.Users
                    Case Else
                        EngineLog.Write(logFolder, "Unknown registry hive: " & keyPath)
                        Return False
                End Select
                For n = parts.Length - 1 To 1 Step -1
                    Dim name = String.Join("\", parts, 1, n)
                    Using existing = hive.OpenSubKey(name, False)
                        If existing Is Nothing Then Continue For
                    End Using
                    Using writable = hive.OpenSubKey(name, True)
                        Return writable IsNot Nothing
                    End Using
                Next
                Using writable = hive.OpenSubKey("", True)
                    Return writable IsNot Nothing
                End Using
            Catch ex As Exception
                EngineLog.Write(logFolder, $"No write access to {keyPath}: {ex.GetBaseException().Message}")
                Return False
            End Try
        End Function

    End Class

    ''' <summary>A folder picker (the system's folder browser). With AllowMultiselect the one folder
    ''' chosen is the only entry of SelectedFolders.</summary>
    Public Class OpenFolderDialog

        Public Property InitialDirectory As String
        Public Property AllowMultiselect As Boolean
        Public Property SelectedPath As String = ""

        Public ReadOnly Property SelectedFolders As String()
            Get
                Return If(String.IsNullOrEmpty(SelectedPath), New String() {}, {SelectedPath})
            End Get
        End Property

        Public Function ShowDialog(Optional owner As IWin32Window = Nothing) As DialogResult
            Using dlg As New FolderBrowserDialog With {.ShowNewFolderButton = True}
                If Not String.IsNullOrEmpty(InitialDirectory) AndAlso Directory.Exists(InitialDirectory) Then dlg.SelectedPath = InitialDirectory
                Dim result = If(owner Is Nothing, dlg.ShowDialog(), dlg.ShowDialog(owner))
                If result = DialogResult.OK Then SelectedPath = dlg.SelectedPath
                Return result
            End Using
        End Function

    End Class

    Public Class ReleaseComObjects

        ''' <summary>Releases each COM object of objs in the order given (children first, the
        ''' application last); other objects are left to the garbage collector. False when a release
        ''' failed (logged in logFolder).</summary>
        Public Function ReleaseComObjects(objs As Object(), logFolder As String) As Boolean
            Dim ok = True
            If objs Is Nothing Then Return True
            For Each obj In objs
                Try
                    If obj IsNot Nothing AndAlso Marshal.IsComObject(obj) Then Marshal.FinalReleaseComObject(obj)
                Catch ex As Exception
                    ok = False
                    EngineLog.Write(logFolder, "Release of a COM object failed: " & ex.Message)
                End Try
            Next
            GC.Collect()
            GC.WaitForPendingFinalizers()
            Return ok
        End Function

    End Class

    ''' <summary>Failures of the checks above, appended to Engine.log in the log folder given.</summary>
    Friend Module EngineLog
        Sub Write(folder As String, text As String)
            Try
                If String.IsNullOrEmpty(folder) OrElse Not Directory.Exists(folder) Then Return
                File.AppendAllText(Path.Combine(folder, "Engine.log"), $"{DateTime.Now:yyyy-MM-dd HH:mm:ss} {text}{Environment.NewLine}")
            Catch
            End Try
        End Sub
    End Module

End Namespace
