' Moves the application's all-user settings from an old folder to a per-application folder under
' the public documents Hexagon folder, then rewrites stored paths so they point at the new place.
' MoveAllUserSettingsFolder sets DebugMode from the command line and deletes the previous log. It
' moves the folder only when the old folder holds PCDOI.ini and the new one does not, and PCDLRN
' must be running for that. Along the way it hides the running PCDLRN instance, tests permissions
' by creating a temporary part program, and records success in SettingsMovedToPublic.
' RenameOldProgramDataSettings replaces old folder prefixes in APPSetting paths, in several form
' fields and inside list files.
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices
Imports System.Threading
Imports System.Reflection
Imports System.IO
Imports Newtonsoft.Json
Imports Engine

Partial Public Class FrmHaupt
    Inherits System.Windows.Forms.Form

#Region "General MoveAllUserSettingsFolder"

    ''' <summary>
    ''' Returns True when nothing needs moving or the move succeeded. It returns False when PCDLRN
    ''' is not running, a permission check fails, or any exception reaches the outer Catch.
    ''' </summary>
    Private Function MoveAllUserSettingsFolder() As Boolean
        ' Define the source and destination folders
        Dim PRC As String = New StackTrace().GetFrame(0).GetMethod().Name
        Try

            ' if command line in shortcut and that contain start parameter for start of program with log entry or debug
            If Command().ToString().Trim() <> "" Then
                ' Only the first "|"-separated token is checked, with slashes removed and
                ' upper-cased. For example, "/debug|x" yields "DEBUG", which turns DebugMode on.
                Dim splitCommand() As String = Command().ToString().Split("|"c)
                If splitCommand.Length > 0 Then
                    Select Case splitCommand(0).Trim().Replace("/", "").ToUpper()
                        Case "DEBUG", "LOG", "LOGGING" ' debug funktion auf true wenn eingestellt
                            DebugMode = True
                    End Select
                End If
            End If

            ' The log path is set and any previous log is deleted on every call, so each run
            ' starts a fresh log.
            LogFileName = IO.Path.Combine(APPSetting.FolderAlleUserEinstellungen, "OperatorInterface.log")
            If IO.File.Exists(LogFileName) Then
                Try
                    IO.File.Delete(LogFileName)
                Catch ex1 As UnauthorizedAccessException
                    ' Only a denied delete is reported here, in a message box owned by a new
                    ' TopMost form so it shows above other windows. Other delete errors fall to
                    ' the outer Catch and make the function return False.
                    Dim nichtgenuegendZugriffsrechte As String = ex1.Message
                    MessageBox.Show(New Form() With {.TopMost = True}, nichtgenuegendZugriffsrechte,
                                    PRC,
                                    MessageBoxButtons.OK,
                                    MessageBoxIcon.Error)
                End Try
            End If

            Dim sourceDir As String = APPSetting.OldFolderAlleUserEinstellungen
            ' Ends with a backslash, so destFolder becomes <public documents>\Hexagon\<assembly
            ' name>\.
            Dim destFolderHexagonFolder As String = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments).ToString & "\Hexagon\"
            Dim destFolder = destFolderHexagonFolder & My.Application.Info.AssemblyName & "\"
            ' The move is wanted only when the old folder exists and holds PCDOI.ini and the
            ' destination has no PCDOI.ini yet. "And" evaluates all three checks.
            Dim PCDMISProperDir As Boolean = (IO.Directory.Exists(sourceDir) And IO.File.Exists(sourceDir & "PCDOI.ini") And Not IO.File.Exists(destFolder & "PCDOI.ini"))

            Select Case PCDMISProperDir
                Case True
                    ' If the destination folder already exists without PCDOI.ini, nothing is
                    ' moved, SettingsMovedToPublic stays unchanged and the function still returns
                    ' True.
                    If Not IO.Directory.Exists(destFolder) Then
                        Dim objFolderRights As New UserAccessRights(sourceDir)

                        ' Furst alle Programmoberflaechen und PCDLRNs schliessen

                        If Not IO.Directory.Exists(destFolderHexagonFolder) Then
                            ' Create Destination Folder
                            MkDir(destFolderHexagonFolder)
                        End If
                        ' Takes the second-to-last "\"-separated segment, which relies on
                        ' sourceDir ending in "\". For example, "C:\ProgramData\Foo\" splits into
                        ' 4 parts and index 2 gives "Foo".
                        Dim OIName = Split(sourceDir, "\")(Split(sourceDir, "\").Length - 2)
                        NachFensterSuchenUndSchliessen(OIName)
                        ' The move goes ahead only with a running PCDLRN process; otherwise the
                        ' user is informed and False is returned before anything is moved.
                        If ProzesGestartet("PCDLRN") Then   ' Case exist open routine
                            If IsNothing(PCD.App) Then
                                ' GetObject with an empty path and a class name attaches to the
                                ' already running PCDLRN automation instance.
                                PCD.App = GetObject("", "PCDLRN.Application")
                            End If

                            ' The original visibility is stored so it can be restored on both the
                            ' denied-permission path and the success path.
                            Dim PCDLRNVisible = PCD.App.Visible
                            PCD.App.Visible = False

                            ' Open part programs are closed before the temporary program is
                            ' created; the short sleeps give PCDLRN time to process each step.
                            CloseAllPartPrograms(PCD.App.Visible, LblCurrentPlace)
                            System.Threading.Thread.Sleep(200)

                            If DebugMode Then
                                WriteLogFile($"PRC: {PRC}; PCD.App.Visible = {PCD.App.Visible}", NameOf(MoveAllUserSettingsFolder))
                            End If

                            Dim TempPP = IO.Path.Combine(destFolderHexagonFolder, "PC-DMIS\TempPP.prg")

                            ' Delete rights are checked on the PC-DMIS subfolder and write rights
                            ' on the temporary program file. Both must hold before PCDLRN is asked
                            ' to create a file there.
                            Dim foldersDeletePermission As Boolean = objFolderRights.DirectoryPermissionsExist(destFolderHexagonFolder,
                                                                                           destFolderHexagonFolder & "PC-DMIS",
                                                                                           "FileDelete",
                                                                                           Nothing)
                            Dim foldersWritePermission As Boolean = objFolderRights.DirectoryPermissionsExist(destFolderHexagonFolder,
                                                                                           TempPP,
                                                                                           "FileWrite",
                                                                                           Nothing)
                            If DebugMode Then
                                WriteLogFile($"PRC: {PRC}; Can write file = {foldersWritePermission}", NameOf(MoveAllUserSettingsFolder))
                                WriteLogFile($"PRC: {PRC}; Can delete file = {foldersDeletePermission}", NameOf(MoveAllUserSettingsFolder))
                            End If
                            If foldersDeletePermission AndAlso foldersWritePermission Then
                                If IO.File.Exists(TempPP) Then
                                    ' A leftover temporary program from an earlier run is removed
                                    ' first so that Add creates it fresh.
                                    IO.File.Delete(TempPP)
                                End If
                                ' Creates an offline inch part program at TempPP and stores it in
                                ' PCD.Part.
                                PCD.Part = PCD.App.PartPrograms.Add(TempPP, PCDLRN.UNITTYPE.INCH, "OFFLINE", "PRESET")
                                System.Threading.Thread.Sleep(500)
                            Else
                                PCD.App.Visible = PCDLRNVisible
                                Return False
                            End If

                            ' The second close also closes the temporary program just created, so
                            ' no routine is left open after the check.
                            CloseAllPartPrograms(PCD.App.Visible, LblCurrentPlace)
                            If DebugMode Then
                                WriteLogFile($"PRC: {PRC}; Open routines count = {PCD.App.PartPrograms.Count}", NameOf(MoveAllUserSettingsFolder))
                            End If
                            System.Threading.Thread.Sleep(200)

                            PCD.App.Visible = PCDLRNVisible
                            If DebugMode Then
                                WriteLogFile($"PRC: {PRC}; PCD.App.Visible = {PCD.App.Visible}", NameOf(MoveAllUserSettingsFolder))
                            End If
                        Else
                            InfoPCDMISMussGestartetWerden()
                            Return False
                        End If

                        ' Delete rights on the source folder are required, because MoveDirectory
                        ' removes the source after moving it.
                        Dim accessRightsDieOIImHauptProgramm As New UserAccessRights(sourceDir)
                        Dim userFoldersDeletePermission As Boolean = accessRightsDieOIImHauptProgramm.DirectoryPermissionsExist(sourceDir,
                                       sourceDir,
                                       "FileDelete",
                                       Nothing)
                        If userFoldersDeletePermission Then
                            ' Move Folder
                            My.Computer.FileSystem.MoveDirectory(sourceDir, destFolder)
                        Else
                            Return False
                        End If

                        ' Set only after the folder has actually been moved.
                        SettingsMovedToPublic = True
                    End If
                ' When no move is needed, only the Hexagon parent folder is created if it is
                ' missing; the per-application folder itself is not created here.
                Case False
                    ' Noting to do Public folder settings
                    If Not IO.Directory.Exists(destFolder) Then
                        If Not IO.Directory.Exists(destFolderHexagonFolder) Then
                            ' Create Destination Folder
                            MkDir(destFolderHexagonFolder)
                        End If
                    End If
            End Select
            If DebugMode Then
                WriteLogFile($"PRC: {PRC}; Action = done", NameOf(MoveAllUserSettingsFolder))
            End If
            ' Reached after either branch finishes without an early return.
            Return True

        Catch ex As Exception
            If DebugMode Then
                WriteLogFile($"PRC: {PRC}; Action = FALSE", NameOf(MoveAllUserSettingsFolder))
            End If
            ' Only the stack trace is passed on; execution then falls through to Return False.
            WriteError(ex.StackTrace, True, False)
        End Try
        Return False
    End Function

#End Region

#Region "General RenameOldProgramDataSettings"

    ''' <summary>
    ''' Has no return value: an exception is logged and swallowed, so a failure partway leaves
    ''' earlier paths rewritten and later ones unchanged.
    ''' </summary>
    Private Sub RenameOldProgramDataSettings()

        ' Used only in the debug log lines.
        Dim PRC As String = New StackTrace().GetFrame(0).GetMethod().Name

        Try

            ' The first pass replaces OldFolderAlleUserEinstellungen with
            ' FolderAlleUserEinstellungen in the settings paths and in the listed files.
            With APPSetting

                ' Replace swaps the old folder prefix for the current one and is case-sensitive;
                ' paths not containing the old folder stay as they are. For example, with old
                ' "C:\ProgramData\Foo\" and current "C:\Users\Public\Documents\Hexagon\Foo\",
                ' "C:\ProgramData\Foo\Codes.txt" becomes
                ' "C:\Users\Public\Documents\Hexagon\Foo\Codes.txt".
                .BarcodeFileForReading = .BarcodeFileForReading.Replace(.OldFolderAlleUserEinstellungen, .FolderAlleUserEinstellungen)

                ' The same prefix swap is applied to FolderAlleEinstellungen, so it follows the
                ' settings folder too.
                .FolderAlleEinstellungen = .FolderAlleEinstellungen.Replace(.OldFolderAlleUserEinstellungen, .FolderAlleUserEinstellungen)
                ' Changes only when this folder still contains the old folder path.
                .FolderAlleUserEinstellungen = .FolderAlleUserEinstellungen.Replace(.OldFolderAlleUserEinstellungen, .FolderAlleUserEinstellungen)
                ' Result-converter, default program and program-copy paths get the same swap;
                ' values that do not contain the old prefix keep their contents.
                .FolderForErgebnisKonverterInfos = .FolderForErgebnisKonverterInfos.Replace(.OldFolderAlleUserEinstellungen, .FolderAlleUserEinstellungen)
                .ProgrammDefaultPath = .ProgrammDefaultPath.Replace(.OldFolderAlleUserEinstellungen, .FolderAlleUserEinstellungen)
                .ProgrammkopiePfad = .ProgrammkopiePfad.Replace(.OldFolderAlleUserEinstellungen, .FolderAlleUserEinstellungen)

                'changes all user settings folder names for list content

                If File.Exists(.FolderAlleUserEinstellungen & "CmdsList.set") Then
                    ' The list file itself is rewritten first, then read again line by line. Each
                    ' line's second ";"-separated field is treated as a file path, and that file
                    ' is rewritten too. For "A;C:\x\Msg.txt;B" the field is "C:\x\Msg.txt"; lines
                    ' without ";" are skipped. Reading after the rewrite means those fields
                    ' already carry the new folder.
                    ReplaceTheOldProgramDataFolderInsideOfList(.FolderAlleUserEinstellungen & "CmdsList.set")

                    ' FreeFile supplies an unused file number that FileClose releases once all
                    ' lines are read.
                    Dim FiNr As Integer = FreeFile()
                    ' The whole list is read into memory before any referenced file is rewritten,
                    ' and the list file is closed before those rewrites.
                    Dim lstZeilen As New List(Of String)
                    FileOpen(FiNr, .FolderAlleUserEinstellungen & "CmdsList.set", OpenMode.Input)
                    Do While Not EOF(FiNr)
                        lstZeilen.Add(LineInput(FiNr))
                    Loop
                    FileClose(FiNr)

                    ' Holds the second field of the line currently being processed.
                    Dim CmdOIMsgFilePath As String = String.Empty

                    For i As Integer = 0 To lstZeilen.Count - 1
                        ' Lines with more than two fields still use only index 1; any later fields
                        ' are ignored.
                        If Split(lstZeilen.Item(i), ";").Length > 1 Then
                            CmdOIMsgFilePath = Split(lstZeilen.Item(i), ";")(1)
                            ReplaceTheOldProgramDataFolderInsideOfList(CmdOIMsgFilePath)
                        End If
                    Next

                End If

                ' The remaining list files are rewritten only when they exist.
                If File.Exists(.FolderAlleUserEinstellungen & "EinzellaufEinrichtung.ini") Then
                    ReplaceTheOldProgramDataFolderInsideOfList(.FolderAlleUserEinstellungen & "EinzellaufEinrichtung.ini")
                End If
                If File.Exists(.FolderAlleUserEinstellungen & "ListenListe.ini") Then
                    ReplaceTheOldProgramDataFolderInsideOfList(.FolderAlleUserEinstellungen & "ListenListe.ini")
                End If
                If File.Exists(.FolderAlleUserEinstellungen & "PalettenprogrammeListe.ini") Then
                    ReplaceTheOldProgramDataFolderInsideOfList(.FolderAlleUserEinstellungen & "PalettenprogrammeListe.ini")
                End If

                ' A second pass maps paths still under CommonApplicationData\<assembly name>\ onto
                ' the current folder. This prefix differs from OldFolderAlleUserEinstellungen, so
                ' both passes are needed.
                Dim ProgramDataPath As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData).ToString & "\" & My.Application.Info.AssemblyName & "\"

                With APPSetting

                    ' Values that are Nothing are skipped. Names without a leading dot are form
                    ' members rather than APPSetting properties.
                    If Not IsNothing(PfadImportGUIMehrlauf) Then PfadImportGUIMehrlauf = PfadImportGUIMehrlauf.Replace(ProgramDataPath, .FolderAlleUserEinstellungen)
                    If Not IsNothing(PfadImportGUIEinzelllauf) Then PfadImportGUIEinzelllauf = PfadImportGUIEinzelllauf.Replace(ProgramDataPath, .FolderAlleUserEinstellungen)
                    If Not IsNothing(.BarcodeFileForReading) Then .BarcodeFileForReading = .BarcodeFileForReading.Replace(ProgramDataPath, .FolderAlleUserEinstellungen)
                    ' Both the single-run and multi-run loaded list paths are remapped so a reload
                    ' finds them under the new folder.
                    If Not IsNothing(.GeladeneListe.Einzellauf) Then .GeladeneListe.Einzellauf = .GeladeneListe.Einzellauf.Replace(ProgramDataPath, .FolderAlleUserEinstellungen)
                    If Not IsNothing(.GeladeneListe.Mehrfachlauf.Messauftrag) Then .GeladeneListe.Mehrfachlauf.Messauftrag = .GeladeneListe.Mehrfachlauf.Messauftrag.Replace(ProgramDataPath, .FolderAlleUserEinstellungen)
                    If Not IsNothing(PfadBildEinzelllauf) Then PfadBildEinzelllauf = PfadBildEinzelllauf.Replace(ProgramDataPath, .FolderAlleUserEinstellungen)
                    If Not IsNothing(.ProgrammDefaultPath) Then .ProgrammDefaultPath = .ProgrammDefaultPath.Replace(ProgramDataPath, .FolderAlleUserEinstellungen)
                    If Not IsNothing(.ProgrammkopiePfad) Then .ProgrammkopiePfad = .ProgrammkopiePfad.Replace(ProgramDataPath, .FolderAlleUserEinstellungen)
                    ' The external application's path is remapped too, but only when it lies under
                    ' the old CommonApplicationData folder.
                    If Not IsNothing(.RunExternalApplication.AplicationFullName) Then .RunExternalApplication.AplicationFullName = .RunExternalApplication.AplicationFullName.Replace(ProgramDataPath, .FolderAlleUserEinstellungen)
                    If Not IsNothing(.StartProgrammNameEinfachlauf) Then .StartProgrammNameEinfachlauf = .StartProgrammNameEinfachlauf.Replace(ProgramDataPath, .FolderAlleUserEinstellungen)
                    If Not IsNothing(.StartProgrammNamePalettenlauf) Then .StartProgrammNamePalettenlauf = .StartProgrammNamePalettenlauf.Replace(ProgramDataPath, .FolderAlleUserEinstellungen)

                End With

            End With

            ' Reached only when every rewrite above completed without an exception.
            If DebugMode Then WriteLogFile(String.Format("PRC: {0}; RenameOldProgramDataSettings = done", PRC), "RenameOldProgramDataSettings")

        Catch ex As Exception
            ' Logged when any step above throws; the rewrites done before the failure are kept.
            If DebugMode Then WriteLogFile(String.Format("PRC: {0}; RenameOldProgramDataSettings = FALSE", PRC), "RenameOldProgramDataSettings")
            ' The exception is logged and swallowed, so callers cannot tell from the call itself
            ' whether the rewrite completed.
            WriteError(ex.StackTrace, True, False)
        End Try

    End Sub

#End Region

End Class
