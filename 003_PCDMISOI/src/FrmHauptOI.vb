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
    ''' Has no return value: an exception is logged and swallowed, so a failure partway leaves
    ''' earlier paths rewritten and later ones unchanged.
    ''' </summary>
    Private Sub RenameOldProgramDataSettings()

        Dim PRC As String = New StackTrace().GetFrame(0).GetMethod().Name

        Try

            With APPSetting

                ' Replace swaps the old folder prefix for the current one and is case-sensitive;
                ' paths not containing the old folder stay as they are. For example, with old
                ' "C:\ProgramData\Foo\" and current "C:\Users\Public\Documents\Hexagon\Foo\",
                ' "C:\ProgramData\Foo\Codes.txt" becomes
                ' "C:\Users\Public\Documents\Hexagon\Foo\Codes.txt".
                .BarcodeFileForReading = .BarcodeFileForReading.Replace(.OldFolderAlleUserEinstellungen, .FolderAlleUserEinstellungen)

                .FolderAlleEinstellungen = .FolderAlleEinstellungen.Replace(.OldFolderAlleUserEinstellungen, .FolderAlleUserEinstellungen)
                ' Changes only when this folder still contains the old folder path.
                .FolderAlleUserEinstellungen = .FolderAlleUserEinstellungen.Replace(.OldFolderAlleUserEinstellungen, .FolderAlleUserEinstellungen)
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
                    Dim lstZeilen As New List(Of String)
                    FileOpen(FiNr, .FolderAlleUserEinstellungen & "CmdsList.set", OpenMode.Input)
                    Do While Not EOF(FiNr)
                        lstZeilen.Add(LineInput(FiNr))
                    Loop
                    FileClose(FiNr)

                    Dim CmdOIMsgFilePath As String = String.Empty

                    For i As Integer = 0 To lstZeilen.Count - 1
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
                    If Not IsNothing(.GeladeneListe.Einzellauf) Then .GeladeneListe.Einzellauf = .GeladeneListe.Einzellauf.Replace(ProgramDataPath, .FolderAlleUserEinstellungen)
                    If Not IsNothing(.GeladeneListe.Mehrfachlauf.Messauftrag) Then .GeladeneListe.Mehrfachlauf.Messauftrag = .GeladeneListe.Mehrfachlauf.Messauftrag.Replace(ProgramDataPath, .FolderAlleUserEinstellungen)
                    If Not IsNothing(PfadBildEinzelllauf) Then PfadBildEinzelllauf = PfadBildEinzelllauf.Replace(ProgramDataPath, .FolderAlleUserEinstellungen)
                    If Not IsNothing(.ProgrammDefaultPath) Then .ProgrammDefaultPath = .ProgrammDefaultPath.Replace(ProgramDataPath, .FolderAlleUserEinstellungen)
                    If Not IsNothing(.ProgrammkopiePfad) Then .ProgrammkopiePfad = .ProgrammkopiePfad.Replace(ProgramDataPath, .FolderAlleUserEinstellungen)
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
            WriteError(ex.StackTrace, True, False)
        End Try

    End Sub

End Class
