' Turns a scanned barcode into a measurement start, brings up the main window when the start timer
' fires, and handles the pause button and the clamping-place grid of the pallet run. Both timer
' handlers stop their own timer before doing their work, and the barcode tick uses Invoke when it
' is raised off the UI thread. The routines share state through form fields such as
' ProgrammVerzeichnis, PPIn, StartRowSingleType and tbxBarkodeStart.Text. They also share
' APPSetting flags that other code reads, for example MessungImPalettenlaufAngehalten and
' WirdGemessen. The release state of a grid place is kept both in the cell picture of
' dgvFictureAssignment and in ForTestReleasedList.ini, whose RowCount and ColumnCount keys also
' give the grid size used for place numbering.
Imports System.IO
Imports System.Reflection
Imports Newtonsoft.Json
Imports PCDMIS_OI.ExtensionMethods

Partial Public Class FrmHaupt
    Inherits Form

#Region "Funktionen eigentlichen Programmteil"


    ''' <summary>
    ''' Returns the 1-based place number of grid cell (Row, Col), counting in a serpentine: the
    ''' bottom row from left to right, the row above it from right to left, and so on upward. It
    ''' returns 0 when the cell lies outside the grid or reading fails. Example with ini RowCount =
    ''' 2 and ColumnCount = 3: the bottom row gets 1, 2, 3 for columns 0 to 2, the top row gets 4,
    ''' 5, 6 for columns 2 to 0, so Row 0, Col 1 gives 5.
    ''' </summary>
    Private Function MyMeasurePlaceNumber(Row As Integer, Col As Integer) As Integer
        Try
            'Messplatz-Nr ermitteln
            'Von hinten nach vorne durchzählen. (Von rechts nach links, dann von oben nach unten) 
            Dim ColCount As Integer
            Dim RowCount As Integer
            Dim WalkDirection As String
            Dim ColDir As Integer
            Dim RowDir As Integer
            Dim Messplatz As Integer = 0

            ' The number of grid rows comes from the ini key RowCount into ColCount, and the
            ' number of columns from ColumnCount into RowCount; the loops below use the variables
            ' in that crossed sense throughout.
            ColCount = mdlRegAustausch.IniRead("Settings", "RowCount", 1, APPSetting.FolderAlleUserEinstellungen & "ForTestReleasedList.ini")
            RowCount = mdlRegAustausch.IniRead("Settings", "ColumnCount", 1, APPSetting.FolderAlleUserEinstellungen & "ForTestReleasedList.ini")
            WalkDirection = "Plus"
            ColDir = -1
            ' RowDir is the grid row being numbered, starting at the bottom; ColDir starts one
            ' step before column 0, so the first increment lands on column 0.
            RowDir = ColCount - 1
            For iRow = ColCount - 1 To 0 Step -1
                For ICol = 0 To RowCount - 1
                    Messplatz = Messplatz + 1
                    Select Case WalkDirection
                        Case "Plus"
                            ColDir = ColDir + 1
                        Case "Minus"
                            ColDir = ColDir - 1
                    End Select

                    ' The counter is raised before the comparison, so the first matching cell
                    ' returns 1, not 0.
                    If Row = RowDir And Col = ColDir Then
                        Return Messplatz
                    End If
                Next
                ' After each row the direction flips and ColDir is set one step outside the far
                ' edge (RowCount or -1), so the next row begins at the column where the previous
                ' one ended.
                RowDir = RowDir - 1
                Select Case WalkDirection
                    Case "Plus"
                        WalkDirection = "Minus"
                        ColDir = RowCount
                    Case "Minus"
                        WalkDirection = "Plus"
                        ColDir = -1
                End Select

            Next
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        ' Reached when no cell matched or an exception was logged.
        Return 0
    End Function
    ''' <summary>
    ''' Setzt den Timer="False" da sonst bei jedem Zellenübergang das Bild angezeigt wird.
    ''' False - Bild bei dgv-Zellen und Fixtureview ausgeschaltet
    ''' True - Bild wird angezeigt und Timer damit auch eingeschaltet
    ''' </summary>
    Private Sub SetTimerBarcodeActiviertFalse()
        ' Runs the stop and the reset through Invoke when called from another thread. Invoke waits
        ' until the UI thread has done both, and the two branches do the same work.
        Try
            If InvokeRequired Then
                Invoke(New RefreshThreadDelegateLoad(Sub()
                                                         TimerBarcodeActiviert.Stop()
                                                         Pic = 0 ' Timer Intaialisierung ist immer 0 nur durch Verschieben von 1 erfolgt positive Bildanzeige  
                                                     End Sub))
            Else
                TimerBarcodeActiviert.Stop()
                Pic = 0
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Toggles the pause flag of the pallet run and shows on the button and label what the next
    ''' click will do: the Weiter image with text 55 while paused, otherwise the Anhalten image with
    ''' text 54.
    ''' </summary>
    Private Sub ButPause_Click(sender As Object, e As EventArgs) Handles butPause.Click
        Dim AngehaltenZustand As Boolean = True
        Try
            Dim Bt As Button = CType(sender, Button)
            ' Showing an empty text hides any tooltip still open from hovering, since the button's
            ' meaning changes with the click.
            myToolTip.Show(Nothing, Bt)
            APPSetting.MessungImPalettenlaufAngehalten = Not APPSetting.MessungImPalettenlaufAngehalten

            ' Comparing the flag with AngehaltenZustand (True) works as an If/Else; Case Else
            ' covers the running state.
            Select Case APPSetting.MessungImPalettenlaufAngehalten
                Case AngehaltenZustand
                    Bt.BackgroundImage = My.Resources.Weiter
                    LblPause.Text = Lng.Registerkarten(55)
                Case Else
                    Bt.BackgroundImage = My.Resources.Anhalten
                    LblPause.Text = Lng.Registerkarten(54)
            End Select
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the action a click would trigger: text 44 while running, text 43 while paused, placed
    ''' 20 pixels left of the button and 5 pixels below it.
    ''' </summary>
    Private Sub ButPause_MouseHover(sender As Object, e As EventArgs) Handles butPause.MouseHover
        Dim AngehaltenZustand As Boolean = True
        Try
            Dim Bt As Button = CType(sender, Button)
            ' Clears the previous tooltip before the new one is shown.
            myToolTip.Show(Nothing, Bt)

            Select Case APPSetting.MessungImPalettenlaufAngehalten
                Case Not AngehaltenZustand
                    myToolTip.Show(Lng.Registerkarten(44), Bt, -20, Bt.Height + 5) 'anhalten
                Case AngehaltenZustand
                    myToolTip.Show(Lng.Registerkarten(43), Bt, -20, Bt.Height + 5) 'fortsetzen
            End Select
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Hides the hover tooltip when the mouse leaves the button.
    ''' </summary>
    Private Sub ButPause_MouseLeave(sender As Object, e As EventArgs) Handles butPause.MouseLeave
        Try
            Dim Bt As Button = CType(sender, Button)
            myToolTip.Show(Nothing, Bt)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' The timer is stopped before the start code runs, so one tick leads to one evaluation of the
    ''' scan even if the start code keeps processing messages, for example while a dialog is open.
    ''' </summary>
    Private Sub BCProgrammStart_Tick(sender As Object, e As EventArgs) Handles TimerBCProgrammStart.Tick
        Try
            ' Invoke blocks until ProgramStartViaBarcode has finished on the UI thread, where its
            ' grids and text boxes live.
            If InvokeRequired Then
                Invoke(New RefreshThreadDelegateLoad(Sub()
                                                         TimerBCProgrammStart.Stop()
                                                         ProgramStartViaBarcode()
                                                     End Sub))
            Else
                TimerBCProgrammStart.Stop()
                ProgramStartViaBarcode()
            End If

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub


    ''' <summary>
    ''' Evaluates the text in tbxBarkodeStart according to the selected tab and starts the matching
    ''' measurement, but only when AlleProgrammeGeschlossen returns True. Paths that reject a scan
    ''' mostly clear the text box, so the next scan starts from an empty field.
    ''' </summary>
    Private Sub ProgramStartViaBarcode()
        Try
            If AlleProgrammeGeschlossen() Then
                ' ProgrammVerzeichnis is emptied first because the lookups below set it only on a
                ' match; an empty value afterwards marks an unknown barcode.
                ProgrammVerzeichnis = ""
                StartArt = "Barcode Reader"
                ' AddOnIsRunning is True while the add-ons configured for received barcode data
                ' run; a False result from them cancels the start.
                AddOnIsRunning = True
                Dim AddOnResult As Boolean = RunAddOns(APPSetting.UseAddOns.UseAddOnAfterReceivedDataFromBarCodeReaderForTextBox.Use, APPSetting.UseAddOns.UseAddOnAfterReceivedDataFromBarCodeReaderForTextBox.ListOfUsedMethod,
                                 Lng.KommentareFuerMSGBOX.Item(97), "After received data from barcode reader for the text box")
                AddOnIsRunning = False
                If Not AddOnResult Then
                    tbxBarkodeStart.Text = "" ' Wenn RunAddOns = False -> tbxBarkodeStar.Text löschen !!!!
                    If DebugMode Then WriteLogFile($"AddOn <After received data from barcode> returns = {AddOnResult}", "ProgramStartViaBarcode")
                    Exit Sub ' Programmstart nicht gewünscht!
                End If
                ' The branch is chosen by comparing the tab caption with the localized captions
                ' for single, list and pallet measurement, so on any other tab the scan is not
                ' evaluated.
                Select Case RegisterKarten.SelectedTab.Text
                    Case Lng.Registerkarten(1) 'Einzelmessung

                        With dgvMessauftragEinzell
                            Dim Code As String

                            'Hintergrundfarbe für Zeilen zurücksetzen und Farbe gesperrte Programme auf grün (frei)
                            For iRow As Integer = 0 To .RowCount - 1
                                ' Each row gets the default background again, and rows not shown
                                ' in the blocked color get the free color, so highlighting from an
                                ' earlier scan is removed while blocks stay visible.
                                .Rows(iRow).DefaultCellStyle.BackColor = Color.FromArgb(31, 56, 63)
                                If Not .Rows(iRow).DefaultCellStyle.ForeColor = APPSetting.FarbeGesperrt Then .Rows(iRow).DefaultCellStyle.ForeColor = APPSetting.FarbeFrei
                            Next

                            ' MyStartBarcodeString derives the lookup code from the raw scan; an
                            ' empty result is handled below like an unknown barcode.
                            Code = MyStartBarcodeString(tbxBarkodeStart.Text)
                            ' False means the barcode selects the program through the
                            ' Barcode_Einzell column; True ignores the code and starts the
                            ' configured single-run program.
                            Select Case APPSetting.NachEinscannenImmerEinProgrammStartenEinfachlauf
                                Case False
                                    If Not String.IsNullOrEmpty(Code) Then

                                        Dim SetError As Boolean = False
                                        ' The search stops before the last grid row and takes the
                                        ' first row whose Barcode_Einzell equals the code; PPIn
                                        ' and StartRowSingleType then hold that row index.
                                        For iRow As Integer = 0 To .RowCount - 2
                                            If .Rows(iRow).Cells("Barcode_Einzell").Value = Code Then
                                                ProgrammVerzeichnis = .Rows(iRow).Cells("Pfad_Einzell").Value & .Rows(iRow).Cells("Programm_Einzell").Value
                                                tbxBarkodeStart.Text = ""
                                                PPIn = iRow
                                                'In dieser Reihenfolge halten !
                                                SetError = True
                                                StartRowSingleType = PPIn
                                                Exit For
                                            End If
                                        Next
                                        ' SetError marks that a row was found, so PPIn is read
                                        ' only when it points at the matched row; a blocked row
                                        ' shows a notice and ends without a start.
                                        If SetError Then
                                            If .Rows(PPIn).DefaultCellStyle.ForeColor = APPSetting.FarbeGesperrt Then
                                                InfoProgrammWurdeGesperrt()
                                                tbxBarkodeStart.Text = ""
                                                Exit Sub
                                            End If
                                        End If

                                        ' The raw scan is still in the text box here, so the
                                        ' notice names what was scanned.
                                        If ProgrammVerzeichnis = "" Then ' Kein Zugewiesenes Programm für diesen Barcode gefunden?
                                            InfoProgrammFuerBarCodeNichtEingerichtet(tbxBarkodeStart.Text)
                                            tbxBarkodeStart.Text = ""
                                            Exit Sub
                                        End If

                                        If APPSetting.BildBeiBCAnzeigen And APPSetting.AnzeigeDauerBarcodeStart >= 0 Then
                                            'frmBildanzeige- Bildschirmanzeige schreibt in den Fichtureblock in einer Variable in welcher Zeile gemessen wird...
                                            'Wird in Hier später ausgelesen (Befehlskette: Bildanzeige_start in FrmBildanzeige.vb // Aufgerufen aus MessungVorbereiten() in mdlFunktionenBerechnungen.vb)
                                            APPSetting.curAPP_WindowState = Me.WindowState 'Fensterposition vor Bildschirmanzeige merken. Muß am Ende des BC-Durchlaufs wieder zurückgesetzt werden
                                            ' intX passes the matched row to the picture form;
                                            ' Dispose followed by Show on the default instance
                                            ' replaces an open picture window with a newly created
                                            ' one. An empty Programm_Einzell cell opens nothing.
                                            If Not .Rows(PPIn).Cells("Programm_Einzell").Value = "" Then
                                                intX = PPIn
                                                FrmBildanzeige.Dispose()
                                                FrmBildanzeige.Show()
                                            End If
                                        Else
                                            ' Without picture display the measurement is flagged
                                            ' and prepared directly.
                                            APPSetting.WirdGemessen = True
                                            MessungVorbereiten()
                                        End If

                                    Else
                                        ' An empty code from a non-empty scan still gives the
                                        ' unknown-barcode notice; a blank scan is cleared without
                                        ' a message.
                                        If Not String.IsNullOrEmpty(tbxBarkodeStart.Text) Then InfoProgrammFuerBarCodeNichtEingerichtet(tbxBarkodeStart.Text)
                                        tbxBarkodeStart.Text = ""
                                    End If

                                Case True
                                    ' The fixed program is started only if its file exists; the
                                    ' scanned text is discarded either way.
                                    If System.IO.File.Exists(APPSetting.StartProgrammNameEinfachlauf) Then
                                        APPSetting.WirdGemessen = True
                                        tbxBarkodeStart.Text = ""
                                        ProgrammVerzeichnis = APPSetting.StartProgrammNameEinfachlauf
                                        APPSetting.curAPP_WindowState = Me.WindowState 'Fensterposition vor Bildschirmanzeige merken

                                        MessungVorbereiten()
                                    Else
                                        tbxBarkodeStart.Text = ""
                                        InfoProgrammNichtGefunden(APPSetting.StartProgrammNameEinfachlauf)
                                    End If

                            End Select


                        End With

                    Case Lng.Registerkarten(2) 'Listenmessung
                        ' The list tab reacts only in the list view and with a non-empty scan;
                        ' otherwise the scan is cleared.
                        If rbt_AnsichtListen.Checked And tbxBarkodeStart.Text <> "" Then

                            If Not ListeBoxWirdResetet Then
                                ' MitBCListeWurdeGeladen tells whether the scan loaded a list; the
                                ' grid must have more than one row, and MehrfachlaufMessungStart
                                ' is called only when
                                ' BestaetigungBeiPPStartMitBCOhneBestaetigungMehrfachlauf is
                                ' False.
                                If MitBCListeWurdeGeladen() Then 'wurde auch eine erfolgreiche Codesuche gemacht?

                                    If dgvMessauftragMehrfachlauf.RowCount > 1 Then
                                        If Not APPSetting.BestaetigungBeiPPStartMitBCOhneBestaetigungMehrfachlauf Then
                                            MehrfachlaufMessungStart()
                                        End If
                                    End If
                                End If
                            End If
                        Else
                            tbxBarkodeStart.Text = ""
                        End If
                    Case Lng.Registerkarten(17) 'Palettenlauf

                        Dim Code As String

                        ' Wenn Registerkartel Palettenlauf Listenmessung...


                        Code = MyStartBarcodeString(tbxBarkodeStart.Text)
                        ' True starts the configured pallet program regardless of the code; False
                        ' looks the code up in the Barcode_Liste column of the pallet list.
                        Select Case APPSetting.NachEinscannenImmerEinProgrammStartenPalettenlauf
                            Case True
                                If System.IO.File.Exists(APPSetting.StartProgrammNamePalettenlauf) Then
                                    ' The configured pallet program is selected as the pallet
                                    ' routine and run.
                                    ProgrammVerzeichnis = APPSetting.StartProgrammNamePalettenlauf
                                    ' ProgrammFuerPaletteAuswahl must accept the program before
                                    ' the grids are hidden and the run starts; if it refuses, the
                                    ' method leaves with the scan still in the text box.
                                    If Not ProgrammFuerPaletteAuswahl(ProgrammVerzeichnis, False) Then Exit Sub
                                    dgvMessauftragListenPalettenlauf.Visible = False
                                    rbtAnsichtProgrammeinstellungen.Checked = True
                                    dgvFictureAssignment.Visible = False
                                    PalettenlaufStart() ' auf neu starten.... !aendern 10.11.2014
                                    tbxBarkodeStart.Text = ""

                                Else
                                    tbxBarkodeStart.Text = ""
                                    InfoProgrammNichtGefunden(APPSetting.StartProgrammNamePalettenlauf)
                                End If
                            Case False ' Barcode SetUp
                                If Not String.IsNullOrEmpty(Code) Then
                                    Dim SetError As Boolean = False
                                    ' Same lookup as in the single tab: first matching row before
                                    ' the last row, and the chosen path is also shown in
                                    ' lbl_AusgewaehltesProgramm.
                                    For iRow As Integer = 0 To dgvMessauftragListenPalettenlauf.RowCount - 2
                                        If dgvMessauftragListenPalettenlauf.Rows(iRow).Cells("Barcode_Liste").Value = Code Then
                                            ProgrammVerzeichnis = dgvMessauftragListenPalettenlauf.Rows(iRow).Cells("Pfad_Liste").Value & dgvMessauftragListenPalettenlauf.Rows(iRow).Cells("Programm_Liste").Value
                                            tbxBarkodeStart.Text = ""
                                            lbl_AusgewaehltesProgramm.Text = ProgrammVerzeichnis
                                            PPIn = iRow
                                            SetError = True
                                            StartRowSingleType = PPIn
                                            Exit For
                                        End If
                                    Next
                                    If SetError Then
                                        If dgvMessauftragListenPalettenlauf.Rows(PPIn).DefaultCellStyle.ForeColor = APPSetting.FarbeGesperrt Then
                                            InfoProgrammWurdeGesperrt()
                                            tbxBarkodeStart.Text = ""
                                            ' Focus returns to the barcode box, when that setting
                                            ' is on, so the next code can be scanned at once.
                                            If APPSetting.StartMitBarCodeActiv Then tbxBarkodeStart.Focus()
                                            Exit Sub
                                        End If
                                    End If
                                    If ProgrammVerzeichnis = "" Then ' Kein Zugewiesenes Programm für diesen Barcode gefunden?
                                        InfoProgrammFuerBarCodeNichtEingerichtet(tbxBarkodeStart.Text)
                                        tbxBarkodeStart.Text = ""
                                        Exit Sub
                                    Else
                                        With GesetzteParameterAmMessauftragStartPalettenlauf
                                            ' Start place and part count are read from the two
                                            ' text boxes before the program is selected;
                                            ' non-numeric text in tbx_AktuellerLauf makes CInt
                                            ' throw, and the catch then ends the method without a
                                            ' start.
                                            .StartPlatz = CInt(tbx_AktuellerLauf.Text)
                                            .AnzahlDerTeile = tbx_AnzahlDerTeile.Text
                                        End With

                                        Dim SuchErg0 As Boolean = ProgrammFuerPaletteAuswahl(ProgrammVerzeichnis, False)
                                        If Not SuchErg0 Then Exit Sub
                                    End If
                                    'Bildschirmanzeige bei PalettenlaufStart
                                    If APPSetting.BildBeiBCAnzeigen And APPSetting.AnzeigeDauerBarcodeStart >= 0 Then
                                        'frmBildanzeige- Bildschirmanzeige schreibt in den Fichtureblock in einer Variable in welcher Zeile gemessen wird...
                                        'Wird in Hier später ausgelesen (Befehlskette: Bildanzeige_start in FrmBildanzeige.vb // Aufgerufen aus MessungVorbereiten() in mdlFunktionenBerechnungen.vb)
                                        APPSetting.curAPP_WindowState = Me.WindowState 'Fensterposition vor Bildschirmanzeige merken
                                        ' As in the single tab, the picture form is opened for the
                                        ' matched row instead of starting the pallet run here.
                                        If Not dgvMessauftragListenPalettenlauf.Rows(PPIn).Cells("Programm_Liste").Value = "" Then
                                            intX = PPIn
                                            FrmBildanzeige.Dispose()
                                            FrmBildanzeige.Show()
                                        End If
                                    Else
                                        ' Without picture display the list and fixture grids are
                                        ' hidden, the program settings view is selected and the
                                        ' pallet run starts at once.
                                        dgvMessauftragListenPalettenlauf.Visible = False
                                        rbtAnsichtProgrammeinstellungen.Checked = True
                                        dgvFictureAssignment.Visible = False
                                        PalettenlaufStart() ' auf neu starten.... !aendern 10.11.2014

                                    End If
                                Else
                                    If Not String.IsNullOrEmpty(tbxBarkodeStart.Text) Then InfoProgrammFuerBarCodeNichtEingerichtet(tbxBarkodeStart.Text)
                                    tbxBarkodeStart.Text = ""
                                End If
                        End Select

                End Select
            End If
            ' MRNotFound is reset only on paths that reach this point, including when
            ' AlleProgrammeGeschlossen is False; early exits and exceptions leave it unchanged.
            MRNotFound = False

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Runs once after start-up: it stops its own timer, copies files, checks the configured
    ''' folders, then sizes, places and shows the main window from the saved settings.
    ''' </summary>
    Private Sub Starttimer_Tick(sender As Object, e As EventArgs) Handles TimerStarttimer.Tick
        Try
            TimerSetzen(TimerStarttimer, False) 'Stoppen
            CopyAllFiles()

            ' A missing local program folder turns the local-copy option off after a notice; the
            ' settings-folder check below works the same way.
            If APPSetting.MessungMitLokalerProgrammKopie Then
                If Not System.IO.Directory.Exists(APPSetting.ProgrammDefaultPath) Then
                    InfoPathDoesntExist(APPSetting.ProgrammDefaultPath, Lng.Einstellungen(34))
                    APPSetting.MessungMitLokalerProgrammKopie = False
                End If
            End If
            If APPSetting.APPEinstellungenPfadWaehlbar Then

                If Not System.IO.Directory.Exists(APPSetting.FolderAlleEinstellungen) Then
                    InfoPathDoesntExist(APPSetting.FolderAlleEinstellungen, Lng.Einstellungen(32))
                    APPSetting.APPEinstellungenPfadWaehlbar = False
                End If
            End If
            UserUndRechnerLesen()
            tbx_AnzahlDerTeile.Text = CStr(PartsCount())
            Me.TopMost = APPSetting.APPImmerVorne
            Me.Visible = True

            ' The stored state 0, 1 or 2 maps to Normal, Minimized or Maximized, and any other
            ' value falls back to Normal.
            Select Case APPSetting.APP_WindowState
                Case 0 'normal
                    Me.WindowState = FormWindowState.Normal
                Case 1 'Minimiert
                    Me.WindowState = FormWindowState.Minimized
                Case 2 'Maximiert
                    Me.WindowState = FormWindowState.Maximized
                Case Else
                    Me.WindowState = FormWindowState.Normal
            End Select

            Me.Refresh()

            'Focus nur wenn Kontrollkästchen Barcodefenster beim Start fokussieren aktliv ist
            If APPSetting.StartMitBarCodeActiv Then tbxBarkodeStart.Focus()
            ' MaxGroesse gives the available width and height; saved sizes above them are cut
            ' down, e.g. a saved width of 2500 with 1920 available gives 1920.
            Dim MoniMax As Integer = MaxGroesse("Breite")
            Dim BildHoehe As Integer = MaxGroesse("Hoehe")

            If MoniMax < APPSetting.APP_Width Then
                Me.Width = MoniMax
            Else
                Me.Width = APPSetting.APP_Width
            End If

            If BildHoehe < APPSetting.APP_Height Then
                Me.Height = BildHoehe
            Else
                Me.Height = APPSetting.APP_Height
            End If

            Select Case APPSetting.APP_WindowState
                Case 0 'normal

                Case 1 'Minimiert
                    ' A minimized window is placed at the origin, so a later restore does not land
                    ' at an old position.
                    APPSetting.APP_Left = 0
                    APPSetting.APP_Top = 0
                Case 2 'Maximiert

                Case Else

            End Select

            If APPSetting.APP_WindowState <> 1 Then
                ' A position is reset to 0 when less than 55 pixels of the window would remain on
                ' screen at the left, when Left exceeds the width, or when Top is negative or
                ' beyond the height. Example: with Width 800, a saved Left of -760 is below -745
                ' and becomes 0.
                If APPSetting.APP_Left < (0 - Me.Width + 55) Or APPSetting.APP_Left > MoniMax Then APPSetting.APP_Left = 0
                If APPSetting.APP_Top < 0 Or APPSetting.APP_Top > BildHoehe Then APPSetting.APP_Top = 0
            End If

            Me.Left = APPSetting.APP_Left
            Me.Top = APPSetting.APP_Top

            APPSetting.APP_Open = True
            ' The picture size is computed from the grid of the tab that is open at start.
            Select Case RegisterKarten.SelectedTab.Text   'Bildgröße setzen
                Case Lng.Registerkarten(1) 'Einzelmessung
                    BildGroesseBerechnen(dgvMessauftragEinzell)
                Case Lng.Registerkarten(2) 'Listenmessung
                    BildGroesseBerechnen(dgvMessauftragListen)
                Case Lng.Registerkarten(17) 'Palettenlauf
                    BildGroesseBerechnen(dgvMessauftragListenPalettenlauf)
            End Select
            GridBreiteHoeheSetzen()
            MyBase.Show()
            ' The state is applied again after Show by assigning the stored number directly, which
            ' works because FormWindowState has Normal 0, Minimized 1 and Maximized 2.
            Me.WindowState = APPSetting.APP_WindowState
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Toggles the release state of one clamping place: the cell picture, the ReleaseStatus entry
    ''' in ForTestReleasedList.ini and, with multi-pallet use, the Use flag of that place on the
    ''' pallet selected in DgvMultiPallet all get the inverse of MyMeasurePlace. Example:
    ''' MyMeasurePlace False gives the FreeForMeasure picture, writes True and returns True.
    ''' </summary>
    Private Function MarkUnMarkCell(Row As Integer, Col As Integer) As Boolean ' Mark and unMark Cell on clic
        ' The current method's name comes from the first stack frame and serves as the caption of
        ' the error message box.
        Dim MethodName As String = New System.Diagnostics.StackTrace().GetFrame(0).GetMethod().Name()
        Try
            Dim curMeasureStatus As Boolean = MyMeasurePlace(Row, Col)

            'Die Zelle den aktuellen Status entsprechend einfärben 
            Dim curFiguretoEdit As String
            curFiguretoEdit = If(curMeasureStatus = False, "FreeForMeasure", "BlockedForMeasure")

            'Schreibe in den Fichtureblock den Messstatus ! 

            SetPictureInFictureBox(Row, Col, curFiguretoEdit)

            ' curPlace serves both as the ini key and, minus 1, as a zero-based index into the
            ' place list, so it counts places from 1.
            IniWrite("ReleaseStatus", curPlace, Not curMeasureStatus, APPSetting.FolderAlleUserEinstellungen & "ForTestReleasedList.ini")

            ' When MultiPallet is Nothing, the null-conditional check yields Nothing, which If
            ' treats as False, so the pallet update is skipped.
            If MultiPallet?.Use Then
                MultiPallet.CurPallet = MultiPallet.Pallets(DgvMultiPallet.CurrentCell.RowIndex)
                If MultiPallet.CurPallet IsNot Nothing Then
                    MultiPallet.CurPallet.Place(curPlace - 1).Use = Not curMeasureStatus
                End If
            End If

            Return Not curMeasureStatus
        Catch ex As UnauthorizedAccessException
            ' An access error is shown in a message box owned by a temporary topmost form so it
            ' does not end up behind a topmost main window; Using disposes that form afterwards.
            Using frm As New Form()
            frm.TopMost = True  ' Stellt sicher, dass das Fenster oben angezeigt wird
            MessageBox.Show(frm, ex.Message, MethodName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Using
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        ' Both exception paths return True.
        Return True
    End Function

    ''' <summary>
    ''' Holding Ctrl on the pallet tab while the fixture grid is visible switches to multiple
    ''' selection with no start or end place yet (-1). The CTRLPresed check keeps the repeated
    ''' KeyDown events of a held key from resetting a selection already begun.
    ''' </summary>
    Private Sub RegisterKarten_KeyDown(sender As Object, e As KeyEventArgs) Handles RegisterKarten.KeyDown ' KeyTast => STRG => Drück
        Try
            If RegisterKarten.SelectedTab.Text.Equals(Lng.Registerkarten(17)) And Not PressMultiselection.CTRLPresed And dgvFictureAssignment.Visible And e.KeyCode = Keys.ControlKey Then
                PressMultiselection.CTRLPresed = True
                PressMultiselection.StartPos = -1
                PressMultiselection.EndPos = -1
            End If

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Releasing Ctrl under the same conditions ends multiple selection and discards the start and
    ''' end places.
    ''' </summary>
    Private Sub RegisterKarten_KeyUp(sender As Object, e As KeyEventArgs) Handles RegisterKarten.KeyUp ' KeyTast => STRG => Los
        Try
            If RegisterKarten.SelectedTab.Text.Equals(Lng.Registerkarten(17)) And PressMultiselection.CTRLPresed And dgvFictureAssignment.Visible And e.KeyCode = Keys.ControlKey Then
                PressMultiselection.CTRLPresed = False
                PressMultiselection.StartPos = -1 ' Zurück Setzen
                PressMultiselection.EndPos = -1
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub DgvFictureAssignment_CellMouseMove(sender As Object, e As DataGridViewCellMouseEventArgs) Handles dgvFictureAssignment.CellMouseMove
        Try
            ' When clamp numbers are not drawn inside the cells, the number of the place under the
            ' mouse is shown in the window title between asterisks instead.
            If APPSetting.ShowClampingNumber = False Then
                Dim DGV As DataGridView = CType(sender, DataGridView)

                ' Index -1 means a header cell, which has no place number.
                If e.RowIndex > -1 And e.ColumnIndex > -1 Then
                    DGV.SuspendLayout()
                    ' The number comes from MyMeasurePlaceNumber, so it follows the serpentine
                    ' counting and is 0 for a cell outside the configured grid size.
                    Dim TitleString As String = MyMeasurePlaceNumber(e.RowIndex, e.ColumnIndex).ToString
                    Text = NewTitle("                    **********     " & TitleString & "     **********                    ")
                    DGV.ResumeLayout()
                End If
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Undoes the title display of the mouse-move handler when the mouse leaves a data cell. It
    ''' also empties ProgrammVerzeichnis, the field the barcode start uses for the selected program
    ''' path.
    ''' </summary>
    Private Sub DgvFictureAssignment_CellMouseLeave(sender As Object, e As DataGridViewCellEventArgs) Handles dgvFictureAssignment.CellMouseLeave
        Try
            If APPSetting.ShowClampingNumber = False Then
                Dim dgv As DataGridView = CType(sender, DataGridView)
                If e.RowIndex > -1 And e.ColumnIndex > -1 Then
                    dgv.SuspendLayout()
                    ProgrammVerzeichnis = ""
                    Me.Text = NewTitle("")
                    dgv.ResumeLayout()
                End If
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Normalizes a number typed into the text box: commas become periods and all minus signs are
    ''' dropped, e.g. -1,5 becomes 1.5. The caret is then put at the end and the box gets the focus.
    ''' </summary>
    Private Sub TextDurchsuchen(tb As TextBox)
        Try

            ' Called from another thread, the method runs itself again through Invoke on the text
            ' box's UI thread and returns, because the text box may only be changed there.
            If tb.InvokeRequired Then
                tb.Invoke(Sub() Me.TextDurchsuchen(tb))
                Return
            End If
            Dim _tb As String = ""
            ' Mid counts from 1, so the loop runs from 1 to the text length.
            For i As Integer = 1 To tb.Text.Length
                Select Case Mid(tb.Text, i, 1)
                    Case ","
                        _tb &= "."
                    Case "-"
                    Case Else
                        _tb &= Mid(tb.Text, i, 1)
                End Select
            Next
            tb.Text = _tb
            If tb.TextLength > 0 Then tb.SelectionStart = _tb.Length
            tb.Focus()
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub


#End Region


End Class
