Imports System.IO
Imports Newtonsoft.Json
Imports CsUpdater

Partial Public Class FrmHaupt
    Inherits Form


    ''' <summary>
    ''' Prüft die Berechtigung. Das laden der Messliste
    ''' </summary>
    ''' <param name="canLoad">Kann ein Programm geladen werden</param>
    ''' <param name="e">Übergebenes MouseEvent</param>
    Private Sub LoadMRbyMouseClickPallet(ByVal canLoad As Boolean, ByVal e As DataGridViewCellMouseEventArgs)
        ' A left click only acts while no program is open (PP_Geöffnet False). With barcode start
        ' active, the click just moves focus to the scan field. Otherwise only column 1 loads, and
        ' only if canLoad is True and the row is not shown in the blocked colour.
        Try

            ' Cleared before the mouse button is checked, so a right click or a click while a
            ' program is open also resets it.
            MRManuelLoaded = False                                        ' Ganz wichtig zum Starten der Messabläufe
            If e.Button = MouseButtons.Left AndAlso PP_Geöffnet = False Then      ' ein Programm geöffnet ist. 
                ' The path lookup below indexes ProgrammPfad by GewaehlteZeile, not by this row
                ' index.
                PPIn = e.RowIndex 'aktuelle Zeilennummer in Programmvariable zwischenspeichern
                CloseForm(FrmContext)
                If APPSetting.StartMitBarCodeActiv Then                          ' ist >Programm mit Barcode starten< angehakt, dann Textfeld 'Barcode Scannen' anzeigen
                    tbxBarkodeStart.Focus()
                    MenueBarcodeFileReadingActivate.BackColor = Color.GreenYellow
                Else
                    ' Only column 1 is handled. Clicks on any other column end here without
                    ' effect.
                    Select Case e.ColumnIndex
                        Case 1                                    ' Tabelle dgvMessauftragListenPalettenlauf 
                            If canLoad = True Then                          ' Wenn Liste nicht gesperrt und ProgrammGeladen = Flase
                                dgvFictureAssignment.Visible = False
                                ' The blocked state is read only from the row's ForeColor. A row
                                ' keeps being treated as blocked as long as it carries
                                ' FarbeGesperrt.
                                If dgvMessauftragListenPalettenlauf.Rows(e.RowIndex).DefaultCellStyle.ForeColor <> APPSetting.FarbeGesperrt Then ' sowohl die Farbe des vorne als auch hinten zeigenden Feldes auf sperrfarbe 
                                    Dim Path As String = ProgrammPfad(GewaehlteZeile)
                                    If File.Exists(Path) Then
                                        StartArt = "Manual-Pallet"                   ' wird nur benötigt, wenn >Automatischer Wechsel zw. Einstellungsseite und Tabelle der Messung< angehakt ist. 
                                        rbtAnsichtProgrammeinstellungen.Checked = True
                                        ' A False result ends the method before any start.
                                        ' StartArt and the settings view have already been
                                        ' switched by this point.
                                        If ProgrammFuerPaletteAuswahl(Path, False) = False Then
                                            Exit Sub ' Programmname wird Groß- oder Kleingeschrieben
                                        End If

                                        ' With this setting on, the pallet run starts at once.
                                        ' Otherwise the grid is hidden and ShowPlayButton decides
                                        ' whether the play control appears for the operator to
                                        ' confirm.
                                        If APPSetting.BestaetigungBeiPPStartManuellOhneBestaetigungPalettenlauf Then
                                            StartPalletManual()
                                        Else
                                            butStartPalletRun.Visible = ShowPlayButton()
                                            dgvMessauftragListenPalettenlauf.Visible = False
                                        End If
                                    Else
                                        InfoProgrammNichtGefunden(Path)
                                    End If
                                Else
                                    InfoProgrammWurdeGesperrt()
                                End If
                            End If
                    End Select
                End If
            End If
        Catch ex As Exception
            ' Every failure is only logged with its stack trace; the caller gets no signal.
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' PicutreBox und dgvGridauflagen ein und Ausblenden. Dabei sind die Picturbox un dgv nicht gleichzeitig sichtbar.
    ''' Die Parentarray wird vergeben 
    ''' </summary>
    Private Function ShowFixstureView() As Boolean
        ' Returns True after the view switch and False only when an exception was logged.
        ' dgvFictureAssignment is always hidden before ShowFictureGrid runs, so whatever that call
        ' shows is decided afterwards.
        Try
            If rbtAnsichtProgrammeinstellungen.Enabled = True Then
                ' MultiPallet?.Use gives Nothing when MultiPallet is Nothing. Comparing Nothing
                ' with False is not True in VB, so the settings view is then not selected.
                If MultiPallet?.Use = False Then                                          'wenn der Reiter Programmeinstellungen angehackt ist 
                    rbtAnsichtProgrammeinstellungen.Checked = True
                End If
            End If

            '''''''''''''''''''''''''''''''' hier Picturbox und dgvGridauflagen ein und Ausblenden.

            dgvFictureAssignment.Visible = False

            ShowFictureGrid()

            ' The button's pallet tooltip is cleared on every successful call.
            ToolTipPallet.SetToolTip(butConfigPallet, Nothing)                                ' Tooltip von PCIfg löschen
            Return True
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' A single click loads a list only when double-click start is switched off. The double-click
    ''' handler is the mirror for the opposite setting, so exactly one of the two loads for any
    ''' value of ProgrammMitDoppelklickStarten.
    ''' </summary>
    Private Sub DgvMessauftragListen_CellMouseClick(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs) Handles dgvMessauftragListen.CellMouseClick
        Try
            ' RowIndex -1 is the header row and is ignored.
            If e.RowIndex < 0 Then Exit Sub                  'das ist bei Überschriften in DGV-Tabellen bei vB.net 2010 notwendig 
            CloseForm(FrmContext)                            ' soll Fehler verhindern, wenn das Kontextmenü Liste-Programm geöffnet ist. 
            If e.Button = MouseButtons.Left Then
                If APPSetting.StartMitBarCodeActiv Then                          ' ist >Programm mit Barcode starten< angehakt, dann Textfeld 'Barcode Scannen' anzeigen
                    tbxBarkodeStart.Focus()
                    MenueBarcodeFileReadingActivate.BackColor = Color.GreenYellow
                Else                                                              ' wenn die >Programme mit Doppelklick starten< deaktiviert ist und sowohl die Farbe des vorne als auch hinten zeigenden Feldes nicht auf Sperrfarbe
                    If APPSetting.ProgrammMitDoppelklickStarten = False Then
                        ' LoadList also returns True when it loaded nothing (program open, file
                        ' missing, column other than 1). Focus then moves to the multiple-run grid
                        ' in those cases as well.
                        If LoadList(e.ColumnIndex, e.RowIndex) Then ' wenn Liste geladen dann lade sie noch einmal und wechsle auf Mehrfachlauf
                            dgvMessauftragMehrfachlauf.Focus()
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub


    ''' <summary>
    ''' Same checks as the single-click handler, but it acts only when ProgrammMitDoppelklickStarten
    ''' is True.
    ''' </summary>
    Private Sub DgvMessauftragListen_CellMouseDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs) Handles dgvMessauftragListen.CellMouseDoubleClick
        Try
            If e.RowIndex < 0 Then Exit Sub
            CloseForm(FrmContext)                            ' soll Fehler verhindern, wenn das Kontextmenü Liste-Programm geöffnet ist. 
            If e.Button = MouseButtons.Left Then
                If APPSetting.StartMitBarCodeActiv Then                          ' ist >Programm mit Barcode starten< angehakt, dann Textfeld 'Barcode Scannen' anzeigen
                    tbxBarkodeStart.Focus()
                    MenueBarcodeFileReadingActivate.BackColor = Color.GreenYellow
                Else
                    If APPSetting.ProgrammMitDoppelklickStarten = True Then                       ' wenn >Programme mit Doppelklick starten< aktiviert ist
                        If LoadList(e.ColumnIndex, e.RowIndex) = True Then ' wenn Liste geladen dann lade sie noch einmal und wechsle auf Mehrfachlauf
                            dgvMessauftragMehrfachlauf.Focus()
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Returns False only for a blocked row or after an exception. The blocked check uses RowIndex,
    ''' while the file comes from ListenPfad(GewaehlteZeile). CellMouseDown fires before
    ''' CellMouseClick and CellMouseDoubleClick, so Grt_MessauftragListen_CellMouseDown has already
    ''' stored this row in GewaehlteZeile.
    ''' </summary>
    Private Function LoadList(ByVal ColumnIndex As Integer, ByVal RowIndex As Integer) As Boolean
        Try
            ' While a program is open, nothing is loaded and True is still returned.
            If PP_Geöffnet = False Then
                Select Case ColumnIndex
                    Case 1
                        If dgvMessauftragListen.Rows(RowIndex).DefaultCellStyle.ForeColor <> APPSetting.FarbeGesperrt Then
                            Dim ListenName As String = ListenPfad(GewaehlteZeile)
                            ' A missing list file is skipped silently and the method still returns
                            ' True.
                            If File.Exists(ListenPfad(GewaehlteZeile)) Then
                                Call mdlMehrfacherLauf.AblaufDateiOeffnen(ListenName)

                                ' Both radio buttons are set explicitly, and the list grid is
                                ' swapped for the multiple-run grid so only one of them is
                                ' visible.
                                rbt_AnsichtListe.Checked = True                         ' Ansichtsauswahl auf Mehrfachlauf zurücksetzen 
                                rbt_AnsichtListen.Checked = False
                                dgvMessauftragMehrfachlauf.Visible = True                                     'True
                                dgvMessauftragListen.Visible = False
                                SchowTitle()                                            'wieder sichtbar machen
                            End If
                        Else
                            InfoListeWurdeGesperrt()
                            Return False
                        End If
                    ' Column -1 is the row header. A click there only updates whether rows may be
                    ' deleted, from the current Freigabe.
                    Case -1
                        dgvMessauftragListen.AllowUserToDeleteRows = Freigabe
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

    ''' <summary>
    ''' Zur Anzeige der ToolTips, welcher nicht automatich generiert wird.
    ''' Diese muß aufgerufen sein in MultiUseFunctions.ShowFormatList und MultiUseFunctions.ShowFormatSimple
    ''' Nach einer Suche im Web fand ich das Thema https://www.cyberforum.ru/visual-basic-net/thread2121602.html
    ''' </summary>
    ''' <param name="sender">Objekt</param>
    ''' <param name="e">mouse move event arguments</param>
    Private Sub DgvMessauftragMehrfachlauf_CellMouseEnter(sender As Object, e As DataGridViewCellEventArgs) Handles dgvMessauftragMehrfachlauf.CellMouseEnter
        ' Tooltips are assigned each time the mouse enters a cell, so they follow the row's
        ' current colour. The header row (-1) and the last row are skipped.
        Try
            Dim grt As DataGridView = CType(sender, DataGridView)
            ' in der Überschrift und letzte Zeile True 
            If (e.RowIndex = -1 Or e.RowIndex = grt.RowCount - 1) Then Exit Sub

            'Freigabe_Mehrfach - Null-Berechtigung
            'ColCheck - Programm wird nicht geladen
            Dim NullDataGridviewCellRead As DataGridViewCell = grt.Rows(e.RowIndex).Cells("Freigabe_Mehrfach")

            ' The row's ForeColor is the only input. The same cell's ToolTipText is overwritten on
            ' every entry, so a changed colour shows up the next time the mouse enters.
            If grt.Rows(e.RowIndex).DefaultCellStyle.ForeColor = APPSetting.FarbeNichtMessen Then
                NullDataGridviewCellRead.ToolTipText = Lng.Context(17)       '"Will not be measured." Läuft nicht.
            Else
                NullDataGridviewCellRead.ToolTipText = Lng.Context(16)       '"Clear mark of read access for measured." Ist eine Mess-Markierung und kann gelöscht werden
            End If

            'für ColCheck True/False 
            grt.Rows(e.RowIndex).Cells("ColCheck").ToolTipText = Lng.Context(18)    '"Direction of load."      'Achtung dies muß bei Listenwechsel anders aussehen

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub Grt_MessauftragListen_CellMouseDown(sender As Object, e As DataGridViewCellMouseEventArgs) Handles dgvMessauftragListen.CellMouseDown

        Try
            If e.RowIndex <> -1 Then
                GewaehlteZeile = e.RowIndex
                Dim DGV As DataGridView = DirectCast(sender, DataGridView)
                DGV.AllowUserToDeleteRows = Freigabe

                Select Case e.Button
                    ' A left click does nothing here. Loading is handled by the click and
                    ' double-click handlers.
                    Case MouseButtons.Left
                    Case MouseButtons.Right
                        Select Case e.ColumnIndex > 0
                            Case True
                                If Freigabe Or APPSetting.EinstellungenPasswort = "" Then
                                    GestartetAus = "Barcode_Liste"
                                    ListeEintragEinrichten(sender, {e.RowIndex, e.ColumnIndex}, False)
                                Else
                                    InfoEinstellungenImGespaertenZustand()
                                End If
                            Case Else
                                If e.ColumnIndex = -1 Then
                                    PicWithRMClick = True
                                    Select Case e.ColumnIndex
                                        Case Else
                                            KeineSchaltflaechen = True
                                            Bildanzeigen(sender, e.RowIndex)
                                    End Select
                                End If
                        End Select
                End Select
            End If
            ChangeFirstCaption = False
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try

    End Sub

    ''' <summary>
    ''' Numbers the places of the fixture grid in a snake pattern, starting with 1 in the highest
    ''' row index. Each row runs in the opposite direction to the previous one. It returns 0 when
    ''' (Row, Col) is outside the grid or when an exception is logged.
    ''' </summary>
    Private Function MyMeasurePlaceNumber(Row As Integer, Col As Integer) As Integer
        Try

            Dim lfdnr As Integer = 0
            ' The value stored under the "RowCount" key sets how many times the outer loop runs,
            ' that is the count of values ReihenZaehler takes.
            Dim cAnzahlSpalten As Integer = IniRead("Settings", "RowCount", 1, APPSetting.FolderAlleUserEinstellungen & "ForTestReleasedList.ini")
            ' The value stored under the "ColumnCount" key sets how many places each pass of the
            ' inner loop counts, that is the range ZaehlerSpalte moves across.
            Dim rAnzahlZeilen As Integer = IniRead("Settings", "ColumnCount", 1, APPSetting.FolderAlleUserEinstellungen & "ForTestReleasedList.ini")


            Dim PlusMinus As String = "Plus"
            Dim ZaehlerSpalte As Integer = -1
            ' Example with 2 for the outer count and 3 for the inner. ReihenZaehler 1 runs
            ' forward: columns 0, 1, 2 get 1, 2, 3. ReihenZaehler 0 runs backward: columns 2, 1, 0
            ' get 4, 5, 6. So (1,0) gives 1 and (0,0) gives 6.
            For ReihenZaehler As Integer = cAnzahlSpalten - 1 To 0 Step -1
                For SpaltenZaehler As Integer = 0 To rAnzahlZeilen - 1
                    lfdnr = lfdnr + 1
                    With PlusMinus
                        ' The direction is held as the string "Plus" or "Minus". Each inner step
                        ' first moves ZaehlerSpalte one place in that direction and then tests for
                        ' a match.
                        If .CompareTo("Plus") = 0 Then
                            ZaehlerSpalte = ZaehlerSpalte + 1
                        ElseIf .CompareTo("Minus") = 0 Then
                            ZaehlerSpalte = ZaehlerSpalte - 1
                        End If
                    End With

                    ' The first match returns at once, so later places are never counted.
                    If Row = ReihenZaehler And Col = ZaehlerSpalte Then
                        Return lfdnr
                    End If


                Next
                ' After each row the direction flips. The counter is set one place outside the
                ' edge so that the first step of the next row lands on the edge column: -1 for
                ' forward, the inner count for backward.
                With PlusMinus
                    If .CompareTo("Plus") = 0 Then
                        PlusMinus = "Minus"
                        ZaehlerSpalte = rAnzahlZeilen
                    ElseIf .CompareTo("Minus") = 0 Then
                        PlusMinus = "Plus"
                        ZaehlerSpalte = -1
                    End If
                End With
            Next
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        Return 0
    End Function

    Private Sub SetTimerBarcodeActiviertFalse()
        Try
            ' The timer and Pic belong to the UI thread, so calls from other threads are
            ' marshalled there.
            If Me.InvokeRequired Then
                Me.Invoke(Sub()
                              TimerBarcodeActiviert.Stop()
                              Pic = 0
                          End Sub)
            Else
                TimerBarcodeActiviert.Stop()
                Pic = 0
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try

    End Sub

#Region "Zufälliges Programm von Liste"
    ''' <summary>
    ''' Toggles the pallet pause flag. The image and label then show what the next click will do:
    ''' while paused they show "continue", while running "stop".
    ''' </summary>
    Private Sub ButPause_Click(sender As Object, e As EventArgs) Handles butPause.Click
        Try
            Dim but = CType(sender, Button)
            ' Passing Nothing hides the tooltip so it does not stay up after the click.
            myToolTip.Show(Nothing, but)                                                     ' löscht den ToolTip - z. B. nach click 
            APPSetting.MessungImPalettenlaufAngehalten = Not APPSetting.MessungImPalettenlaufAngehalten

            Select Case APPSetting.MessungImPalettenlaufAngehalten                                ' fertig messen steht an   butPause_MouseLeave  
                Case True
                    but.BackgroundImage = My.Resources.Weiter
                    LblPause.Text = Lng.Registerkarten(55)      'Weiter
                Case False
                    but.BackgroundImage = My.Resources.Anhalten
                    LblPause.Text = Lng.Registerkarten(54)      'Anhalten
            End Select
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub
    ''' <summary>
    ''' The hover text is chosen from the current pause state. It is placed 20 pixels left of the
    ''' button and just below it.
    ''' </summary>
    Private Sub ButPause_MouseHover(sender As Object, e As EventArgs) Handles butPause.MouseHover
        Try
            Dim but = CType(sender, Button)
            myToolTip.Show(Nothing, but)                                                     ' löscht den ToolTip - kann weg, da sonst ToolTip Kopf aufgrund überflüssig wirkt
            Select Case APPSetting.MessungImPalettenlaufAngehalten
                Case True
                    myToolTip.Show(Lng.Registerkarten(43), but, -20, but.Height + 5)  ' x und y Verschiebung des ToolTips um die Höhe der Schaltfläche
                Case False                                                                      '                    ' messen steht an
                    myToolTip.Show(Lng.Registerkarten(44), but, -20, but.Height + 5)
            End Select
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Hides the tooltip as soon as the mouse leaves the button.
    ''' </summary>
    Private Sub ButPause_MouseLeave(sender As Object, e As EventArgs) Handles butPause.MouseLeave
        Try
            Dim but = CType(sender, Button)
            myToolTip.Show(Nothing, but)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub
#End Region

    Private Sub BCProgrammStart_Tick(sender As Object, e As EventArgs) Handles TimerBCProgrammStart.Tick
        Try
            If Me.InvokeRequired Then
                Me.Invoke(Sub()
                              ' The timer is stopped before the start, so each timer run
                              ' triggers at most one program start.
                              TimerBCProgrammStart.Stop()
                              ProgramStartViaBarcode()
                          End Sub)
            Else
                TimerBCProgrammStart.Stop()
                ProgramStartViaBarcode()
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Starten des PCD nach einscannen des Barcodes.
    ''' Dazu gehört das vorherige prüfen des Programmbestandes. 
    ''' </summary>
    Private Sub ProgramStartViaBarcode()
        ' Refuses to run while any program is still open. It then runs the configured add-ons and
        ' dispatches on the selected tab: single run, list run or pallet run. Each branch looks up
        ' the scanned barcode, refuses blocked rows and then starts or prepares the run. The scan
        ' field is cleared on most paths so the next scan starts empty.
        Try
            ' This early exit is the only one that resets MRNotFound. The other Exit Sub paths
            ' below return before the reset at the end.
            If AlleProgrammeGeschlossen() = False Then
                MRNotFound = False
                Exit Sub
            End If
            ' Cleared here so that an empty ProgrammVerzeichnis after the row search means no row
            ' matched the barcode.
            ProgrammVerzeichnis = ""
            StartArt = "Barcode Reader"

            'die ProgrammVerzeichnis1 ist nur ein Zeiger darauf, ob mit Barcode gestartet wurde. 
            '(ProgrammVerzeichnis auf leer und StartArt auf BarcodeReader gesetzt
            AddOnIsRunning = True
            ' A False result clears the scan and stops the method, so no tab branch runs. With
            ' DebugMode on, the result is also logged.
            Dim RunAddOnsTextBox As Boolean = RunAddOns(APPSetting.UseAddOns.UseAddOnAfterReceivedDataFromBarCodeReaderForTextBox.Use, APPSetting.UseAddOns.UseAddOnAfterReceivedDataFromBarCodeReaderForTextBox.ListOfUsedMethod, Lng.KommentareFuerMSGBOX(97), "After received data from barcode reader for the text box")
            AddOnIsRunning = False

            If RunAddOnsTextBox = False Then
                tbxBarkodeStart.Text = ""
                If DebugMode Then
                    WriteLogFile($"AddOn <After received data from barcode> returns = {RunAddOnsTextBox}", "ProgramStartViaBarcode")
                End If
                Exit Sub
            End If

            ' The tab is identified by its caption, so the captions must equal the
            ' Lng.Registerkarten texts. A tab with any other caption falls through and only
            ' MRNotFound is reset.
            Select Case RegisterKarten.SelectedTab.Text
                Case Lng.Registerkarten(1)
                    Dim PresentBarcode As String
                    With dgvMessauftragEinzell
                        ' Every row gets the default background, and every row that is not blocked
                        ' gets the free colour. Blocked rows keep FarbeGesperrt, which the blocked
                        ' check after the search relies on.
                        For rowNumber As Integer = 0 To .RowCount - 1
                            .Rows(rowNumber).DefaultCellStyle.BackColor = Color.FromArgb(31, 56, 63)
                            If .Rows(rowNumber).DefaultCellStyle.ForeColor <> APPSetting.FarbeGesperrt Then .Rows(rowNumber).DefaultCellStyle.ForeColor = APPSetting.FarbeFrei
                        Next
                        'In BC steht das eigentliche Einzellppprogramm und nicht der Pfad. 
                        PresentBarcode = MyStartBarcodeString(tbxBarkodeStart.Text) '->>>>>>>>>>>>>>>>>>  Ergebnis als string!

                        ' This setting wins over the barcode lookup. The scanned value is
                        ' discarded and the fixed single-run program is started if its file
                        ' exists.
                        If APPSetting.NachEinscannenImmerEinProgrammStartenEinfachlauf Then                      'Immer ein Programm starten und int. PP auf 0
                            If File.Exists(APPSetting.StartProgrammNameEinfachlauf) = True Then
                                APPSetting.WirdGemessen = True
                                tbxBarkodeStart.Text = "" 'Löschen des eingescannten Textes 
                                ProgrammVerzeichnis = APPSetting.StartProgrammNameEinfachlauf
                                APPSetting.curAPP_WindowState = WindowState
                                MessungVorbereiten()
                            Else
                                tbxBarkodeStart.Text = "" 'Löschen des eingescannten Textes 
                                Call InfoProgrammNichtGefunden(APPSetting.StartProgrammNameEinfachlauf)
                            End If
                        ElseIf String.IsNullOrEmpty(PresentBarcode) = False Then
                            Dim IsBarcodeFound As Boolean = False
                            ' The search stops before the last row. The first row whose barcode
                            ' matches wins, so a duplicate barcode always picks the topmost row.
                            For myDGVrowPlace As Integer = 0 To .RowCount - 2
                                If .Rows(myDGVrowPlace).Cells("Barcode_Einzell").Value = PresentBarcode Then
                                    ' Folder and file name are joined with no separator added, so
                                    ' the Pfad_Einzell value must already end with one.
                                    ProgrammVerzeichnis = .Rows(myDGVrowPlace).Cells("Pfad_Einzell").Value & .Rows(myDGVrowPlace).Cells("Programm_Einzell").Value
                                    tbxBarkodeStart.Text = ""
                                    PPIn = myDGVrowPlace
                                    IsBarcodeFound = True
                                    StartRowSingleType = PPIn
                                    Exit For
                                End If
                            Next
                            If IsBarcodeFound Then
                                ' The match is refused when the row carries the blocked colour.
                                ' The scan has already been cleared at this point.
                                If .Rows(PPIn).DefaultCellStyle.ForeColor = APPSetting.FarbeGesperrt Then
                                    InfoProgrammWurdeGesperrt()
                                    tbxBarkodeStart.Text = ""
                                    Exit Sub
                                End If
                            End If
                            ' On a miss the scan field still holds the scanned text, because it is
                            ' only cleared on a match. That text is passed to the message before
                            ' it is cleared.
                            If ProgrammVerzeichnis = "" Then
                                InfoProgrammFuerBarCodeNichtEingerichtet(tbxBarkodeStart.Text)
                                tbxBarkodeStart.Text = "" 'Löschen des eingescannten Textes 
                                Exit Sub
                            End If
                            ' Bild bei Barcodeleser anzeigen
                            If APPSetting.BildBeiBCAnzeigen And APPSetting.AnzeigeDauerBarcodeStart >= 0 Then      ' Bild bei Barcodeleser anzeigen
                                ' With a picture to show, this branch ends without calling
                                ' MessungVorbereiten. The direct start happens only in the Else
                                ' branch.
                                APPSetting.curAPP_WindowState = WindowState                                        ' vorhandene Fenstergröße ablegen
                                If Not .Rows(PPIn).Cells("Programm_Einzell").Value = "" Then                       ' ist benötigt.
                                    intX = PPIn                                                                    ' ist für FrmBildanzeige wichtig 
                                    ' The VB default instance creates a new form on its next
                                    ' access after Dispose, so Show opens a fresh FrmBildanzeige
                                    ' that reads the current intX.
                                    FrmBildanzeige.Dispose()                                                           ' neu hinzugefügt, da beim mehrfachlauf die Anzeige nicht richtig ist.
                                    FrmBildanzeige.Show()                                                     ' anzeigen
                                End If
                            Else
                                APPSetting.WirdGemessen = True
                                MessungVorbereiten()
                            End If
                        Else

                            ' An empty scan clears the field without a message.
                            If Not String.IsNullOrEmpty(tbxBarkodeStart.Text) Then
                                Call InfoProgrammFuerBarCodeNichtEingerichtet(tbxBarkodeStart.Text)
                            End If
                            tbxBarkodeStart.Text = "" 'Löschen des eingescannten Textes 
                        End If
                    End With


                Case Lng.Registerkarten(2)
                    ' Acts only in the lists view with a non-empty scan; any other case just
                    ' clears the field. In this branch the scan text is left in place after a list
                    ' is loaded.
                    If rbt_AnsichtListen.Checked And tbxBarkodeStart.Text <> "" Then
                        If ListeBoxWirdResetet = False Then
                            If MitBCListeWurdeGeladen() = True Then ' einlesen der Liste per Barcode 
                                ' A measurement is started only when the loaded list has more than
                                ' one grid row and the confirmation setting is False.
                                If dgvMessauftragMehrfachlauf.RowCount > 1 Then
                                    If APPSetting.BestaetigungBeiPPStartMitBCOhneBestaetigungMehrfachlauf = False Then ' Bestätigung ist gewollt
                                        MehrfachlaufMessungStart()
                                    End If
                                End If

                            End If
                        End If
                    Else
                        tbxBarkodeStart.Text = ""
                    End If


                Case Lng.Registerkarten(17)
                    Dim PresentBarcode As String
                    PresentBarcode = MyStartBarcodeString(tbxBarkodeStart.Text) '->>>>>>>>>>>>>>>>>>  Ergebnis als string!
                    ' The configured StartProgrammNamePalettenlauf is checked, selected as the
                    ' pallet routine and run; the scanned value is discarded.
                    If APPSetting.NachEinscannenImmerEinProgrammStartenPalettenlauf Then                      'Immer ein Programm starten und int. PP auf 0

                        If File.Exists(APPSetting.StartProgrammNamePalettenlauf) = True Then
                            ProgrammVerzeichnis = APPSetting.StartProgrammNamePalettenlauf                        '-->> Palettenlauf 
                            If ProgrammFuerPaletteAuswahl(ProgrammVerzeichnis, False) = False Then Exit Sub
                            dgvMessauftragListenPalettenlauf.Visible = False
                            rbtAnsichtProgrammeinstellungen.Checked = True
                            dgvFictureAssignment.Visible = False
                            PalettenlaufStart()
                            tbxBarkodeStart.Text = "" 'Löschen des eingescannten Textes 
                        Else
                            tbxBarkodeStart.Text = "" 'Löschen des eingescannten Textes 
                            Call InfoProgrammNichtGefunden(APPSetting.StartProgrammNamePalettenlauf)
                        End If

                    ElseIf String.IsNullOrEmpty(PresentBarcode) = False Then
                        Dim IsBarcodeFound As Boolean = False
                        ' Same search rule as the single-run tab: the last row is excluded and the
                        ' first match wins. The path is built from Pfad_Liste and Programm_Liste.
                        For myDGVrowPlace As Integer = 0 To dgvMessauftragListenPalettenlauf.RowCount - 2
                            If dgvMessauftragListenPalettenlauf.Rows(myDGVrowPlace).Cells("Barcode_Liste").Value = PresentBarcode Then
                                ProgrammVerzeichnis = dgvMessauftragListenPalettenlauf.Rows(myDGVrowPlace).Cells("Pfad_Liste").Value & dgvMessauftragListenPalettenlauf.Rows(myDGVrowPlace).Cells("Programm_Liste").Value
                                tbxBarkodeStart.Text = ""
                                lbl_AusgewaehltesProgramm.Text = ProgrammVerzeichnis
                                PPIn = myDGVrowPlace
                                IsBarcodeFound = True
                                StartRowSingleType = PPIn
                                Exit For
                            End If
                        Next
                        If IsBarcodeFound Then
                            ' A blocked row is refused. When barcode start is active, focus goes
                            ' back to the scan field for the next scan.
                            If dgvMessauftragListenPalettenlauf.Rows(PPIn).DefaultCellStyle.ForeColor = APPSetting.FarbeGesperrt Then
                                InfoProgrammWurdeGesperrt()
                                tbxBarkodeStart.Text = ""
                                If APPSetting.StartMitBarCodeActiv Then
                                    tbxBarkodeStart.Focus()                                                   ' umschalten der markierung auf das Textfeld 
                                End If
                                Exit Sub
                            End If
                        End If
                        If ProgrammVerzeichnis = "" Then
                            InfoProgrammFuerBarCodeNichtEingerichtet(tbxBarkodeStart.Text)
                            tbxBarkodeStart.Text = "" 'Löschen des eingescannten Textes 
                            Exit Sub
                        End If
                        ' Checked only after a program has been found, with just that one path. On
                        ' abort the probe validation shows its own message and only the scan is
                        ' cleared.
                        If ProbeValidation.AbortIfCalibrationRequired(New List(Of String) From {ProgrammVerzeichnis}) Then
                            ' Message is shown by probe validation.
                            tbxBarkodeStart.Text = ""
                            Exit Sub
                        End If

                        With GesetzteParameterAmMessauftragStartPalettenlauf                                     ' Programmparameter wenn Barcode erkannt 
                            ' Both values are read from the form before ProgrammFuerPaletteAuswahl
                            ' runs. A CInt failure jumps to the Catch, so nothing is started.
                            .StartPlatz = CInt(tbx_AktuellerLauf.Text)                                           ' Anzahl Durchläufe 
                            .AnzahlDerTeile = CInt(tbx_AnzahlDerTeile.Text)                                          ' anzahl der Bilder gleich Anzahl der Teile

                        End With
                        If ProgrammFuerPaletteAuswahl(ProgrammVerzeichnis, False) = False Then Exit Sub          ' Gesetzt Abarbeitung

                        ' Bild bei Barcodeleser anzeigen
                        If APPSetting.BildBeiBCAnzeigen And APPSetting.AnzeigeDauerBarcodeStart >= 0 Then      ' Bild bei Barcodeleser anzeigen
                            APPSetting.curAPP_WindowState = WindowState                                        ' vorhandene Fenstergröße ablegen
                            If Not dgvMessauftragListenPalettenlauf.Rows(PPIn).Cells("Programm_Liste").Value = "" Then                       ' ist benötigt.
                                intX = PPIn                                                                    ' ist für FrmBildanzeige wichtig 
                                FrmBildanzeige.Dispose()                                                           ' neu hinzugefügt, da beim mehrfachlauf die Anzeige nicht richtig ist.
                                FrmBildanzeige.Show()                                                     ' anzeigen
                            End If
                        Else
                            ' The direct start hides both grids and switches to the settings view
                            ' before PalettenlaufStart, the same steps as the "always start"
                            ' branch.
                            dgvMessauftragListenPalettenlauf.Visible = False
                            rbtAnsichtProgrammeinstellungen.Checked = True
                            dgvFictureAssignment.Visible = False
                            PalettenlaufStart()
                        End If
                    Else
                        ' As in the single-run tab, an empty scan clears the field without a
                        ' message.
                        If Not String.IsNullOrEmpty(tbxBarkodeStart.Text) Then
                            Call InfoProgrammFuerBarCodeNichtEingerichtet(tbxBarkodeStart.Text)
                        End If
                        tbxBarkodeStart.Text = ""                                                       'Löschen des eingescannten Textes 
                    End If

            End Select
            ' Reached after every tab branch that does not leave early, including the case of an
            ' unknown tab caption.
            MRNotFound = False                                                               'Reset des Flags nachdem der Barcode ausgewertet wurde 


        Catch ex As Exception
            ' Any exception in the start sequence is logged only, and the scan text may remain in
            ' the field.
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

End Class
