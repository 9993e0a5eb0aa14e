Imports System.IO
Imports System.Threading

Imports PCDLRN
Imports PCDMIS.Extensions.ParameterUsage.ProgramParameters.HiddenParameters
Imports PCDMIS_OI.Annotations
Imports PCDMIS_OI.CustControl
Imports PCDMIS_OI.FrmHaupt

Partial Public Class FrmHaupt
    Inherits Form

#Region "Funktionen für den Fensteraufruf"

#End Region

#Region "Multiselection"

#End Region

#Region "Nachrichtenfenster vor dem Löschen schließen"

    ''' <summary>
    ''' With no message box it erases the last hit in the execution window. With a message box it
    ''' answers No if that button exists and drops the reference either way.
    ''' </summary>
    Private Sub ButEraseHit_Click(sender As Object, e As EventArgs) Handles butEraseHit.Click
        Try
            If PCD_MessageBox Is Nothing Then
                PCD.Part?.GetExecutionWindow(1)?.EraseHit()
            Else
                If PCD_MessageBox.HasButton(ENUM_BUTTON_TYPE.BUTTON_TYPE_NO) Then
                    PCD_MessageBox.PressButton(ENUM_BUTTON_TYPE.BUTTON_TYPE_NO)
                End If
                PCD_MessageBox = Nothing
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

#End Region

#Region "Weiter"
    Private Sub ButContinue_Click(sender As Object, e As EventArgs) Handles butContinue.Click
        ContinueRun()
    End Sub

#End Region

#Region "Stop"
    Private Sub ButStop_Click(sender As Object, e As EventArgs) Handles butStop.Click
        StopRun()
    End Sub

#End Region

#Region "Stop und sofortiger Stop im Item-Modus"
    ''' <summary>
    ''' The window is minimized before the run is cancelled. The Invoke branch lets the handler run
    ''' from a non-UI thread, because form properties may only be changed on the UI thread.
    ''' </summary>
    Private Sub ButCancel_Click(sender As Object, e As EventArgs) Handles butCancel.Click

        Try
            Select Case InvokeRequired
                Case True
                    Invoke(
                        New InvokeDelegate(
                            Sub()
                                WindowState = FormWindowState.Minimized
                            End Sub))
                Case Else
                    WindowState = FormWindowState.Minimized
            End Select

            CancelRun()
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try

    End Sub

#End Region

#Region "Eingabefeld blinkt"
    ''' <summary>
    ''' Each tick swaps the comment box between StartFarbe and Bisque, so the box blinks. The fore
    ''' colour is recomputed every time so the text stays readable on either background.
    ''' </summary>
    Private Sub TimerEingabeFeldTimer_Tick(sender As Object, e As EventArgs) Handles TimerEingabeFeldTimer.Tick

        Try
            Select Case StartFarbe = tbxMeinKommentar.BackColor
                Case False
                    tbxMeinKommentar.BackColor = StartFarbe
                Case True
                    tbxMeinKommentar.BackColor = Color.Bisque
            End Select

            tbxMeinKommentar.ForeColor = AdjustColor(tbxMeinKommentar.BackColor, Color.Black, Color.White)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try

    End Sub

#End Region

#Region "Tastendruck Enter simulieren"
    Private Sub TbxMeinKommentar_KeyDown(sender As Object, e As KeyEventArgs) Handles tbxMeinKommentar.KeyDown

        Try
            If tbxMeinKommentar.Focused Then
                ' KeyData includes modifier keys, so Shift+Enter or Ctrl+Enter does not continue
                ' the run.
                If e.KeyData = Keys.Enter Then
                    ContinueRun()
                End If
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try

    End Sub

#End Region

#Region "Position und Größe des Fensters"
    ''' <summary>
    ''' Nothing is stored until APPSetting.APP_Open is set, so sizing during start-up does not
    ''' overwrite the saved layout.
    ''' </summary>
    Private Sub Frm_Haupt_SizeChanged(sender As Object, e As EventArgs) Handles Me.SizeChanged

        Try
            If APPSetting.APP_Open Then
                ' The probe monitor timer minimizes the form while the probe dialog is shown.
                ' Skipping the update then keeps that forced minimize out of the saved window
                ' state.
                If APPSetting.ProbeDialogExists = False Then
                    APPSetting.APP_WindowState = CInt(Me.WindowState)
                End If

                ' Width and height are only saved while the window is in FormWindowState.Normal,
                ' so maximized or minimized sizes never replace the restore size.
                If Me.WindowState = FormWindowState.Normal Then
                    APPSetting.APP_Width = Me.Width
                    APPSetting.APP_Height = Me.Height
                End If

                GridBreiteSetzen()
                BildZoomen()
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try

    End Sub

#End Region

#Region "Datei löschen, wenn OI über Kommandozeile mit Arguemnt gestartet wird"
    ''' <summary>
    ''' A QuitOI.dat file in the application folder acts as a request to close. It is deleted before
    ''' Close so the request is consumed once and does not close the next start.
    ''' </summary>
    Private Sub TimerOIMitArgumentGestartet_Tick(sender As Object, e As EventArgs) Handles TimerOIMitArgumentGestartet.Tick

        Try
            If File.Exists(APPAdresse & "QuitOI.dat") Then
                Kill(APPAdresse & "QuitOI.dat")
                Me.Close()
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try

    End Sub

#End Region

#Region "Breite und Höhe der Grids zum Aufteilen in der Einzellauf-Registerkarte"
    Private Sub GridBreiteSetzen()

        Try
            GridBreiteHoeheSetzen()

            ' The fixture assignment grid is only resized when the pallet tab is selected and the
            ' grid is shown.
            If RegisterKarten.SelectedTab.Text.Equals(Lng.Registerkarten(17)) Then
                If dgvFictureAssignment.Visible Then
                    SizeRowsColsFictureAssignment()
                End If
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try

    End Sub

#End Region

#Region "Bild anzeigen"
    Private Sub Pic_Teil_Click(sender As Object, e As EventArgs) Handles pic_Teil.Click

        Try
            Me.Hide()
            FrmAnzeigeBildPalette.Show()
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try

    End Sub

#End Region

#Region "Meldung in rot blinken lassen, wenn Barkodereader Karten lesen soll"
    ''' <summary>
    ''' Toggling visibility on each tick makes the menu entry flash while barcode reading is active.
    ''' </summary>
    Private Sub TimerBarcodeActiviert_Tick(sender As Object, e As EventArgs) Handles TimerBarcodeActiviert.Tick

        Try
            MnuFlash.Visible = Not MnuFlash.Visible
        Catch ex As Exception
            ' The timer is stopped on an error so the same error is not logged on every tick.
            TimerBarcodeActiviert.Stop()
            WriteError(ex.StackTrace, True, False)
        End Try

    End Sub

#End Region

#Region "Timer für Tasteranzeige Monitor"
    ''' <summary>
    ''' This polls for the probe dialog by window title. The result also controls whether
    ''' SizeChanged records the window state.
    ''' </summary>
    Private Sub TimerTasteranzeigeMonitor_Tick(sender As Object, e As EventArgs) Handles TimerTasteranzeigeMonitor.Tick

        Try
            APPSetting.ProbeDialogExists = FensterInDenVordergrund(Lng.KommentareFuerMSGBOX(84))

            If APPSetting.ProbeDialogExists Then
                Me.WindowState = FormWindowState.Minimized
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try

    End Sub

#End Region

#Region "Liste speichern, auch wenn Schaltfläche ausgeblendet ist"
    Private Sub ListeSpeichern_Click(sender As Object, e As EventArgs) Handles ListeSpeichernMenu.Click

        Try
            ' Tabs are identified by their localized caption text. The case values must match the
            ' captions shown in RegisterKarten exactly, or no list is saved.
            Select Case RegisterKarten.SelectedTab.Text
                Case Lng.Registerkarten(1)
                    ' The changed flag is reset before saving, for each of the three list kinds.
                    GeladeneListeGeaendert = False
                    tbx_PPFilter.Text = Nothing
                    ListeSpeichernEinzell()
                    SchaltflaecheEinzelllaufSpeichern()
                Case Lng.Registerkarten(2)
                    GeladeneListeListeGeaendert = False
                    ListenListeSpeichernMehrfachlauf()
                    SchaltflaecheListenListeSpeichern()
                Case Lng.Registerkarten(17)
                    GeladenePalettenlaufProgrammListeGeaendert = False
                    ListeSpeichernPalettenlauf()
                    SchaltflaechePalettenprogrammListeSpeichern()
            End Select
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try

    End Sub

    Private Sub KonfigurierenMenu_Click(sender As Object, e As EventArgs) Handles KonfigurierenMenu.Click

        Try
            ' The configuration uses the part program already active in PC-DMIS. The operator is
            ' only asked for a file when none is active.
            PCD.Part = PCD.App.ActivePartProgram

            If PCD.Part Is Nothing Then
                Using DialogTeileProgramm As OpenFileDialog = New OpenFileDialog With {
                                    .Filter = Lng.SpeichernLadenMenu(3) & " (*.prg)|*.PRG|" & Lng.SpeichernLadenMenu(9) & "|*.*",
                                    .InitialDirectory = PfadPPStarten,
                                    .Multiselect = False,
                                    .FileName = ""}
                    If DialogTeileProgramm.ShowDialog = DialogResult.OK Then
                        ' The program is opened offline. The following pause gives PC-DMIS time
                        ' before PCD.Part is checked.
                        PCD.Part = PCD.App.PartPrograms.Open(DialogTeileProgramm.FileName, "OFFLINE")
                        Thread.Sleep(500)

                        If PCD.Part IsNot Nothing Then
                            ' The folder is only remembered when opening succeeded. The trailing
                            ' backslash keeps PfadPPStarten usable as a directory prefix.
                            PfadPPStarten = Path.GetDirectoryName(DialogTeileProgramm.FileName) & "\"
                        End If
                    End If
                End Using
            End If

            ' If the dialog was cancelled or opening failed, PCD.Part is still Nothing and the
            ' configuration form is not shown.
            If PCD.Part IsNot Nothing Then
                Me.Hide()
                FrmPalettenlaufKonfigurieren.Show()
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try

    End Sub

    Private Sub ListenSpeichernMenu_Click(sender As Object, e As EventArgs) Handles ListenSpeichernMenu.Click

        Try
            Select Case RegisterKarten.SelectedTab.Text
                Case Lng.Registerkarten(1)
                    SchaltflaecheEinzelllaufSpeichern()
                    GeladeneListeGeaendert = False
                Case Lng.Registerkarten(2)
                    SchaltflaecheListenListeSpeichern()
                    GeladeneListeListeGeaendert = False
                Case Lng.Registerkarten(17)
                    SchaltflaechePalettenprogrammListeSpeichern()
                    GeladenePalettenlaufProgrammListeGeaendert = False
                    ' On the pallet tab the multiselection is also cleared. A position of -1 means
                    ' no start or end row is selected.
                    PressMultiselection.CTRLPresed = False
                    PressMultiselection.StartPos = -1
                    PressMultiselection.EndPos = -1
            End Select
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try

    End Sub

#End Region

#Region "LabelPalettenroutine laden"
    ''' <summary>
    ''' Right-clicking the program label loads a pallet routine the same way as a left-click on
    ''' BtLoadRoutine.
    ''' </summary>
    Private Sub Lbl_AusgewaehltesProgramm_MouseDown(sender As Object, e As MouseEventArgs) Handles lbl_AusgewaehltesProgramm.MouseDown
        If e.Button = MouseButtons.Right Then
            LoadPalletRoutine()
        End If
    End Sub

    Private Sub Lbl_AusgewaehltesProgramm_TextChanged(sender As Object, e As EventArgs) Handles lbl_AusgewaehltesProgramm.TextChanged

        Try
            Dim Lbl As Label = DirectCast(sender, Label)

            If LblCurrentPallet.InvokeRequired Then
                LblCurrentPallet.Invoke(
                    New InvokeDelegate(
                        Sub()
                            Lbl_AusgewaehltesProgramm_TextChanged(sender, e)
                        End Sub))
                Exit Sub
            End If

            ' Any change of the selected program resets StartPictureShowed.
            StartPictureShowed = False

            ' Texts of three characters or fewer are ignored. Otherwise only the file name without
            ' extension is put into the caption, so "C:\Prg\Part1.prg" gives "Part1".
            If Lbl.Text.Length > 3 Then
                Dim TextLbl As String = Path.GetFileNameWithoutExtension(Lbl.Text)
                LblCurrentPallet.Text = Lng.Registerkarten(60).Replace("{0}", TextLbl)
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try

    End Sub

#End Region

#Region "BT_ProgrammAusWählen"
    Private Sub BtLoadRoutine_MouseDown(sender As Object, e As MouseEventArgs) Handles BtLoadRoutine.MouseDown
        If e.Button = MouseButtons.Left Then
            LoadPalletRoutine()
        End If
    End Sub

    Private Sub LoadPalletRoutine()

        Try
            ' RoutineIsLoaded is True while a routine is being selected and loaded, and is reset
            ' on every normal exit path.
            RoutineIsLoaded = True
            If APPSetting.ProgrammAuswahlSperren = False Then
                ' intX is reset to -1 before the selection dialog is shown.
                intX = -1
                If ProgrammFuerPaletteAuswahl(Nothing, True) Then
                    StartArt = "Manual-Pallet"

                    If APPSetting.NachLadenVomProgrammZuVorrichtungWechseln AndAlso Not MultiPallet?.Use Then
                        If Not dgvFictureAssignment.Visible Then
                            ShowFixstureView()
                        End If
                    End If

                    ' With a multi-pallet setup the routine is never started automatically. An
                    ' automatic start needs all three settings and a manually loaded routine.
                    If Not MultiPallet?.Use Then
                        If APPSetting.ShowImageAfterLoadRoutine AndAlso
                                MRManuelLoaded AndAlso APPSetting.BestaetigungBeiPPStartManuellOhneBestaetigungPalettenlauf Then
                            RoutineIsLoaded = False
                            StartPalletManual()
                            Exit Sub
                        End If
                    End If
                End If
            End If

            ' In multi-pallet mode the part image is cleared. Otherwise focus moves to the barcode
            ' field.
            If MultiPallet?.Use Then
                PbImage.Image = Nothing
            Else
                SetBarcodeFocusIfNeeded()
            End If

            RoutineIsLoaded = False
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try

    End Sub

#End Region

#Region "Farbe der Button in Einzell- und Mehrfachlauf anpassen"
    ''' <summary>
    ''' Keeps the button image in step with its enabled state.
    ''' </summary>
    Private Sub BtLoadRoutine_EnabledChanged(sender As Object, e As EventArgs) Handles BtLoadRoutine.EnabledChanged
        Dim aBtnSender As Button = sender
        ButtonBackGroundImage(aBtnSender)
    End Sub

#End Region

#Region "Palettenroutine auswählen und laden"
    ''' <summary>
    ''' A row only loads on a single click when double-click start is off, and the double-click
    ''' handler only loads when it is on. Header clicks (row -1) are ignored.
    ''' </summary>
    Private Sub DgvMessauftragListenPalettenlauf_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles dgvMessauftragListenPalettenlauf.CellMouseClick
        If e.RowIndex < 0 Then
            Exit Sub
        End If

        LoadMRbyMouseClickPallet(Not APPSetting.ProgrammMitDoppelklickStarten, e)
    End Sub

    Private Sub DgvMessauftragListenPalettenlauf_CellMouseDoubleClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles dgvMessauftragListenPalettenlauf.CellMouseDoubleClick
        If e.RowIndex < 0 Then
            Exit Sub
        End If

        LoadMRbyMouseClickPallet(APPSetting.ProgrammMitDoppelklickStarten, e)
    End Sub

#Region "Kontextmenü anzeigen"
    ''' <summary>
    ''' Brings this window to the front, records the row and lets Freigabe decide whether rows may
    ''' be deleted. A left button goes through LoadMRbyMouseClickPallet without loading; the click
    ''' and double-click handlers load the routine. A right click on a data cell opens
    ''' ListeEintragEinrichten when Freigabe is set or no settings password exists, and shows the
    ''' locked notice otherwise. A right click on the row header, column -1,
    ''' shows that row's image without buttons.
    ''' </summary>
    Private Sub DgvMessauftragListenPalettenlauf_CellMouseDown(sender As Object, e As DataGridViewCellMouseEventArgs) Handles dgvMessauftragListenPalettenlauf.CellMouseDown
        Try
            SetForegroundWindow(Handle.ToInt32) 'In den Vordergrund
            If e.RowIndex = -1 Then Exit Sub
            CType(sender, DataGridView).AllowUserToDeleteRows = Freigabe
            GewaehlteZeile = e.RowIndex

            Select Case e.Button
                Case MouseButtons.Left
                    LoadMRbyMouseClickPallet(False, e)
                Case MouseButtons.Right
                    If e.ColumnIndex > 0 Then
                        If Freigabe Or APPSetting.EinstellungenPasswort = "" Then
                            GestartetAus = "Barcode_PalettenlaufListe"
                            ListeEintragEinrichten(sender, {e.RowIndex, e.ColumnIndex}, False)
                        Else
                            InfoEinstellungenImGespaertenZustand()
                        End If
                    ElseIf e.ColumnIndex = -1 Then
                        PicWithRMClick = True
                        Dim s = e.ColumnIndex
                        KeineSchaltflaechen = True
                        Bildanzeigen(sender, e.RowIndex)
                    End If

            End Select
            ' Reset after every mouse-down on a data row that completes without error.
            ChangeFirstCaption = False
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

#End Region

#End Region

#Region "MR-Routine laden"
    ''' <summary>
    ''' canLoad decides whether this event may load the routine. Only a left click on column 1
    ''' loads, and only while no part program is open.
    ''' </summary>
    Private Sub LoadMRbyMouseClickPallet(canLoad As Boolean, e As DataGridViewCellMouseEventArgs)

        Try
            ' MRManuelLoaded is reset on every call, so only a successful manual load can leave it
            ' set.
            MRManuelLoaded = False

            If e.Button = MouseButtons.Left Then
                If PP_Geöffnet = False Then
                    PPIn = e.RowIndex
                    CloseForm(FrmContext)

                    ' With barcode start active, a click never loads a routine. It only focuses
                    ' the barcode field and highlights the menu entry.
                    Select Case APPSetting.StartMitBarCodeActiv
                        Case True
                            tbxBarkodeStart.Focus()
                            MenueBarcodeFileReadingActivate.BackColor = Color.GreenYellow

                            Exit Sub
                    End Select

                    Select Case e.ColumnIndex
                        Case -1
                            Exit Sub
                        Case 1
                            If canLoad Then
                                dgvFictureAssignment.Visible = False
                                ' A locked row is recognised only by its fore colour matching
                                ' APPSetting.FarbeGesperrt.
                                If Not dgvMessauftragListenPalettenlauf.Rows(e.RowIndex).DefaultCellStyle.ForeColor = APPSetting.FarbeGesperrt Then
                                    Dim PfadRoutine As String = ProgrammPfad(GewaehlteZeile)
                                    If File.Exists(PfadRoutine) Then
                                        StartArt = "Manual-Pallet"
                                        rbtAnsichtProgrammeinstellungen.Checked = True
                                        ' If selecting the routine fails, the grid stays hidden
                                        ' and no play button is shown.
                                        If Not ProgrammFuerPaletteAuswahl(PfadRoutine, False) Then Exit Sub

                                        ' Without the start confirmation setting, the operator has
                                        ' to press the play button. The list is hidden until then.
                                        If APPSetting.BestaetigungBeiPPStartManuellOhneBestaetigungPalettenlauf Then
                                            StartPalletManual()
                                        Else
                                            butStartPalletRun.Visible = ShowPlayButton()
                                            dgvMessauftragListenPalettenlauf.Visible = False
                                        End If
                                    Else
                                        InfoProgrammNichtGefunden(PfadRoutine)
                                    End If
                                Else
                                    InfoProgrammWurdeGesperrt()
                                End If
                            End If
                    End Select
                End If
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try

    End Sub

    ''' <summary>
    ''' Returns True when the fixture view was shown, and False if an exception was logged.
    ''' </summary>
    Private Function ShowFixstureView() As Boolean

        Try
            If rbtAnsichtProgrammeinstellungen.Enabled = True AndAlso Not MultiPallet?.Use Then rbtAnsichtProgrammeinstellungen.Checked = True
            dgvFictureAssignment.Visible = False
            ShowFictureGrid()
            ToolTipPallet.SetToolTip(butConfigPallet, Nothing)

            Return True
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try

        Return False
    End Function

#End Region

#Region "Einzelläufe"

#Region "Programm laden"
    Private Sub DgvMessauftragListen_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles dgvMessauftragListen.CellMouseClick

        Try
            If e.RowIndex < 0 Then
                Exit Sub
            End If

            CloseForm(FrmContext)
            If e.Button = MouseButtons.Left Then
                If APPSetting.StartMitBarCodeActiv = False Then
                    If Not APPSetting.ProgrammMitDoppelklickStarten Then
                        ' After a successful load, focus moves to the multi-run grid.
                        If LoadList(e.ColumnIndex, e.RowIndex) Then dgvMessauftragMehrfachlauf.Focus()
                    End If
                Else
                    tbxBarkodeStart.Focus()
                    MenueBarcodeFileReadingActivate.BackColor = Color.GreenYellow
                End If
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try

    End Sub

    Private Sub DgvMessauftragListen_CellMouseDoubleClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles dgvMessauftragListen.CellMouseDoubleClick

        Try
            If e.RowIndex < 0 Then
                Exit Sub
            End If

            CloseForm(FrmContext)
            If e.Button = MouseButtons.Left Then
                If APPSetting.StartMitBarCodeActiv = False Then
                    If APPSetting.ProgrammMitDoppelklickStarten Then
                        If LoadList(e.ColumnIndex, e.RowIndex) Then dgvMessauftragMehrfachlauf.Focus()
                    End If
                Else
                    tbxBarkodeStart.Focus()
                    MenueBarcodeFileReadingActivate.BackColor = Color.GreenYellow
                End If
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try

    End Sub

    ''' <summary>
    ''' Returns False only for a locked row or an error. The call also counts as success when a part
    ''' program is open, the column is not 1, or the list file does not exist, even though nothing
    ''' is loaded then.
    ''' </summary>
    Private Function LoadList(ColumnIndex As Integer, RowIndex As Integer) As Boolean

        Try
            If PP_Geöffnet = False Then
                Select Case ColumnIndex
                    Case -1
                        ' A click on the row header only updates whether rows may be deleted,
                        ' depending on the release state.
                        dgvMessauftragListen.AllowUserToDeleteRows = Freigabe
                    Case 1
                        If Not dgvMessauftragListen.Rows(RowIndex).DefaultCellStyle.ForeColor = APPSetting.FarbeGesperrt Then
                            ' The path comes from GewaehlteZeile, set in the CellMouseDown
                            ' handler, not from RowIndex.
                            Dim PfadRoutine As String = ListenPfad(GewaehlteZeile)
                            If File.Exists(ListenPfad(GewaehlteZeile)) Then
                                AblaufDateiOeffnen(PfadRoutine)
                                rbt_AnsichtListe.Checked = True
                                rbt_AnsichtListen.Checked = False
                                dgvMessauftragMehrfachlauf.Visible = True
                                dgvMessauftragListen.Visible = False
                                SchowTitle()
                            End If
                        Else
                            InfoListeWurdeGesperrt()

                            Return False
                        End If
                End Select
            End If

            Return True
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try

        Return False
    End Function

    Private Sub DgvMessauftragMehrfachlauf_CellMouseDown(sender As Object, e As DataGridViewCellMouseEventArgs) Handles dgvMessauftragMehrfachlauf.CellMouseDown
    End Sub

    Private Sub DgvMessauftragMehrfachlauf_CellMouseEnter(sender As Object, e As DataGridViewCellEventArgs) Handles dgvMessauftragMehrfachlauf.CellMouseEnter

        Try
            Dim DGV As DataGridView = DirectCast(sender, DataGridView)

            ' The header row and the last row get no tooltips.
            If e.RowIndex = -1 Or e.RowIndex = DGV.RowCount - 1 Then
                Exit Sub
            End If

            Dim Cell As DataGridViewCell = DGV.Rows(e.RowIndex).Cells("Freigabe_Mehrfach")

            Select Case DGV.Rows(e.RowIndex).DefaultCellStyle.ForeColor
                Case APPSetting.FarbeNichtMessen
                    Cell.ToolTipText = Lng.Context(17)
                Case Else
                    Cell.ToolTipText = Lng.Context(16)
            End Select

            DGV.Rows(e.RowIndex).Cells("ColCheck").ToolTipText = Lng.Context(18)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try

    End Sub

#End Region

#Region "Kontextmenü anzeigen"
    ''' <summary>
    ''' Records the clicked row and refreshes AllowUserToDeleteRows on every mouse down. A right
    ''' click on a column above 0 opens list entry editing; a right click on the row header shows
    ''' the picture. Left clicks add nothing here beyond storing the row.
    ''' </summary>
    Private Sub Grt_MessauftragListen_CellMouseDown(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs) Handles dgvMessauftragListen.CellMouseDown ' Kontextmenü ist nur im gesperrtem Zustand etwas freigegeben

        Try
            ' Brings this form to the foreground before the grid reacts.
            SetForegroundWindow(Me.Handle.ToInt32)
            If e.RowIndex <> -1 Then '  RowIndex = bei Kopfzeile = -1
                ' LoadList and the other list methods read this value, so it has to be set here
                ' before the click events that follow.
                GewaehlteZeile = e.RowIndex ' Datensatznummer
                CType(sender, DataGridView).AllowUserToDeleteRows = Freigabe
                Select Case e.Button
                    Case MouseButtons.Left

                    Case MouseButtons.Right
                        ' Column 0 is excluded, so a right click there does nothing.
                        If e.ColumnIndex > 0 Then           ' bei Messaufträge oder Mehrfachaufträge + Bild
                            ' Editing is allowed when Freigabe is set or when no settings password
                            ' is configured.
                            If (Freigabe Or APPSetting.EinstellungenPasswort = "") Then
                                GestartetAus = "Barcode_Liste"
                                ListeEintragEinrichten(sender, {e.RowIndex, e.ColumnIndex}, False) ' neue Zeile in der Tabelle "Messauftragslisten"
                            Else
                                InfoEinstellungenImGespaertenZustand()
                            End If
                        ElseIf e.ColumnIndex = -1 Then '(-1) Kopfzeile : Programm vorankündigen nur bei angezeigtem Bild die Kopfzeile
                            ' The three flags are set before Bildanzeigen is called.
                            PicWithRMClick = True
                            Dim DgvRichtungsPfeileUmschalten As Integer = e.ColumnIndex
                            KeineSchaltflaechen = True
                            Bildanzeigen(sender, e.RowIndex)
                        End If

                End Select
            End If
            ' Reset after every mouse down, including header clicks and any button.
            ChangeFirstCaption = False

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)

        End Try
    End Sub

#End Region

#End Region


    ''' <summary>
    ''' Picks what continue means from the pending dialogs. With neither dialog it resumes execution
    ''' and re-enables Stop and Cancel. With an input dialog it submits the typed comment. With a
    ''' message box it presses OK, or Yes if there is no OK. StopPressed is cleared on every path.
    ''' </summary>
    Private Sub ContinueRun()
        Try
            If PCD_MessageBox Is Nothing Then
                If Pcd_InputDialog Is Nothing Then
                    ' The null-conditional calls make this a no-op when there is no part program
                    ' or execution window.
                    PCD.Part?.GetExecutionWindow(1)?.Continue()
                    ' Brief pause after Continue, before EnableEraseAndContinueBtn reads
                    ' PCD.ModeDCC to set the buttons.
                    Thread.Sleep(100)
                    EnableEraseAndContinueBtn()
                    butStop.Enabled = True
                    butStop.BackgroundImage = My.Resources._Stop
                    butCancel.Enabled = True
                    butCancel.BackgroundImage = My.Resources.Cancel
                Else
                    ' Stops the blinking and hides the box before the hand-over. The text is
                    ' written into the dialog before OK is pressed, and the box is emptied only
                    ' afterwards, so the typed comment is still available when it is copied.
                    TimerEingabeFeldTimer.Enabled = False
                    tbxMeinKommentar.Visible = False
                    Pcd_InputDialog.SetInputText(tbxMeinKommentar.Text)
                    Pcd_InputDialog.PressOKButton()
                    Pcd_InputDialog = Nothing
                    tbxMeinKommentar.Text = Nothing
                End If
            Else
                ' OK takes precedence over Yes. A box with neither button is left unanswered, but
                ' the reference is still dropped below.
                If PCD_MessageBox.HasButton(ENUM_BUTTON_TYPE.BUTTON_TYPE_OK) Then
                    PCD_MessageBox.PressButton(ENUM_BUTTON_TYPE.BUTTON_TYPE_OK)
                ElseIf PCD_MessageBox.HasButton(ENUM_BUTTON_TYPE.BUTTON_TYPE_YES) Then
                    PCD_MessageBox.PressButton(ENUM_BUTTON_TYPE.BUTTON_TYPE_YES)
                End If
                ' Dropping the reference means the next button click drives the execution window
                ' again.
                PCD_MessageBox = Nothing
            End If
            StopPressed = False
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Without a pending message box, stops execution and switches to the paused layout: Continue,
    ''' step back and Cancel are enabled and Stop is greyed. With a message box it answers No and/or
    ''' Abort. Unlike ContinueRun, it keeps the PCD_MessageBox reference afterwards.
    ''' </summary>
    Private Sub StopRun()
        Try
            If PCD_MessageBox Is Nothing Then
                PCD.Part?.GetExecutionWindow(1)?.stop()
                Thread.Sleep(100)
                StopPressed = True
                butContinue.Enabled = True
                butContinue.BackgroundImage = My.Resources.Play
                butEraseHit.Enabled = True
                butEraseHit.BackgroundImage = My.Resources.StepBack
                butStop.Enabled = False
                butStop.BackgroundImage = My.Resources.StopGrey
                butCancel.Enabled = True
                butCancel.BackgroundImage = My.Resources.Cancel
            Else
                ' The two checks are independent, so a box offering both No and Abort receives
                ' both presses.
                If PCD_MessageBox.HasButton(ENUM_BUTTON_TYPE.BUTTON_TYPE_NO) Then
                    PCD_MessageBox.PressButton(ENUM_BUTTON_TYPE.BUTTON_TYPE_NO)
                End If
                If PCD_MessageBox.HasButton(ENUM_BUTTON_TYPE.BUTTON_TYPE_ABORT) Then
                    PCD_MessageBox.PressButton(ENUM_BUTTON_TYPE.BUTTON_TYPE_ABORT)
                End If
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Cancels in one of three ways, depending on what is pending: the run itself, the input
    ''' dialog, or the message box. Every path that does not throw then clears StopPressed, logs
    ''' "Canceled", sets ProgrammAbgebrochenManuellGeschlossen and starts TimerProgrammAngehalten
    ''' through TimerSetzen. PartTerminationType is set first, so it holds even if a later call
    ''' throws.
    ''' </summary>
    Private Sub CancelRun()
        ' Name of this method, used only as a prefix in the debug log lines.
        Dim method As String = New StackTrace().GetFrame(0).GetMethod().Name
        Try
            PartTerminationType = 2
            If DebugMode Then WriteLogFile($"PRC: {method}; PCD_MessageBox = {PCD_MessageBox?.ToString()}", "CancelRun")

            If PCD_MessageBox Is Nothing Then
                If Pcd_InputDialog Is Nothing Then
                    If DebugMode Then WriteLogFile($"PRC: {method}; PC-DMIS STOP button pressed = {StopPressed}", "CancelRun")
                    ' The run is stopped first unless the operator already stopped it, followed by
                    ' a half-second pause before CancelExecution. The second log line records
                    ' StopPressed after that pause.
                    If Not StopPressed Then
                        PCD.Part?.GetExecutionWindow(1)?.stop()
                        Thread.Sleep(500)
                        If DebugMode Then WriteLogFile($"PRC: {method}; PC-DMIS STOP button pressed after break = {StopPressed}", "CancelRun")
                    End If

                    PCD.Part?.GetExecutionWindow(1)?.CancelExecution()
                    Thread.Sleep(100)

                    ' After cancelling, continue and step back are set from PCD.ModeDCC like after
                    ' a resume.
                    EnableEraseAndContinueBtn()
                Else
                    TimerEingabeFeldTimer.Enabled = False
                    tbxMeinKommentar.Visible = False
                    ' The input dialog is cancelled without copying the typed text. The box is
                    ' hidden and emptied as in ContinueRun.
                    Pcd_InputDialog.PressCancelButton()

                    Pcd_InputDialog = Nothing
                    tbxMeinKommentar.Text = Nothing
                End If
            Else

                ' With a message box pending, a click is first sent to item myBtnCancel of
                ' PcdWinExecDlghWnd. Then the box's own Cancel button is pressed if it has one,
                ' and the reference is dropped either way.
                SendDlgItemMessage(PcdWinExecDlghWnd, myBtnCancel, BM_CLICK, 0, 0)
                If PCD_MessageBox.HasButton(ENUM_BUTTON_TYPE.BUTTON_TYPE_CANCEL) Then
                    PCD_MessageBox.PressButton(ENUM_BUTTON_TYPE.BUTTON_TYPE_CANCEL)
                    If DebugMode Then WriteLogFile($"PRC: {method}; PC-DMIS Dialog has CANCEL button = True", "CancelRun")
                End If
                PCD_MessageBox = Nothing
                If DebugMode Then WriteLogFile($"PRC: {method}; PC-DMIS STOP button = {myBtnCancel}", "CancelRun")
            End If


            StopPressed = False
            LogProgrammSchreiben("Canceled")
            ProgrammAbgebrochenManuellGeschlossen = True

            ' Reached on all three paths, including the dialog paths where the run itself was not
            ' cancelled.
            TimerSetzen(TimerProgrammAngehalten, True)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Forwards ERASE, PLAY, STOP or CANCEL, compared case-insensitively, to PCD.ExWin when it
    ''' reports Available. Otherwise, and after any exception, it clicks dialog item bt of
    ''' PcdWinExecDlghWnd. On the available path only STOP uses the item click, and only STOP sets
    ''' StopPressed. An unknown command on that path just writes the debug log.
    ''' </summary>
    Private Sub PassToPcdExDlg(ByVal command As String, ByVal bt As Integer)
        Dim method As String = New StackTrace().GetFrame(0).GetMethod().Name
        Try
            Dim available As Boolean
            ' Checked separately so that a failure reading Available counts as unavailable. When
            ' ExWin is Nothing, the null-conditional yields Nothing, which becomes False when
            ' assigned to a Boolean.
            Try
                available = PCD.ExWin?.Available
            Catch ex As Exception
                available = False
            End Try

            If available Then
                Select Case command.ToUpper
                    Case "ERASE"
                        PCD.ExWin.EraseHit()
                    Case "PLAY"
                        PCD.ExWin.Continue()
                    Case "STOP"
                        SendDlgItemMessage(PcdWinExecDlghWnd, bt, BM_CLICK, 0, 0)
                        StopPressed = True
                    Case "CANCEL"
                        PCD.ExWin.CancelExecution()
                End Select

                If DebugMode Then WriteLogFile($"PRC: {method}; Send command to PC-DMIS Execute Window = {command}({bt})", "PassToPcdExDlg")
            Else
                SendDlgItemMessage(PcdWinExecDlghWnd, bt, BM_CLICK, 0, 0)
                If DebugMode Then WriteLogFile($"PRC: {method}; Send command to PC-DMIS Execute Window = {command}({bt})", "PassToPcdExDlg")
            End If
        Catch ex As Exception
            ' On any failure the command is still delivered as a click on item bt.
            SendDlgItemMessage(PcdWinExecDlghWnd, bt, BM_CLICK, 0, 0)
        End Try
    End Sub
End Class
