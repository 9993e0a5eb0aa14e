Imports System.IO

Imports PCDLRN
Imports System.Timers
Imports PCDMIS_OI.Utils

Partial Public Class FrmHaupt
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds a list of file-name suffixes for the current run type and passes it to DeleteMrData,
    ''' which removes the working copies next to the program. For single and multiple runs, routine
    ''' takes the place of ProgrammVerzeichnis as the base path. Errors are logged and never
    ''' rethrown.
    ''' </summary>
    Public Sub DeletePartProgramAndFiles(Optional ByVal routine As String = Nothing)
        Try
            ' In multi-pallet mode nothing is deleted here.
            If MultiPallet.Use Then Exit Sub
            Dim mrData As New List(Of String)
            Select Case APPSetting.Lauftyp
                Case "Einfachlauf"
                    ' A single run without a local program copy deletes nothing, because
                    ' DeleteMrData is only called inside this branch.
                    If APPSetting.MessungMitLokalerProgrammKopie Then
                        ' Each suffix is appended to the path without its extension. For example,
                        ' C:\X\Teil.PRG gives C:\X\Teil.CAD, C:\X\Teil.PRG^ and so on.
                        mrData = New List(Of String) From {".CAD", ".PRG", ".PRG^", ".PRG~", ".cfg", ".ce_cfg", ".val", ".MiniRoutines.xml", ".QdasData.xml"}

                        If Not routine Is Nothing Then
                            DeleteMrData(routine, mrData)
                        Else
                            DeleteMrData(ProgrammVerzeichnis, mrData)
                        End If
                        Exit Select
                    End If

                Case "Mehrfachlauf"
                    If APPSetting.MessungMitLokalerProgrammKopie Then
                        ' When LetzterAufrufInDerListe returns True, the full set, including .PRG
                        ' and .CAD, is removed. Otherwise only backup, config and mini-routine
                        ' files go, so the program and CAD files stay in place for further parts.
                        Dim firstPartCall As Boolean = LetzterAufrufInDerListe()
                        If firstPartCall = True Then
                            mrData = New List(Of String) From {".PRG", ".CAD", ".PRG^", ".PRG~", ".cfg", ".ce_cfg", ".MiniRoutines.xml", ".QdasData.xml"}
                        Else
                            mrData = New List(Of String) From {".PRG^", ".PRG~", ".cfg", ".ce_cfg", ".MiniRoutines.xml"}
                        End If
                    End If
                    ' This suffix is added in every multiple run, whether or not a local copy is
                    ' used. For example, AktuellerLauf 3 adds "_3.val", which deletes Teil_3.val.
                    mrData.Add("_" & AktuellerLauf & ".val")

                    If Not routine Is Nothing Then
                        DeleteMrData(routine, mrData)
                    Else
                        DeleteMrData(ProgrammVerzeichnis, mrData)
                    End If
                    Exit Select

                Case "Palettenlauf"
                    ' The original program is passed as the source routine. DeleteMrData skips any
                    ' file whose path equals this source with the same suffix as its extension.
                    Dim ProgrammUhrsprungVerzeichnis As String = ProgrammUhrsprung
                    ' By default the _copy files are looked for beside the program source itself.
                    Auswahl = APPSetting.ProgrammQuelle

                    ' These suffixes turn a source of D:\P\Teil.PRG into D:\P\Teil_copy.PRG,
                    ' D:\P\Teil_copy.CAD and so on.
                    mrData = New List(Of String) From {
                        "_copy.CAD",
                        "_copy.PRG",
                        "_copy.PRG^",
                        "_copy.PRG~",
                        "_copy.cfg",
                        "_copy.ce_cfg",
                        "_copy.val",
                        "_copy.P2X",
                        "_copy.MiniRoutines.xml",
                        "_copy.QdasData.xml"
                        }

                    If APPSetting.MessungMitLokalerProgrammKopie Then
                        ' With a local copy, the base becomes the file of the same name under
                        ' ProgrammDefaultPath. The plain suffixes are then added, so both the
                        ' _copy files and the local program files there are removed.
                        Auswahl = Path.Combine(APPSetting.ProgrammDefaultPath, Path.GetFileNameWithoutExtension(APPSetting.ProgrammQuelle)) & ".PRG"
                        mrData.AddRange({".PRG", ".PRG^", ".PRG~", ".CAD", ".cfg", ".ce_cfg", ".val", ".default", ".P2X", ".MiniRoutines.xml", ".QdasData.xml"})
                    End If

                    DeleteMrData(Auswahl, mrData, ProgrammUhrsprungVerzeichnis)
                    Exit Select
            End Select
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' For each suffix, builds directory\name+suffix and deletes it if it exists and is not the
    ''' source routine's file with that extension. A MiniRoutines.xml file is first moved back
    ''' beside ProgrammQuelle, overwriting any file there. In local-copy mode, it then removes the
    ''' ExtraFiles items that were copied into the same directory, but only when they belong to this
    ''' routine.
    ''' </summary>
    Private Sub DeleteMrData(ByVal mrName As String, ByVal mrData As List(Of String), Optional ByVal sourceRoutine As String = Nothing)
        ' Used only as the caption of the access-denied message box.
        Dim curMethod = New StackTrace().GetFrame(0).GetMethod().Name
        Try
            ' An empty or missing name means there is nothing to delete.
            If String.IsNullOrEmpty(mrName) Then Exit Sub
            Dim mr As String = Path.GetFileNameWithoutExtension(mrName)
            Dim mrpath As String = Path.GetDirectoryName(mrName)
            Dim mrPattern As String = $"{mrpath}\{mr}"
            Dim sIsXml As String = ".MiniRoutines.xml"

            For Each mrExt As String In mrData
                Dim ftd As String = mrPattern & mrExt
                ' Path.ChangeExtension returns Nothing when sourceRoutine is Nothing, so the check
                ' below never matches and every existing file in the list is removed.
                Dim mrSource As String = Path.ChangeExtension(sourceRoutine, mrExt)

                ' String.Equals is an ordinal, case-sensitive comparison, so the paths must match
                ' exactly for a file to be spared.
                If File.Exists(ftd) AndAlso Not ftd.Equals(mrSource) Then
                    Try
                        ' The "^" and "~" files have their attributes reset to normal before
                        ' deletion, which clears a read-only flag that would otherwise make
                        ' File.Delete fail.
                        If mrExt.EndsWith("^"c) Or mrExt.EndsWith("~"c) Then
                            SetAttr(ftd, vbNormal)
                        End If
                        ' The mini-routine XML is moved back to the source folder as <source
                        ' name>.MiniRoutines.xml, so its data goes back with the source program.
                        ' After the move the file no longer exists here.
                        If ftd.EndsWith(sIsXml) Then
                            Dim sourcePath As String = System.IO.Path.GetDirectoryName(APPSetting.ProgrammQuelle)
                            Dim sourceName As String = Path.GetFileNameWithoutExtension(APPSetting.ProgrammQuelle)
                            Dim mrTarget As String = Path.Combine(sourcePath, $"{sourceName}{sIsXml}")
                            If Not ftd.Equals(mrTarget) Then
                                My.Computer.FileSystem.MoveFile(ftd, mrTarget, True)
                            End If
                        End If
                        ' This is checked again because the move above may already have removed
                        ' the file.
                        If IO.File.Exists(ftd) Then
                            IO.File.Delete(ftd)
                        End If
                    Catch ex As Exception
                        Mdl_ErrorLog.WriteError(ex.StackTrace, False) ' Errors are acceptable due to file locks
                    End Try
                End If
            Next

            ' Extra files are cleaned up only in local-copy mode.
            If APPSetting.MessungMitLokalerProgrammKopie Then
                ' If ExtraFiles is Nothing, the comparison yields Nothing, which If treats as
                ' False.
                If ExtraFiles?.Items.Count > 0 Then
                    Dim routineName As String = Path.GetFileName(ExtraFiles.ForRoutine)
                    Dim sourceRoutineName As String = If(sourceRoutine Is Nothing,
                        Path.GetFileName(mrName),
                        Path.GetFileName(sourceRoutine))

                    ' File names are compared case-sensitively. When no source routine is given,
                    ' mrName's own file name is used.
                    If routineName.Equals(sourceRoutineName) Then
                        For Each item As Item In ExtraFiles.Items
                            ' Only the last path segment of each item is looked up in the program
                            ' directory. Folders are deleted recursively, including their
                            ' contents.
                            If MdlDGV.IsDirectory(item.Path) = True Then
                                Dim itemPath As String = Path.Combine(mrpath, Path.GetFileName(item.Path))
                                If Directory.Exists(itemPath) Then
                                    Directory.Delete(itemPath, True)
                                End If
                            Else
                                Dim itemPath As String = Path.Combine(mrpath, Path.GetFileName(item.Path))
                                If File.Exists(itemPath) Then
                                    File.Delete(itemPath)
                                End If
                            End If

                        Next
                    End If
                End If
            End If

        Catch ex As UnauthorizedAccessException
            ' Errors inside the suffix loop are caught per file, so this is reached from the
            ' extra-file deletion. Any remaining extra items are then skipped.
            MessageBox.Show(ex.Message, curMethod, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace)
        End Try
    End Sub

#Region "Timer"

    Private Sub ClosePrcForm()
        Try
            With FrmAnzeigeDerProzesse
                ' Without a handle the form was never shown, so there is nothing to close.
                If .IsHandleCreated Then
                    If .InvokeRequired Then
                        ' Close must run on the thread that owns the form, and this method is also
                        ' called from the thread pool timer.
                        .Invoke(New MethodInvoker(Sub() .Close()))
                    Else
                        .Close()
                    End If
                End If
            End With
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Stops itself first so that a slow check does not overlap the next tick. While processes are
    ''' still open, it refreshes the window only on the first show or when the list changes, then
    ''' restarts itself. For example, "A;B" is shown, a poll with "A;B" changes nothing, and a poll
    ''' with "B" refills the list. Once everything is closed, it closes the window, resets the wait
    ''' state and starts TimerProzesseGeschlossenEinfachlauf.
    ''' </summary>
    Private Sub TimerProgrammEndeEinfachlauf_Tick(sender As Object, e As EventArgs) Handles TimerProgrammEndeEinfachlauf.Tick
        Try
            TimerSetzen(TimerProgrammEndeEinfachlauf, False)
            Dim Complete As Boolean = AlleProcesseGeschlossen()
            If Complete = False Then
                ' Or evaluates both sides. The condition is True on the first pass of a wait or
                ' whenever the open-process list differs from the one last shown.
                If MsgboxAngezeigt = False Or ((AlteListeDerNichtGeschlossenenProzesse <> ListeDerNichtGeschlossenenProzesse) = True) Then
                    MsgboxAngezeigt = True
                    AlteListeDerNichtGeschlossenenProzesse = ListeDerNichtGeschlossenenProzesse
                    ' The out-of-tolerance count is read from the part program's OldBasic object
                    ' while waiting.
                    If IsNothing(PCD.Part.OldBasic) = False Then
                        AnzahlDerOOTMerkmale = PCD.Part.OldBasic.GetDimOutTol
                    End If

                    FrmAnzeigeDerProzesse.Show()
                    TimerRahmenFarbeProzesseUmschalten.Enabled = True

                    With FrmAnzeigeDerProzesse.lbxProzesse
                        Dim testliste As New List(Of String)
                        ' Splitting on ";" turns each process into one list entry. An empty string
                        ' gives a single empty entry.
                        testliste = ListeDerNichtGeschlossenenProzesse.Split(";"c).ToList
                        .BeginUpdate()
                        .Items.Clear()
                        .Items.AddRange(testliste.Cast(Of Object).ToArray())
                        .EndUpdate()
                    End With

                End If
                ' Restarts the same timer for the next poll.
                TimerSetzen(TimerProgrammEndeEinfachlauf, True)
                Exit Sub
            End If
            If Complete = True Then
                ClosePrcForm()
                ListeDerNichtGeschlossenenProzesse = ""
                MsgboxAngezeigt = False

                TimerRahmenFarbeProzesseUmschalten.Enabled = False
                TimerSetzen(TimerProzesseGeschlossenEinfachlauf, True)
                Exit Sub
            End If
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Same polling cycle as the single run. In addition, the progress bar is reset once all
    ''' processes have closed.
    ''' </summary>
    Private Sub TimerProgrammEndeMehrfachlauf_Tick(sender As Object, e As EventArgs) Handles TimerProgrammEndeMehrfachlauf.Tick
        Try
            TimerSetzen(TimerProgrammEndeMehrfachlauf, False)
            Dim Complete As Boolean = AlleProcesseGeschlossen()
            If Complete = False Then
                If MsgboxAngezeigt = False Or ((AlteListeDerNichtGeschlossenenProzesse <> ListeDerNichtGeschlossenenProzesse) = True) Then
                    MsgboxAngezeigt = True
                    AlteListeDerNichtGeschlossenenProzesse = ListeDerNichtGeschlossenenProzesse
                    If IsNothing(PCD.Part.OldBasic) = False Then
                        AnzahlDerOOTMerkmale = PCD.Part.OldBasic.GetDimOutTol
                    End If

                    FrmAnzeigeDerProzesse.Show()
                    TimerRahmenFarbeProzesseUmschalten.Enabled = True

                    With FrmAnzeigeDerProzesse.lbxProzesse
                        Dim testliste As New List(Of String)
                        testliste = ListeDerNichtGeschlossenenProzesse.Split(";"c).ToList
                        .BeginUpdate()
                        .Items.Clear()
                        .Items.AddRange(testliste.Cast(Of Object).ToArray())
                        .EndUpdate()
                    End With

                End If
                TimerSetzen(TimerProgrammEndeMehrfachlauf, True)
                Exit Sub
            End If
            If Complete = True Then
                ClosePrcForm()
                ListeDerNichtGeschlossenenProzesse = ""
                MsgboxAngezeigt = False

                TimerRahmenFarbeProzesseUmschalten.Enabled = False
                ' The follow-up timer for multiple runs takes over from here.
                TimerSetzen(TimerProzesseGeschlossenMehrfachlauf, True)
                ValueSetzen(PP_Fortschritt, 0)  'Value = 0
            End If
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Same polling cycle for pallet runs. Completion hands over to
    ''' TimerProzesseGeschlossenPalettenlauf, which colours the place and moves on.
    ''' </summary>
    Private Sub TimerProgrammEndePalettenlauf_Tick(sender As Object, e As EventArgs) Handles TimerProgrammEndePalettenlauf.Tick
        Try
            TimerSetzen(TimerProgrammEndePalettenlauf, False)
            Dim Complete As Boolean = AlleProcesseGeschlossen()
            If Complete = False Then
                If MsgboxAngezeigt = False Or ((AlteListeDerNichtGeschlossenenProzesse <> ListeDerNichtGeschlossenenProzesse) = True) Then
                    MsgboxAngezeigt = True
                    AlteListeDerNichtGeschlossenenProzesse = ListeDerNichtGeschlossenenProzesse
                    ' With Part?., a part that is Nothing simply skips the count.
                    If PCD.Part?.OldBasic IsNot Nothing Then
                        AnzahlDerOOTMerkmale = PCD.Part.OldBasic.GetDimOutTol
                    End If

                    FrmAnzeigeDerProzesse.Show()
                    TimerRahmenFarbeProzesseUmschalten.Enabled = True

                    With FrmAnzeigeDerProzesse.lbxProzesse
                        Dim testliste As New List(Of String)
                        testliste = ListeDerNichtGeschlossenenProzesse.Split(";"c).ToList
                        .BeginUpdate()
                        .Items.Clear()
                        .Items.AddRange(testliste.Cast(Of Object).ToArray())
                        .EndUpdate()
                    End With

                End If
                TimerSetzen(TimerProgrammEndePalettenlauf, True)
                Exit Sub
            End If
            If Complete = True Then
                ClosePrcForm()
                ListeDerNichtGeschlossenenProzesse = ""
                MsgboxAngezeigt = False

                TimerRahmenFarbeProzesseUmschalten.Enabled = False
                TimerSetzen(TimerProzesseGeschlossenPalettenlauf, True)
            End If
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' A run-type-independent version of the polling cycle, driven by a System.Timers.Timer. When
    ''' everything has closed, it starts the ProzesseGeschlossen timer that matches Lauftyp.
    ''' Otherwise it refreshes the window as needed and polls again after 3000 ms.
    ''' </summary>
    Private Sub TimerEndProgram_Tick(sender As Object, e As EventArgs) Handles TimerEndProgram.Elapsed
        Try
            ' AutoReset defaults to True, so the timer is stopped first to prevent further Elapsed
            ' events during the check.
            TimerEndProgram.Stop()
            If Me.InvokeRequired Then
                Me.Invoke(Sub() TimerEndProgram_Tick(sender, e))
                Exit Sub
            End If
            Dim Complete As Boolean = AlleProcesseGeschlossen()
            If Complete = True Then
                ClosePrcForm()
                ListeDerNichtGeschlossenenProzesse = ""
                MsgboxAngezeigt = False

                TimerSetzen(TimerRahmenFarbeProzesseUmschalten, False)
                Select Case APPSetting.Lauftyp
                    Case "Einfachlauf"
                        TimerSetzen(TimerProzesseGeschlossenEinfachlauf, True)
                    Case "Mehrfachlauf"
                        TimerSetzen(TimerProzesseGeschlossenMehrfachlauf, True)
                        ValueSetzen(PP_Fortschritt, 0)  'Value = 0
                    Case "Palettenlauf"
                        TimerSetzen(TimerProzesseGeschlossenPalettenlauf, True)
                End Select
            Else
                If MsgboxAngezeigt = False Or ((AlteListeDerNichtGeschlossenenProzesse <> ListeDerNichtGeschlossenenProzesse) = True) Then
                    MsgboxAngezeigt = True
                    AlteListeDerNichtGeschlossenenProzesse = ListeDerNichtGeschlossenenProzesse
                    If PCD.Part?.OldBasic IsNot Nothing Then
                        AnzahlDerOOTMerkmale = PCD.Part.OldBasic.GetDimOutTol
                    End If

                    FrmAnzeigeDerProzesse.Show()
                    TimerRahmenFarbeProzesseUmschalten.Enabled = True

                    With FrmAnzeigeDerProzesse.lbxProzesse
                        Dim testliste As New List(Of String)
                        testliste = ListeDerNichtGeschlossenenProzesse.Split(";"c).ToList
                        .BeginUpdate()
                        .Items.Clear()
                        .Items.AddRange(testliste.Cast(Of Object).ToArray())
                        .EndUpdate()
                    End With

                End If
                ' A new timer is created for every poll. The WithEvents field rebinds this handler
                ' to the new instance.
                TimerEndProgram = New System.Timers.Timer With {.Interval = 3000}
                TimerEndProgram.Start()
            End If
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Runs after all processes have closed in a pallet run. If measuring is active and place reset
    ''' is enabled, it colours the place's grid cell, records the result in the multi-pallet JSON,
    ''' saves a program copy if configured, clears ProgrammVerzeichnis and stores the values. It
    ''' then resets progress and calls PalletEndAction, which only happens while WirdGemessen is
    ''' True.
    ''' </summary>
    Private Sub TimerProzesseGeschlossenPalettenlauf_Tick(sender As Object, e As EventArgs) Handles TimerProzesseGeschlossenPalettenlauf.Tick
        Dim curMethod = New StackTrace().GetFrame(0).GetMethod().Name
        Try
            TimerSetzen(TimerProzesseGeschlossenPalettenlauf, False)
            ' And does not short-circuit, so both settings are evaluated.
            If APPSetting.KurzberichtAnzeigen And PartTerminationType = 1 Then
                AnzeigeVorbereiten()
            End If
            If APPSetting.WirdGemessen Then
                If APPSetting.FicturePlaceResetPalettenlauf Then
                    ' Setting these WithEvents fields to Nothing detaches their event handlers.
                    PCD_Events = Nothing
                    Pcd_EventsMaschine = Nothing
                    ' MeasurePlace supplies the grid position of the current place. A Row or Col
                    ' of -1 means no cell gets an image.
                    Dim ficturePlace = MeasurePlace(APPSetting.AktuellerLaufPalette)
                    ' The folder path is concatenated directly, so FolderAlleUserEinstellungen is
                    ' expected to end with a separator.
                    Dim ArtikelOrdner As String = APPSetting.FolderAlleUserEinstellungen & "Files\PalletPictures\"

                    If PCD.Part?.OldBasic IsNot Nothing Then
                        AnzahlDerOOTMerkmale = PCD.Part.OldBasic.GetDimOutTol
                    End If
                    If (ficturePlace.Row > -1) And (ficturePlace.Col > -1) Then
                        Dim Result As Boolean = False
                        ' Without a warning limit, two colours are used: for example, 2
                        ' out-of-tolerance features gives red.png and 0 gives green.png. With a
                        ' limit, Result X, W or N maps to green, yellow or red. Any other value
                        ' leaves only the folder path.
                        If String.IsNullOrEmpty(APPSetting.WarnGrenze) = True Then
                            If AnzahlDerOOTMerkmale > 0 Then
                                ArtikelOrdner &= "red.png"
                            Else
                                ArtikelOrdner &= "green.png"
                            End If
                        Else
                            Select Case APPSetting.Result
                                Case ESubIsOk.X
                                    ArtikelOrdner &= "green.png"
                                Case ESubIsOk.W
                                    ArtikelOrdner &= "yellow.png"
                                Case ESubIsOk.N
                                    ArtikelOrdner &= "red.png"
                            End Select
                        End If
                        ' ShowImageFromFile works on the grid control, so the call is moved onto
                        ' the UI thread when needed.
                        If Me.InvokeRequired = True Then
                            Me.Invoke(Sub()
                                          Result = MdlDGV.ShowImageFromFile(dgvFictureAssignment, ficturePlace.Col, ficturePlace.Row, ArtikelOrdner)
                                      End Sub)
                        Else
                            Result = MdlDGV.ShowImageFromFile(dgvFictureAssignment, ficturePlace.Col, ficturePlace.Row, ArtikelOrdner)
                        End If
                        If MultiPallet.Use AndAlso Not MultiPallet.CurPallet Is Nothing Then
                            ' Places are zero-based, so AktuellerLaufPalette 3 writes to Place(2).
                            ' The result is cast to EResult by its numeric value and saved to the
                            ' JSON file straight away.
                            MultiPallet.CurPallet.Place(APPSetting.AktuellerLaufPalette - 1).Result = CType(APPSetting.Result, PalletRun.Multi.ClsPlace.EResult)
                            Mdl_JsonHandling.ModifyJsonFile(MultiPallet.FilePath, MultiPallet.CurPallet)
                        End If
                    End If

                    If APPSetting.ProgrammkopieAnlegen Then
                        ProgrammkopieSpeichern()
                    End If

                    ' Cleared so the next place does not reuse the directory of the finished run.
                    ProgrammVerzeichnis = ""

                    AktuelleWerteUebernahme()
                    Mdl_SettingsRegistry.LokaleVariableSpeichern()
                End If
                ValueSetzen(PP_Fortschritt, 0)  'Value = 0
                If DebugMode Then WriteLogFile($"PRC: {curMethod}; Pallet Places = {If(Not PalletPlaces Is Nothing, String.Join("; ", PalletPlaces), "Nothing")}", NameOf(TimerProzesseGeschlossenPalettenlauf_Tick))
                PalletEndAction()
            End If
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Moves itself onto the UI thread first. In multi-pallet mode, it finishes the pallet when the
    ''' current place is the last used one; otherwise it takes the next place from PalletPlaces(0)
    ''' and starts TimerMessAblaufStart. In normal mode, it compares AktuellerLaufPalette with
    ''' AnzahlProgramme in the same way.
    ''' </summary>
    Public Sub PalletEndAction()
        Try
            If Me.InvokeRequired Then
                Me.Invoke(Sub() PalletEndAction())
                Exit Sub
            End If

            If MultiPallet.Use Then

                If Not MultiPallet?.CurPallet Is Nothing Then
                    ' Finds the highest index whose place has Use set. For example, used indices
                    ' 0, 2 and 5 give 5, so the pallet finishes after run 6. If no place is used,
                    ' LastOrDefault returns 0 and run 1 counts as the last.
                    Dim lastpallet As Integer = (From i As Integer In Enumerable.Range(0, MultiPallet.CurPallet.Place.Count) Where MultiPallet.CurPallet.Place(i).Use = True).LastOrDefault
                    If APPSetting.AktuellerLaufPalette = lastpallet + 1 Then
                        NachDemLetztenProgrammlaufPalettenlauf()
                        butPause.Visible = False
                        APPSetting.MessungImPalettenlaufAngehalten = False
                        butPause.BackgroundImage = My.Resources.Anhalten
                        tbx_AnzahlDerTeile.Focus()

                        'auf Pause schalten
                        If Pallets?.Count > 0 Then
                            ' The start counter is lowered only while ShutDownCounter is positive.
                            If APPSetting.ShutDownCounter > 0 Then
                                APPSetting.PartProgramStartCounter -= 1
                            End If
                            ' Measuring is switched off while TimerMultiPallet takes over the next
                            ' pallet.
                            APPSetting.WirdGemessen = False
                            TimerMultiPallet.Enabled = True
                        End If

                        'multiPalletsession löschen

                        PalletRun.Mdl_MultiPalletHelper.RemovePalletTempData(MultiPallet.CurPallet)
                        Exit Sub
                    End If
                    ' The head of PalletPlaces is the next place to measure. An empty list or -1
                    ' keeps the current number.
                    If PalletPlaces?.Count > 0 AndAlso PalletPlaces?(0) > -1 Then
                        APPSetting.AktuellerLaufPalette = PalletPlaces(0)
                        tbx_AktuellerLauf.Text = APPSetting.AktuellerLaufPalette
                        SchowTitle()
                    End If

                    TimerMessAblaufStart.Enabled = True
                    Exit Sub
                End If
            End If


            ' For example, with AnzahlProgramme 4, runs 1 to 3 go on to the next place and run 4
            ' ends the pallet run. A number above 4 does neither.
            If APPSetting.AktuellerLaufPalette < AnzahlProgramme Then
                If PalletPlaces?.Count > 0 AndAlso PalletPlaces?(0) > -1 Then
                    APPSetting.AktuellerLaufPalette = PalletPlaces(0)
                    tbx_AktuellerLauf.Text = APPSetting.AktuellerLaufPalette
                    SchowTitle()
                End If

                TimerMessAblaufStart.Enabled = True

            ElseIf APPSetting.AktuellerLaufPalette = AnzahlProgramme Then
                NachDemLetztenProgrammlaufPalettenlauf()
                butPause.Visible = False
                APPSetting.MessungImPalettenlaufAngehalten = False
                butPause.BackgroundImage = My.Resources.Anhalten

                ' Outside multi-pallet mode, barcode input gets the focus instead of the
                ' part-count box, and the method ends there.
                If APPSetting.AufBarCodeFokusSetzen Then
                    If MultiPallet?.Use <> True Then
                        BCAktivieren()
                        Exit Sub
                    End If
                End If

                tbx_AnzahlDerTeile.Focus()


                Exit Sub
            End If

        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace)
        End Try
    End Sub
#End Region

#Region "Global Pcd Events"

#End Region

End Class
