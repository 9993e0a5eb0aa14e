Imports System.IO
Imports System.Windows.Forms
Imports System.Threading
Imports System.Reflection
Imports Newtonsoft.Json
Imports CsPcdParser
Imports System.Drawing.Drawing2D

Imports System.Net.Sockets
Imports System.Xml.Serialization

Partial Public Class FrmHaupt
    Inherits System.Windows.Forms.Form



    ''' <summary>
    ''' Returns False when the measuring process is not running, a permission check fails, or any
    ''' exception reaches the outer Catch. It returns True otherwise, including when nothing needed
    ''' moving.
    ''' </summary>
    Private Function MoveAllUserSettingsFolder() As Boolean

        Dim bMoveSuccess As Boolean = True
        ' PRC is this method's own name, read from the current stack frame, and tags message boxes
        ' and log lines.
        Dim PRC As String = New StackTrace().GetFrame(0).GetMethod().Name

        Try

            ' Only the first "|"-separated token of the raw command line is checked, with slashes
            ' removed and case ignored. For example, "/debug|x" turns DebugMode on; DebugMode is
            ' never switched off here.
            If Command().ToString.Trim <> "" Then
                Dim tmpArr() As String
                tmpArr = Command().ToString.Split(New Char() {"|"c})

                If tmpArr.Length > 0 Then
                    Const DEBUG_USER As String = "DEBUG"
                    Const LOG_USER As String = "LOG"
                    Const LOGGING_USER As String = "LOGGING"

                    Select Case tmpArr(0).Trim.Replace("/", "").ToUpper
                        Case DEBUG_USER, LOG_USER, LOGGING_USER
                            DebugMode = True
                    End Select
                End If
            End If

            ' The log in the current settings folder is deleted so each run starts a fresh one.
            ' Only UnauthorizedAccessException is handled locally and shown on a topmost form; any
            ' other error goes to the outer Catch and makes the method return False.
            LogFileName = Path.Combine(APPSetting.FolderAlleUserEinstellungen, "OperatorInterface.log")
            If File.Exists(LogFileName) Then

                Try
                    File.Delete(LogFileName)
                Catch ex As UnauthorizedAccessException
                    MessageBox.Show(New Form With {.TopMost = True}, ex.Message, PRC, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try


            End If

            Dim sOldFolderAlleUserEinstellungen As String = APPSetting.OldFolderAlleUserEinstellungen
            ' Both folder paths end in a backslash because file names are appended by plain
            ' concatenation, e.g. sOldFolderAlleUserEinstellungen & "PCDOI.ini".
            Dim commonDocumentsFolder = Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments).ToString & "\Hexagon\"
            Dim sNewFolderAlleUserEinstellungen As String = commonDocumentsFolder & My.Application.Info.AssemblyName & "\"

            ' A move happens only once: after it, PCDOI.ini exists in the new folder and later
            ' runs skip this branch.
            Dim bSettingsToMove As Boolean = Directory.Exists(sOldFolderAlleUserEinstellungen) And File.Exists(sOldFolderAlleUserEinstellungen & "PCDOI.ini") And Not File.Exists(sNewFolderAlleUserEinstellungen & "PCDOI.ini")

            If bSettingsToMove Then


                If bSettingsToMove = bMoveSuccess Then
                    ' If the new folder already exists without PCDOI.ini, nothing is closed or
                    ' moved, and the method still returns True.
                    If Not Directory.Exists(sNewFolderAlleUserEinstellungen) Then
                        If mdlFunktionenBerechnungen.UserPermission(commonDocumentsFolder, "MkDir", 5000) Then
                            If Not Directory.Exists(commonDocumentsFolder) Then
                                Directory.CreateDirectory(commonDocumentsFolder)
                            End If
                        End If


                        ' The old path's last folder name is taken from the second-to-last split
                        ' element because of the trailing backslash. For "C:\ProgramData\Foo\",
                        ' the split gives {"C:", "ProgramData", "Foo", ""}, with length 4, so
                        ' element 2 is "Foo".
                        mdlFunktionenBerechnungen.NachFensterSuchenUndSchliessen(Split(sOldFolderAlleUserEinstellungen, "\")(Split(sOldFolderAlleUserEinstellungen, "\").Length - 2))

                        ' When the PCDLRN process is not running, the user is told it must be
                        ' started and the method returns False, so no move is attempted.
                        If mdlFunktionenBerechnungen.ProzesGestartet("PCDLRN") Then

                            ' Reuses PCD.App if set; otherwise attaches to the running instance
                            ' through GetObject with an empty path and the class name.
                            If IsNothing(PCD.App) Then PCD.App = GetObject("", "PCDLRN.Application")

                            ' The visibility is saved so it can be restored after the routines are
                            ' closed with the application hidden.
                            Dim bPCDRNVisible = PCD.App.Visible

                            PCD.App.Visible = False
                            CloseAllPartPrograms(PCD.App.Visible, LblCurrentPlace)
                            Thread.Sleep(200)
                            If DebugMode Then WriteLogFile(String.Format("PRC: {0}; PCD.App.Visible = {1}", PRC, PCD.App.Visible), "MoveAllUserSettingsFolder")


                            ' The temporary routine is created only when both delete and write
                            ' permission hold; otherwise the method returns False before moving
                            ' anything.
                            Dim TempPrgFilePath As String = Path.Combine(commonDocumentsFolder, "PC-DMIS\TempPP.prg")
                            Dim bCanDeleteTempPPrg = mdlFunktionenBerechnungen.UserPermission(Path.Combine(commonDocumentsFolder, "PC-DMIS"), "FileDelete", 5000)
                            Dim bCanWriteTempPPrg = mdlFunktionenBerechnungen.UserPermission(TempPrgFilePath, "FileWrite", 5000)

                            If DebugMode Then
                                WriteLogFile(String.Format("PRC: {0}; Can write file = {1}", PRC, bCanWriteTempPPrg), "MoveAllUserSettingsFolder")
                                WriteLogFile(String.Format("PRC: {0}; Can delete file = {1}", PRC, bCanDeleteTempPPrg), "MoveAllUserSettingsFolder")
                            End If

                            If bCanDeleteTempPPrg AndAlso bCanWriteTempPPrg Then
                                ' An existing TempPP.prg is deleted first so Add creates a new
                                ' routine in inches. The pause after Add gives the application
                                ' time before the next close.
                                If File.Exists(TempPrgFilePath) Then File.Delete(TempPrgFilePath)
                                PCD.Part = PCD.App.PartPrograms.Add(TempPrgFilePath, PCDLRN.UNITTYPE.INCH, "OFFLINE", "PRESET")
                                Thread.Sleep(500)
                            Else
                                PCD.App.Visible = bPCDRNVisible
                                Return False
                            End If

                            ' Closes every routine again, including the temporary one, so none is
                            ' open when the folder is moved.
                            CloseAllPartPrograms(PCD.App.Visible, LblCurrentPlace)
                            If DebugMode Then WriteLogFile(String.Format("PRC: {0}; Open routines count = {1}", PRC, PCD.App.PartPrograms.Count), "MoveAllUserSettingsFolder")
                            Thread.Sleep(200)

                            PCD.App.Visible = bPCDRNVisible
                            If DebugMode Then WriteLogFile(String.Format("PRC: {0}; PCD.App.Visible = {1}", PRC, PCD.App.Visible), "MoveAllUserSettingsFolder")


                        Else
                            InfoPCDMISMussGestartetWerden()
                            Return False
                        End If

                        ' MoveDirectory removes the source, so the old folder no longer exists
                        ' afterwards. SettingsMovedToPublic is set only after the move succeeds.
                        If mdlFunktionenBerechnungen.UserPermission(sOldFolderAlleUserEinstellungen, "FileDelete", 5000) Then
                            My.Computer.FileSystem.MoveDirectory(sOldFolderAlleUserEinstellungen, sNewFolderAlleUserEinstellungen)
                        Else
                            Return False
                        End If
                        SettingsMovedToPublic = True

                    End If
                End If
            Else
                ' When no move is needed, the Hexagon parent is created if missing, without a
                ' permission check; the assembly's own folder is not created here.
                If Not Directory.Exists(sNewFolderAlleUserEinstellungen) Then
                    If Not Directory.Exists(commonDocumentsFolder) Then
                        MkDir(commonDocumentsFolder)
                    End If
                End If

            End If

            If DebugMode Then WriteLogFile(String.Format("PRC: {0}; Action = done", PRC), "MoveAllUserSettingsFolder")

        Catch ex As Exception
            ' Any exception is logged with its stack trace and turns the result into False.
            If DebugMode Then WriteLogFile(String.Format("PRC: {0}; Action = FALSE", PRC), "MoveAllUserSettingsFolder")
            WriteError(ex.StackTrace, True, False)
            Return False
        End Try

        Return True
    End Function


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

End Class
