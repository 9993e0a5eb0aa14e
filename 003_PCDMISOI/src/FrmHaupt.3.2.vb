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
    ''' Returns True when nothing needs moving or the move finished, and False when PCDLRN is not
    ''' running, a permission is missing or an exception occurs.
    ''' </summary>
    Private Function MoveAllUserSettingsFolder() As Boolean
        ' Define the source and destination folders
        Dim PRC As String = New StackTrace().GetFrame(0).GetMethod().Name
        Try

            ' if command line in shortcut and that contain start parameter for start of program with log entry or debug
            If Command().ToString().Trim() <> "" Then
                Dim splitCommand() As String = Command().ToString().Split("|"c)
                If splitCommand.Length > 0 Then
                    Select Case splitCommand(0).Trim().Replace("/", "").ToUpper()
                        Case "DEBUG", "LOG", "LOGGING" ' debug funktion auf true wenn eingestellt
                            DebugMode = True
                    End Select
                End If
            End If

            LogFileName = IO.Path.Combine(APPSetting.FolderAlleUserEinstellungen, "OperatorInterface.log")
            ' An access-denied error only shows a message and the move goes on. Any other delete
            ' error goes to the outer catch and returns False.
            If IO.File.Exists(LogFileName) Then
                Try
                    IO.File.Delete(LogFileName)
                Catch ex1 As UnauthorizedAccessException
                    Dim nichtgenuegendZugriffsrechte As String = ex1.Message
                    MessageBox.Show(New Form() With {.TopMost = True}, nichtgenuegendZugriffsrechte,
                                    PRC,
                                    MessageBoxButtons.OK,
                                    MessageBoxIcon.Error)
                End Try
            End If

            Dim sourceDir As String = APPSetting.OldFolderAlleUserEinstellungen
            Dim destFolderHexagonFolder As String = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments).ToString & "\Hexagon\"
            Dim destFolder = destFolderHexagonFolder & My.Application.Info.AssemblyName & "\"
            ' The move only runs when the old folder holds PCDOI.ini and the public folder does
            ' not, so an existing public copy is never overwritten. sourceDir must end with a
            ' backslash, because the file name is appended directly.
            Dim PCDMISProperDir As Boolean = (IO.Directory.Exists(sourceDir) And IO.File.Exists(sourceDir & "PCDOI.ini") And Not IO.File.Exists(destFolder & "PCDOI.ini"))

            Select Case PCDMISProperDir
                Case True
                    ' The Hexagon parent is created before the permission checks below, because
                    ' they test rights on that folder.
                    If Not IO.Directory.Exists(destFolder) Then
                        Dim objFolderRights As New UserAccessRights(sourceDir)

                        ' Furst alle Programmoberflaechen und PCDLRNs schliessen

                        If Not IO.Directory.Exists(destFolderHexagonFolder) Then
                            ' Create Destination Folder
                            MkDir(destFolderHexagonFolder)
                        End If
                        ' This relies on the trailing backslash: "C:\Data\OI\" splits to {"C:",
                        ' "Data", "OI", ""}, and index Length - 2 = 2 gives "OI".
                        Dim OIName = Split(sourceDir, "\")(Split(sourceDir, "\").Length - 2)
                        NachFensterSuchenUndSchliessen(OIName)
                        ' Open routines can only be closed through a running PCDLRN. Without one,
                        ' the user is told and nothing is moved.
                        If ProzesGestartet("PCDLRN") Then   ' Case exist open routine
                            If IsNothing(PCD.App) Then
                                ' Attaches to the running PCDLRN instance instead of starting a
                                ' new one.
                                PCD.App = GetObject("", "PCDLRN.Application")
                            End If

                            ' Keeps the original visibility so it can be restored once the
                            ' routines are closed.
                            Dim PCDLRNVisible = PCD.App.Visible
                            PCD.App.Visible = False

                            CloseAllPartPrograms(PCD.App.Visible, LblCurrentPlace)
                            System.Threading.Thread.Sleep(200)

                            If DebugMode Then
                                WriteLogFile($"PRC: {PRC}; PCD.App.Visible = {PCD.App.Visible}", NameOf(MoveAllUserSettingsFolder))
                            End If

                            Dim TempPP = IO.Path.Combine(destFolderHexagonFolder, "PC-DMIS\TempPP.prg")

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
                            ' Both rights on the Hexagon\PC-DMIS folder are required before a
                            ' routine is created there. Without them the move is aborted.
                            If foldersDeletePermission AndAlso foldersWritePermission Then
                                ' Removes a leftover TempPP.prg so that Add does not meet an
                                ' existing file.
                                If IO.File.Exists(TempPP) Then
                                    IO.File.Delete(TempPP)
                                End If
                                ' The new offline routine is closed again by the next
                                ' CloseAllPartPrograms call.
                                PCD.Part = PCD.App.PartPrograms.Add(TempPP, PCDLRN.UNITTYPE.INCH, "OFFLINE", "PRESET")
                                System.Threading.Thread.Sleep(500)
                            Else
                                Return False
                            End If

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

                        ' The move removes the source folder, so delete rights on sourceDir are
                        ' required first.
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

                        ' This is only set after a successful move. In the other branches it keeps
                        ' its previous value.
                        SettingsMovedToPublic = True
                    End If
                ' Nothing is moved here, but the Hexagon parent is still created when the public
                ' folder is missing.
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
            Return True

        Catch ex As Exception
            If DebugMode Then
                WriteLogFile($"PRC: {PRC}; Action = FALSE", NameOf(MoveAllUserSettingsFolder))
            End If
            ' Any exception is logged and the function falls through to return False.
            WriteError(ex.StackTrace, True, False)
        End Try
        Return False
    End Function

#End Region

#Region "General RenameOldProgramDataSettings"

    ''' <summary>
    ''' Rewrites stored paths that still point to the old settings folder so they point to
    ''' FolderAlleUserEinstellungen. The list files are updated as well.
    ''' </summary>
    Private Sub RenameOldProgramDataSettings()
        Dim PRC As String = New StackTrace().GetFrame(0).GetMethod().Name
        Try

            With APPSetting
                ' Replace all user settings to ProgramData
                .BarcodeFileForReading = .BarcodeFileForReading.Replace(.OldFolderAlleUserEinstellungen, .FolderAlleUserEinstellungen)
                .FolderAlleEinstellungen = .FolderAlleEinstellungen.Replace(.OldFolderAlleUserEinstellungen, .FolderAlleUserEinstellungen)

                .FolderAlleUserEinstellungen = .FolderAlleUserEinstellungen.Replace(.OldFolderAlleUserEinstellungen, .FolderAlleUserEinstellungen)

                .FolderForErgebnisKonverterInfos = .FolderForErgebnisKonverterInfos.Replace(.OldFolderAlleUserEinstellungen, .FolderAlleUserEinstellungen)
                .ProgrammDefaultPath = .ProgrammDefaultPath.Replace(.OldFolderAlleUserEinstellungen, .FolderAlleUserEinstellungen)
                .ProgrammkopiePfad = .ProgrammkopiePfad.Replace(.OldFolderAlleUserEinstellungen, .FolderAlleUserEinstellungen)
            End With


            ' Datei verfügbar, die geöffnet und geändert werden kann
            ' cmdlist.set könnte vorhanden sein, die auch verändert wird
            ' wird mitgeändert.
            If IO.File.Exists(APPSetting.FolderAlleUserEinstellungen & "CmdsList.set") Then
                ' The file is rewritten at its new location, so FolderAlleUserEinstellungen must
                ' already hold the new folder, with a trailing backslash.
                ReplaceTheOldProgramDataFolderInsideOfList(APPSetting.FolderAlleUserEinstellungen & "CmdsList.set")
                Dim FF As Integer
                FF = FreeFile()
                Dim strArr As List(Of String)
                strArr = New List(Of String)()
                FileOpen(FF, APPSetting.FolderAlleUserEinstellungen & "CmdsList.set", OpenMode.Input, OpenAccess.Default, OpenShare.Default)
                Do While Not EOF(FF) ' Bis zum Dateiende wiederholen.
                    strArr.Add(LineInput(FF)) ' Daten aus der Datei lesen und an das Listenfeld Übergabe.
                Loop
                Dim dumystring As String = ""
                FileClose(FF)
                Dim i As Integer
                Dim strArrS As List(Of String)
                strArrS = New List(Of String)()
                Dim dumystringmodifi As String = ""
                For i = 0 To strArr.Count - 1
                    If Split(strArr(i), ";").Length > 1 Then
                        dumystringmodifi = Split(strArr(i), ";")(1)
                        ReplaceTheOldProgramDataFolderInsideOfList(dumystringmodifi)
                    End If
                Next
            End If
            If IO.File.Exists(APPSetting.FolderAlleUserEinstellungen & "EinzellaufEinrichtung.ini") Then
                ReplaceTheOldProgramDataFolderInsideOfList(APPSetting.FolderAlleUserEinstellungen & "EinzellaufEinrichtung.ini")
            End If
            If IO.File.Exists(APPSetting.FolderAlleUserEinstellungen & "ListenListe.ini") Then
                ReplaceTheOldProgramDataFolderInsideOfList(APPSetting.FolderAlleUserEinstellungen & "ListenListe.ini")
            End If
            If IO.File.Exists(APPSetting.FolderAlleUserEinstellungen & "PalettenprogrammeListe.ini") Then
                ReplaceTheOldProgramDataFolderInsideOfList(APPSetting.FolderAlleUserEinstellungen & "PalettenprogrammeListe.ini")
            End If


            ' This points to ProgramData\<AssemblyName>\, not the Public Documents folder used by
            ' MoveAllUserSettingsFolder. Paths under it are moved to FolderAlleUserEinstellungen,
            ' so "C:\ProgramData\OI\x.ini" becomes FolderAlleUserEinstellungen & "x.ini".
            Dim destFolder = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData).ToString & "\" & My.Application.Info.AssemblyName & "\"

            With APPSetting
                ' Dieses Parameter werden mitgeändert.

                If Not IsNothing(PfadImportGUIMehrlauf) Then
                    ' String.Replace is case-sensitive, so a stored path that differs only in
                    ' letter case is left unchanged.
                    PfadImportGUIMehrlauf = PfadImportGUIMehrlauf.Replace(destFolder, .FolderAlleUserEinstellungen)
                End If


                If Not IsNothing(PfadImportGUIEinzelllauf) Then
                    PfadImportGUIEinzelllauf = PfadImportGUIEinzelllauf.Replace(destFolder, .FolderAlleUserEinstellungen)
                End If

                If Not IsNothing(.BarcodeFileForReading) Then
                    .BarcodeFileForReading = .BarcodeFileForReading.Replace(destFolder, .FolderAlleUserEinstellungen)
                End If

                ' Only the list entries are checked for Nothing. GeladeneListe and Mehrfachlauf
                ' themselves must exist, or the catch is reached.
                If Not IsNothing(.GeladeneListe.Einzellauf) Then
                    .GeladeneListe.Einzellauf = .GeladeneListe.Einzellauf.Replace(destFolder, .FolderAlleUserEinstellungen)
                End If

                If Not IsNothing(.GeladeneListe.Mehrfachlauf.Messauftrag) Then
                    .GeladeneListe.Mehrfachlauf.Messauftrag = .GeladeneListe.Mehrfachlauf.Messauftrag.Replace(destFolder, .FolderAlleUserEinstellungen)
                End If

                If Not IsNothing(PfadBildEinzelllauf) Then
                    PfadBildEinzelllauf = PfadBildEinzelllauf.Replace(destFolder, .FolderAlleUserEinstellungen)
                End If

                If Not IsNothing(.ProgrammDefaultPath) Then
                    .ProgrammDefaultPath = .ProgrammDefaultPath.Replace(destFolder, .FolderAlleUserEinstellungen)
                End If

                If Not IsNothing(.ProgrammkopiePfad) Then
                    .ProgrammkopiePfad = .ProgrammkopiePfad.Replace(destFolder, .FolderAlleUserEinstellungen)
                End If

                ' RunExternalApplication must exist, because only its AplicationFullName is
                ' checked for Nothing.
                If Not IsNothing(.RunExternalApplication.AplicationFullName) Then
                    .RunExternalApplication.AplicationFullName = .RunExternalApplication.AplicationFullName.Replace(destFolder, .FolderAlleUserEinstellungen)
                End If

                If Not IsNothing(.StartProgrammNameEinfachlauf) Then
                    .StartProgrammNameEinfachlauf = .StartProgrammNameEinfachlauf.Replace(destFolder, .FolderAlleUserEinstellungen)
                End If

                If Not IsNothing(.StartProgrammNamePalettenlauf) Then
                    .StartProgrammNamePalettenlauf = .StartProgrammNamePalettenlauf.Replace(destFolder, .FolderAlleUserEinstellungen)
                End If

            End With

            If DebugMode Then
                WriteLogFile($"PRC: {PRC}; RenameOldProgramDataSettings = done", NameOf(RenameOldProgramDataSettings))
            End If


        Catch ex As Exception
            If DebugMode Then
                WriteLogFile($"PRC: {PRC}; RenameOldProgramDataSettings = FALSE", NameOf(RenameOldProgramDataSettings))
            End If
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

#End Region

End Class
