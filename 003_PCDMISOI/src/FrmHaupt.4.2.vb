' Handles the main window's menu actions (read-me, licence, about, manual, language switch,
' close), turns a scanned barcode into a start string for the program search, reacts to the
' barcode timers, and starts a pallet run. A barcode goes through MyStartBarcodeString to
' StartstringErmitteln, which cuts it into sections using the shared BarcodeSplitParameter, stores
' one value per variable in its VariablenWert array and joins the sections in variable-number
' order. A pallet run goes from the start button through PalettenprogrammStart, which stores the
' start place and part count and clears the run grids, to PalettenlaufStart. PalettenlaufStart
' checks the pallet layout and probe calibration, attaches to the measurement application over COM
' and sets the run flags on APPSetting and the form. It then calls PalettenprogrammStarten and
' either starts TimerMessAblaufStart or ends the run at once. Most handlers catch their own
' exceptions and pass only the stack trace to an error writer.
Imports PCDLRN
Imports System.Runtime.InteropServices
Imports System.IO
Imports Newtonsoft
Imports PCDMIS_OI.ClsOffsets
Imports System.Reflection
Imports PCDMIS_OI.ClsIniFile
Imports Engine_PCDLRN
Imports System.Runtime.InteropServices.Marshal
Imports PCDMIS_OI.mdlDebugging
Imports System.Diagnostics
Imports System.Windows.Forms.VisualStyles.VisualStyleElement

Partial Public Class FrmHaupt
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs before the menu opens and enables MnuChanges only if the language's text file exists,
    ''' so the click handler below rarely finds the file missing. Because the language is
    ''' upper-cased first, "German", "german" and "Deutsch" all select the German file.
    ''' </summary>
    Private Sub InfoMenu_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles InfoMenu.MouseDown
        Try
            Dim filename As String = Nothing
            Dim filepath As String
            'Is the Language German or English?
            Select Case Lng.CurLanguage.ToUpper
                Case "GERMAN", "DEUTSCH"
                    filename = "LiesMich.txt"
                Case Else
                    filename = "ReadMe.txt"
            End Select

            ' With the German language this gives the program folder plus .Docs\LiesMich.txt; any
            ' other language gives .Docs\ReadMe.txt.
            filepath = Path.Combine(System.Windows.Forms.Application.StartupPath, ".Docs", filename)
            'Disable menu item if missing
            MnuChanges.Enabled = File.Exists(filepath)
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True)
        End Try

    End Sub

    ''' <summary>
    ''' Calls AllLicenseInformations with a Nothing argument and stores the result in the form field
    ''' MSGBOXCommentsApplicationInformations. It then hands that record to
    ''' License.ShowLicenseInformations.
    ''' </summary>
    Private Sub LizenzinToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles LizenzinfoMenu.Click

        Try

            Dim lic As New Engine_PCDLRN.License
            Dim mSGBoxComments_ApplicationInformations As Engine_PCDLRN.License.MSGBoxComments_ApplicationInformations = Nothing
            MSGBOXCommentsApplicationInformations = AllLicenseInformations(mSGBoxComments_ApplicationInformations)
            lic.ShowLicenseInformations(MSGBOXCommentsApplicationInformations)
            ' Makes the main form visible again once the licence display call has returned.
            Me.Show()

        Catch ex As Exception

            ' This handler logs through the three-argument WriteError, while the read-me handlers
            ' use Mdl_ErrorLog.WriteError with two arguments.
            WriteError(ex.StackTrace, True, False)

        End Try

    End Sub

    ''' <summary>
    ''' Has no Try block, so anything OpenManual throws is left to the form's default exception
    ''' handling.
    ''' </summary>
    Private Sub MnuManual_Click(sender As Object, e As EventArgs) Handles MnuManual.Click
        OpenManual()
    End Sub

    ''' <summary>
    ''' Builds the same information record as the licence menu but passes it to
    ''' ShowApplicationInfos. Both handlers overwrite the shared field, so it always holds the
    ''' record from the handler that ran last.
    ''' </summary>
    Private Sub MnuAbout_Click(sender As Object, e As EventArgs) Handles MnuAbout.Click

        Try

            Dim lic As New Engine_PCDLRN.License
            Dim mSGBoxComments_ApplicationInformations As Engine_PCDLRN.License.MSGBoxComments_ApplicationInformations = Nothing
            MSGBOXCommentsApplicationInformations = AllLicenseInformations(mSGBoxComments_ApplicationInformations)
            lic.ShowApplicationInfos(MSGBOXCommentsApplicationInformations)
            ' As in the licence handler, the form is shown again only after ShowApplicationInfos
            ' has returned.
            Me.Show()

        Catch ex As Exception

            WriteError(ex.StackTrace, True, False)

        End Try

    End Sub

    ''' <summary>
    ''' Picks the file by the same language rule as InfoMenu_MouseDown and checks again that it
    ''' exists, since the file can vanish between opening the menu and clicking. Dispose only frees
    ''' the Process object; the program that opened the file keeps running.
    ''' </summary>
    Private Sub MnuChanges_Click(sender As Object, e As EventArgs) Handles MnuChanges.Click
        Try
            Dim filename As String = Nothing
            Dim filepath As String
            'Is the Language German or English?
            Select Case Lng.CurLanguage.ToUpper
                Case "GERMAN", "DEUTSCH"
                    filename = "LiesMich.txt"
                Case Else
                    filename = "ReadMe.txt"
            End Select

            filepath = Path.Combine(System.Windows.Forms.Application.StartupPath, ".Docs", filename)
            If File.Exists(filepath) Then
                Process.Start(filepath).Dispose()
            End If
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True)
        End Try
    End Sub

    ''' <summary>
    ''' The timer switches itself off before doing any work, so each enabling gives exactly one
    ''' PPHinzufuegen call. The Boolean result is not used.
    ''' </summary>
    Private Sub PPAuswahl_Tick(sender As Object, e As EventArgs) Handles PPAuswahl.Tick

        Try
            PPAuswahl.Enabled = False

            Dim result As Boolean = PPHinzufuegen()

        Catch ex As Exception

            Mdl_ErrorLog.WriteError(ex.StackTrace, True)
        End Try


    End Sub

    ''' <summary>
    ''' The item is disabled before CloseRoutine runs, so a second click cannot start the close
    ''' routine again while the first is still running. The result of CloseRoutine is not used.
    ''' </summary>
    Private Sub ProgrammSchließenMenu_Click(sender As Object, e As EventArgs) Handles ProgrammSchließenMenu.Click
        Try
            ProgrammSchließenMenu.Enabled = False

            Dim result As Boolean = CloseRoutine()

        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True)
        End Try
    End Sub

    ' Sprache Wechseln
    Private Sub ChangeLanguage(sender As Object, e As EventArgs)

        ' deklaration der Veriable
        Dim selectedToolStripMenuItem As ToolStripMenuItem
        ' Stays Nothing when the sender matches none of the six language items, and Nothing is
        ' then passed to LoadLanguage. A sender that is not a ToolStripMenuItem makes the CType
        ' throw, and the Catch below handles it.
        Dim myLanguageTag As String = Nothing

        Try
            ' Cast the Sender of the Event to its real type  
            selectedToolStripMenuItem = CType(sender, ToolStripMenuItem)

            ' Select the Language Tag
            Select Case True
                ' Select Case True with Is compares object references, so only these exact menu
                ' item instances match. The tag is always the English language name, whatever text
                ' the menu shows.
                Case selectedToolStripMenuItem Is MenuDeutsch
                    ' German
                    myLanguageTag = "German"
                Case selectedToolStripMenuItem Is MenuEnglisch
                    ' English - United States
                    myLanguageTag = "English"
                Case selectedToolStripMenuItem Is MenuPolnisch
                    '  Polish (Poland)
                    myLanguageTag = "Polish"
                Case selectedToolStripMenuItem Is MenuSpanisch
                    '  Spanish
                    myLanguageTag = "Spanish"
                Case selectedToolStripMenuItem Is MenuFranzoesisch
                    '  French
                    myLanguageTag = "French"
                Case selectedToolStripMenuItem Is MenuNiederlaendisch
                    '  Dutch (Netherlands)
                    myLanguageTag = "Dutch"
            End Select

            ' Call the Sub for loading the resources
            LoadLanguage(myLanguageTag)

            ' pruefen ob Updater initiiert worden ist
            If Not updater Is Nothing Then

                ' Abfrage ob eine Aktuallisierung verfuegbar ist!
                If updater.UpdateAvailable Then

                    ' umwandeln und nur die Versionsnummer aus dem Downloadstring Extrahieren eigentlich wird die Vs. nummer aus dem Updater Extrahiert
                    Dim downloadversi As String = updater.DownloadVersion.ToString.Substring(updater.DownloadVersion.ToString.IndexOf(".") + 1)

                    ' aktuallisieren der Versionsnummer im LbUpdate
                    LbUpdate.Text = LbUpdate.Text.Replace("{0}", downloadversi)

                End If
            End If

            ' Pfadangabe Programm Teile ermitteln
            ProgrammPfadBestandsteileErmitteln()


        Catch ex As Exception
            ' Errors from the cast, LoadLanguage, the updater and the path lookup all end here,
            ' and steps after the failing one are skipped.
            WriteError(ex.StackTrace, True, False)
        End Try

    End Sub

    ''' <summary>
    ''' Cuts the barcode into sections by position or by separator, as set in
    ''' BarcodeSplitParameter.MusterType. It writes one section per variable into VariablenWert and
    ''' returns those sections joined in the order of their variable numbers 1, 2, 3 and so on. Any
    ''' exception, such as a non-numeric start, length or variable number, makes it return an empty
    ''' string.
    ''' </summary>
    Private Function StartstringErmitteln(ByVal BarcodeString As String) As String
        Try
            Dim NeuerString As String = ""
            Dim VariablenZaehler As Integer = 0
            ' This is a String that starts as "0". The additions below convert it to a number and
            ' back, so it always holds the last variable number appended to the start string.
            Dim AuswanlVariable As String = 0
            Dim Versatzkodes() As String = {}
            Dim Versatz As String


            With BarcodeSplitParameter
                If DebugMode Then WriteLogFile($"Calculate StartCode from input = {BarcodeString}", NameOf(StartstringErmitteln))
                Select Case .MusterType
                    Case MusterTypes.NachLaenge 'Versatzbestimmung nach Zeichenlänge
                        If DebugMode Then WriteLogFile($"Get StartCode by length = { .VariablenIDs.Length}", NameOf(StartstringErmitteln))
                        For counter As Integer = 0 To .VariablenIDs.Length - 1
                            If Not String.IsNullOrEmpty(.AbschnittsLaenge(counter)) Then
                                If Not String.IsNullOrEmpty(.AbschnittStart(counter)) Then
                                    Versatz = ""
                                    ' This test compares the digit count of the start text with
                                    ' the barcode length, not the start value itself. So for a
                                    ' start under ten and a non-empty barcode, the Mid branch is
                                    ' the one taken.
                                    If .AbschnittStart(counter).ToString.Length <= BarcodeString.ToString.Length And .AbschnittStart(counter).ToString.Length + .AbschnittStart(counter).ToString.Length - 1 <= BarcodeString.ToString.Length Then
                                        ' Mid is 1-based and cuts a too-long request short. With
                                        ' the barcode "AB12345", start "3" and length "4" it gives
                                        ' "1234"; with length "10" it gives "12345". A start
                                        ' beyond the end gives "".
                                        Versatz = Mid(BarcodeString, CInt(.AbschnittStart(counter)), CInt(.AbschnittsLaenge(counter)))
                                    Else
                                        Select Case True
                                            ' A start beyond the barcode gives an empty section. A
                                            ' start inside the barcode whose length runs past the
                                            ' end takes the rest: for a barcode of 7 characters
                                            ' and start 5, that is 7 - 5 + 1 = 3 characters. A
                                            ' start equal to the barcode length matches neither
                                            ' case, so Versatz stays "".
                                            Case CDbl(.AbschnittStart(counter)) > BarcodeString.ToString.Length
                                                Versatz = ""
                                            Case CDbl(.AbschnittStart(counter)) < BarcodeString.ToString.Length And CInt(.AbschnittStart(counter)) + CInt(.AbschnittsLaenge(counter)) > BarcodeString.ToString.Length
                                                Versatz = (Mid(BarcodeString, CInt(.AbschnittStart(counter)), CInt(BarcodeString.ToString.Length - CDbl(.AbschnittStart(counter)) + 1)))
                                        End Select
                                    End If

                                    ' The array only grows to the current index. Sections with no
                                    ' start or no length stay Nothing, and if no section is
                                    ' defined at all Versatzkodes itself stays empty.
                                    ReDim Preserve Versatzkodes(counter)

                                    Versatzkodes(counter) = Versatz
                                End If
                            End If
                        Next

                    Case MusterTypes.NachTrennzeichen 'Versatzbestimmung nach Trennzeichen
                        ' Split always returns at least one element. With the barcode "A-12-X" and
                        ' the separator "-" the array is sized to 3 and then replaced by
                        ' {"A","12","X"}. With no separator in the barcode, the whole barcode
                        ' becomes the only section.
                        ReDim Versatzkodes(Split(BarcodeString, .TrennString).Length - 1)
                        If DebugMode Then WriteLogFile($"Get StartCode by character = {CStr(.TrennString)}", NameOf(StartstringErmitteln))
                        Select Case Versatzkodes.Length
                            Case 1
                                ReDim Preserve Versatzkodes(0)
                                Versatzkodes(0) = BarcodeString
                            Case Else
                                Versatzkodes = Split(BarcodeString, .TrennString)
                        End Select
                End Select

                ' VariablenWert is sized by VariablenAnzahl, but the loop below writes up to index
                ' VariablenIDs.Length - 1, so VariablenAnzahl must be at least the number of
                ' variable IDs. A count of 0 gives an empty array.
                ReDim .VariablenWert(.VariablenAnzahl - 1)

                Dim VariablenIndex As Integer
                'Gehe alle Variablen der Messauftragsnummer durch 
                For VariablenIndex = 0 To .VariablenIDs.Length - 1
                    ' Variables beyond the last section get "" instead of failing on the index.
                    ' Sections never defined in length mode stay Nothing and are copied as
                    ' Nothing.
                    Select Case VariablenIndex <= Versatzkodes.Length - 1
                        Case True
                            .VariablenWert(VariablenIndex) = (Versatzkodes(VariablenIndex))
                        Case False
                            .VariablenWert(VariablenIndex) = ""
                    End Select
                Next

                'Erstelle Startstring für Barcodesuche
                For Durchlauf As Integer = 0 To .VariablenIDs.Length - 1
                    ' Each outer pass scans all variables for the one numbered one more than
                    ' AuswanlVariable, appends its section and stops that scan with Exit For.
                    ' Sections therefore join by variable number, not by position. With the
                    ' numbers {"2","","1"} and the sections {"AB","CD","EF"}, pass one appends
                    ' "EF" and pass two appends "AB", giving "EFAB". A gap in the numbers (1, 3)
                    ' stops the chain after 1.
                    For ArrayZahl As Integer = 0 To .VariablenIDs.Length - 1
                        Select Case .MusterType
                            Case MusterTypes.NachLaenge
                                'Enhalt die Variable eine Variablennummer
                                If Not .VariablenNummern(ArrayZahl) = "" Then
                                    'Bei nachfolgender Variablennummer den Inhalt des Versatzkodes an den Suchsting anhängen
                                    If AuswanlVariable + 1 = CDbl(.VariablenNummern(ArrayZahl)) AndAlso ArrayZahl <= Versatzkodes.Length - 1 Then
                                        NeuerString += Versatzkodes(ArrayZahl)
                                        AuswanlVariable = AuswanlVariable + 1

                                        Exit For
                                    End If
                                End If

                            Case MusterTypes.NachTrennzeichen
                                If Not .VariablenNummern(ArrayZahl) = "" Then
                                    If AuswanlVariable + 1 = CDbl(.VariablenNummern(ArrayZahl)) Then
                                        ' In separator mode a matching variable whose index lies
                                        ' beyond the pieces falls into the empty Case Else, so
                                        ' neither the string nor the counter changes.
                                        Select Case ArrayZahl <= Versatzkodes.Length - 1
                                            Case True
                                                NeuerString += Versatzkodes(ArrayZahl)
                                                AuswanlVariable = AuswanlVariable + 1
                                                Exit For
                                            Case Else
                                        End Select
                                    End If
                                End If
                        End Select
                    Next
                Next
                If DebugMode Then WriteLogFile($"Calculated StartCode = {CStr(NeuerString)}", NameOf(StartstringErmitteln))

                Return NeuerString
            End With

        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True)
        End Try
        ' Only reached after an exception, because the With block returns on success.
        Return ""
    End Function

    ''' <summary>
    ''' Builds the start string only on the tabs at Lng.Registerkarten indices 1, 2 and 17, matched
    ''' by their captions. There it returns the raw barcode when BarcodeNichtSplitten is set and
    ''' otherwise the split result. On any other tab, or after an exception, it returns Nothing, so
    ''' callers must allow for Nothing.
    ''' </summary>
    Private Function MyStartBarcodeString(ByVal barcode As String) As String
        Try
            Select Case RegisterKarten.SelectedTab.Text
                Case Lng.Registerkarten(1), Lng.Registerkarten(2), Lng.Registerkarten(17)
                    If APPSetting.BarcodeNichtSplitten Then Return barcode
                    Return StartstringErmitteln(barcode)
            End Select
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Stops itself first, so each start gives one tick; the Stop call is moved onto the UI thread
    ''' when needed. When BCFrei is set, the active tab decides whether a single measurement is
    ''' prepared or a pallet run starts. The pallet path calls PalettenlaufStart directly, so the
    ''' start place and part count are not copied into
    ''' GesetzteParameterAmMessauftragStartPalettenlauf here and the run grids are not cleared. When
    ''' BCFrei is not set, the barcode box is cleared and focused and the end-of-run timer is
    ''' enabled.
    ''' </summary>
    Private Sub BCMessung_Tick(sender As Object, e As EventArgs) Handles TimerBCMessung.Tick
        Try
            If InvokeRequired Then _
                 Invoke(Sub() TimerBCMessung.Stop()) _
            Else TimerBCMessung.Stop()

            If APPSetting.BCFrei Then
                Select Case RegisterKarten.SelectedTab.Text
                    Case Lng.Registerkarten(1)
                        APPSetting.WirdGemessen = True
                        MessungVorbereiten()
                    Case Lng.Registerkarten(17)
                        dgvMessauftragListenPalettenlauf.Visible = False

                        rbtAnsichtProgrammeinstellungen.Checked = True

                        dgvFictureAssignment.Visible = False
                        PalettenlaufStart()
                End Select

            Else
                Select Case RegisterKarten.SelectedTab.Text
                    Case Lng.Registerkarten(1)
                        tbxBarkodeStart.Text = ""
                        tbxBarkodeStart.Focus()

                    Case Lng.Registerkarten(17)
                        tbxBarkodeProgrammListePalettenlauf.Text = ""
                        tbxBarkodeProgrammListePalettenlauf.Focus()
                End Select
                Invoke(Sub() TimerProgrammLaufEnde.Enabled = True)
            End If
            Me.Refresh()
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True)
        End Try
    End Sub

    ''' <summary>
    ''' A one-shot timer: it stops, brings the window whose title matches this form's caption to the
    ''' front, and then puts the cursor into the barcode box so the next scan goes there.
    ''' </summary>
    Private Sub BCFokus_Tick(sender As Object, e As EventArgs) Handles TimerBCFokus.Tick
        Try
            If InvokeRequired Then _
            Invoke(Sub() TimerBCFokus.Stop()) _
            Else TimerBCFokus.Stop()

            'Processus auf oberste Ebene holen = eigenes Fenster
            AufProcessFocusSetzen(Me.Text)
            tbxBarkodeStart.Focus()
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the last pointer position over the single-job grid in form fields, so other handlers
    ''' can read where the mouse was.
    ''' </summary>
    Private Sub Grt_MessauftragEinzell_MouseMove(sender As Object, e As MouseEventArgs) Handles dgvMessauftragEinzell.MouseMove
        Try
            curMausPosY = e.Y
            curMausPosX = e.X
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True)
        End Try
    End Sub

    ''' <summary>
    ''' Inserts a row at the double-clicked header only while Freigabe is set and the filter box is
    ''' empty. A double-click on the grid's last row does nothing. The list is marked changed before
    ''' InsertDgvRow runs, so the flag is set even if the insert throws.
    ''' </summary>
    Private Sub Grt_MessauftragEinzell_RowHeaderMouseDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs) Handles dgvMessauftragEinzell.RowHeaderMouseDoubleClick
        Try

            If Freigabe And tbx_PPFilter.Text = "" Then
                Dim dgv As DataGridView = sender
                If dgv.RowCount - 1 = e.RowIndex Then
                Else
                    GeladeneListeGeaendert = True
                    InsertDgvRow(dgv, e.RowIndex)
                End If
            End If

        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True)
        End Try
    End Sub

    ''' <summary>
    ''' Does nothing unless the selected-program label holds more than three characters. Fixture
    ''' place states are refreshed only while no measurement job is running. The pallet button gets
    ''' its coloured "on" image only while it is enabled.
    ''' </summary>
    Private Sub ShowFictureGrid()
        Try

            If lbl_AusgewaehltesProgramm.Text.Length > 3 Then
                ShowFictureSettings()

                If Not MessauftragLaeuft Then StatusFixturePlaces()

                ToolTipPallet.SetToolTip(butConfigPallet, Lng.Menu(39))
                dgvFictureAssignment.Visible = True

                'show pallet image "ON"
                If butConfigPallet.Enabled Then _
                butConfigPallet.BackgroundImage = BildMitGeaenderteFarbe(My.Resources.PalletOn, 1, -0.1, 1.0, 0, 4)

            End If
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the pallet offsets, directions, offset counts and current run from the text boxes
    ''' into APPSetting. CDbl and CInt use the current culture. If a box is not numeric, the line
    ''' for that box throws, so earlier fields are already updated and later ones keep their old
    ''' values.
    ''' </summary>
    Private Sub AktuelleWerteUebernahme()
        Try
            APPSetting.StartOffsetX = CDbl(tbx_StartOffsetX.Text)     'Startpossitionsversatz
            APPSetting.StartOffsetY = CDbl(tbx_StartOffsetY.Text)     'Startpossitionsversatz
            APPSetting.StartOffsetZ = CDbl(tbx_StartOffsetZ.Text)     'Startpossitionsversatz

            APPSetting.SpannplatzRichtung = Lbl_SpannplatzRichtung.Text
            APPSetting.ReihenRichtung = Lbl_ReihenRichtung.Text

            APPSetting.SpannplatzRichtungAnzahlDerVersaetze = CInt(tbx_SpannplatzRichtungAnzahlDerVersaetze.Text)
            APPSetting.ReihenRichtungAnzahlDerVersaetze = CInt(tbx_ReihenRichtungAnzahlDerVersaetze.Text)

            APPSetting.SpannplatzRichtungOffset = CDbl(tbx_SpannplatzRichtungOffset.Text)     'Offsetrichtung
            APPSetting.ReihenRichtungOffset = CDbl(tbx_ReihenRichtungOffset.Text)     'Offsetrichtung

            APPSetting.AktuellerLaufPalette = CInt(tbx_AktuellerLauf.Text)


            ' A selected external alignment file turns off manual learning of hits on the first
            ' place, and its alignment ID is read from the file. No selection clears the ID.
            WKSFileFuerPalettenVersatz = cbx_ListeDerExtAusrichtungen.Text
            If Not String.IsNullOrEmpty(WKSFileFuerPalettenVersatz) Then
                LearnHitsManualyOnFirstPlace = False
                WKSFuerPalettenVersatz = AusrichtungIDAusDatei(WKSFileFuerPalettenVersatz)
            Else
                WKSFuerPalettenVersatz = ""
            End If
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True)
        End Try
    End Sub

    ''' <summary>
    ''' The start place and part count are read, and the variable and section grids cleared, on the
    ''' UI thread. If either box is not numeric, the exception skips PalettenlaufStart entirely.
    ''' </summary>
    Private Sub PalettenprogrammStart()
        Try

            If InvokeRequired Then
                Invoke(Sub()
                           'First fixture 
                           GesetzteParameterAmMessauftragStartPalettenlauf.StartPlatz = CInt(tbx_AktuellerLauf.Text)
                           GesetzteParameterAmMessauftragStartPalettenlauf.AnzahlDerTeile = CInt(tbx_AnzahlDerTeile.Text)

                           'Sicherheitsfunktionen
                           dgvMessauftragPalettenlaufVariablenShow.Rows.Clear()
                           dgvMessauftragPalettenlaufBereiche.Rows.Clear()
                       End Sub)
            Else
                'First fixture
                GesetzteParameterAmMessauftragStartPalettenlauf.StartPlatz = CInt(tbx_AktuellerLauf.Text)
                GesetzteParameterAmMessauftragStartPalettenlauf.AnzahlDerTeile = CInt(tbx_AnzahlDerTeile.Text)

                'Sicherheitsfunktionen
                dgvMessauftragPalettenlaufVariablenShow.Rows.Clear()
                dgvMessauftragPalettenlaufBereiche.Rows.Clear()
            End If
            PalettenlaufStart()
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True)
        End Try
    End Sub

    ''' <summary>
    ''' The pallet button's tooltips are removed only after PalettenprogrammStart has returned,
    ''' whether or not the run actually started.
    ''' </summary>
    Private Sub But_Palettenprogramm_Start_Click(sender As Object, e As EventArgs) Handles but_Palettenprogramm_Start.Click
        Try

            PalettenprogrammStart()

            If InvokeRequired Then
                Invoke(Sub()
                           ToolTipPallet.SetToolTip(butConfigPallet, Nothing)
                           myToolTip.SetToolTip(butConfigPallet, Nothing)
                       End Sub)
            Else
                ToolTipPallet.SetToolTip(butConfigPallet, Nothing)
                myToolTip.SetToolTip(butConfigPallet, Nothing)
            End If

        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True)
        End Try
    End Sub

    Private Sub PalettenlaufStart()
        Dim GeladeneListeGeaendert As Boolean = True
        ' Frame 0 is this method itself, so the name is "PalettenlaufStart"; it is used only in
        ' the debug log text.
        Dim InMethodName = New StackTrace().GetFrame(0).GetMethod.Name
        Try

            FrmAnzeigeKurzReport.Close()
            Dim AnzVersSpannplatzzahl As Integer = Val(tbx_SpannplatzRichtungAnzahlDerVersaetze.Text)
            Dim AnzVersReihenzahl As Integer = Val(tbx_ReihenRichtungAnzahlDerVersaetze.Text)
            ' The pallet size from the settings is offsets per fixture direction times offsets per
            ' row direction: 4 and 3 give 12 places. It is compared with the assignment grid's
            ' rows times columns.
            Dim PalettengroesseFromSettings = AnzVersSpannplatzzahl * AnzVersReihenzahl
            Dim CurrentPalettengroesse = dgvFictureAssignment.RowCount * dgvFictureAssignment.ColumnCount
            ' When started by the key combination with a program selected, ShowPallets runs if the
            ' grid is visible and the pallet is complete, or if the grid size differs from the
            ' settings. Otherwise the pallet view's visibility is set by
            ' ConfigPalletVisibleOrNotVisible.
            Select Case MitTasterkombinationGestartet
                Case True
                    If lbl_AusgewaehltesProgramm.Text.Length > 3 Then
                        Select Case dgvFictureAssignment.Visible And PalletComplited
                            Case True
                                ShowPallets()
                            Case Else
                                If CurrentPalettengroesse.Equals(PalettengroesseFromSettings) Then
                                Else
                                    ShowPallets()
                                End If
                        End Select
                    End If
                Case Else
                    ConfigPalletVisibleOrNotVisible()
            End Select

            ' If ForTestReleasedList.ini is missing from the all-users settings folder,
            ' SetSettings("New") is called before the run goes on.
            Dim PathForTestReleasedList As String = System.IO.Path.Combine(APPSetting.FolderAlleUserEinstellungen, "ForTestReleasedList.ini")
            If Not File.Exists(PathForTestReleasedList) Then
                If DebugMode Then WriteLogFile(String.Format("PRC: {0}; ForTestReleasedList.ini not exists at beginn", InMethodName), NameOf(PalettenlaufStart))
                SetSettings("New")
            End If

            ' The probe calibration check gets the pallet routine; on abort nothing is started.
            If ProbeValidation.AbortIfCalibrationRequired(New List(Of String)() From {lbl_AusgewaehltesProgramm.Text}) Then
                AbortMeasurement()
                Return
            End If

            'Falls ein Kontrollfile vorhanden waren Dieses löschen 
            DelErKoFile()

            ' These conversions come before FrmWarten is shown. A non-numeric part count or start
            ' place therefore ends the method in the outer Catch without the wait form.
            Dim EingabeAnzahlDerTeile As Integer = CInt(tbx_AnzahlDerTeile.Text)
            Dim EingabeStartSpannplatz As Integer = CInt(tbx_AktuellerLauf.Text)

            FrmWarten.Show()

            ' Attaches to the running measurement application through its COM ProgID only when no
            ' instance is held yet. Errors are swallowed, so PCD.App may stay Nothing, and the
            ' null-conditional then leaves PCD.Parts as Nothing instead of throwing.
            Try
                If PCD.App Is Nothing Then
                    PCD.App = GetObject("", "PCDLRN.Application") 'select PC-DMIS
                End If
                PCD.Parts = PCD.App?.PartPrograms
            Catch ex As Exception
            End Try

            Dim ProgrammeGeschlossen As Boolean = AlleProgrammeGeschlossen()
            'Sperre Bereiche und TeileZaehler und aktuellen Teiler auf 1 Setzen
            BereicheVorMessungSperren()

            'Felddeklaration
            AnzahlDerTeile = EingabeAnzahlDerTeile
            StartSpannplatz = EingabeStartSpannplatz
            ' AnzahlProgramme is the last place of the run: start place 3 with 5 parts gives 3 + 5
            ' - 1 = 7.
            AnzahlProgramme = StartSpannplatz + AnzahlDerTeile - 1
            DefinierteAnzahlDerProgramme = AnzahlProgramme
            APPSetting.ProgrammQuelle = lbl_AusgewaehltesProgramm.Text

            'Festlegung Bereichsauswahl 
            ReDim AuflistungDerAuswahlDerChckBoxen(-1)
            ' All run flags are set before PalettenprogrammStarten is called, so the starter sees
            ' a running job on its first fixture place.
            SaveCurrentPaletValues()
            APPSetting.FirstFicturePlace = True
            MessauftragLaeuft = True

            APPSetting.WirdGemessen = True

            PalettenLaufErstesProgramm = True

            'Programm mit dem Anlegen der Tasterkombination anwählen; alles auswählen / aufzeichnen !
            Dim myResult As Boolean = PalettenprogrammStarten()

            ' On failure, the job and measuring flags are reset only for missing parameters or a
            ' job not found; otherwise they stay set while NachDemLetztenProgrammlaufPalettenlauf
            ' closes the run. On success, TimerMessAblaufStart carries the sequence on, started on
            ' the UI thread.
            If Not myResult Then
                If ParameterFehlen Or MRNotFound Then
                    '3873 - alle weiteren Programm werden nicht gecheckt, 
                    '3873 - Abbruchbedingung 
                    MessauftragLaeuft = False
                    APPSetting.WirdGemessen = False
                End If
                NachDemLetztenProgrammlaufPalettenlauf()
            ElseIf myResult Then
                If InvokeRequired Then
                    Invoke(Sub()
                               TimerMessAblaufStart.Start()
                           End Sub)
                Else
                    TimerMessAblaufStart.Start()
                End If
            End If

        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True)
        End Try
    End Sub

    ''' <summary>
    ''' Expects the grid to have at least two columns already, since ColumnCount is not set here. It
    ''' leaves one row with an empty name and an unchecked choice. Widths are 70% and 30% of the
    ''' grid minus 2: a 320 group box gives a 300 grid and columns of 208 and 88.
    ''' </summary>
    Private Sub GridPalettenlaufChkBereichFormatieren()
        Try
            'Spaltenname zuweisen 
            With dgvMessauftragPalettenlaufBereiche
                .Columns(0).Name = "Bereiche"
                .Columns(1).Name = "BereicheWahl"

                'Texte eintragen
                .Columns("Bereiche").HeaderText = Lng.Menu(24)
                .Columns("BereicheWahl").HeaderText = Lng.Menu(25)
                .RowCount = 1
                .Rows(0).Cells("Bereiche").Value = ""
                .Rows(0).Cells("BereicheWahl").Value = False

                'Spaltensbreite definieren
                .Width = grb_BereicheTabelle.Width - 20
                .Columns("Bereiche").Width = CInt((.Width * 0.7) - 2)
                .Columns("BereicheWahl").Width = CInt((.Width * 0.3) - 2)

                .ScrollBars = ScrollBars.Both
            End With

        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True)
        End Try
    End Sub

    Private Sub GridPalettenlaufChkVariablenFormatieren()

        Try

            ' Unlike the sections grid, this sets ColumnCount itself and cuts the rows to one
            ' blank row. Both columns get half the width minus 2: a 320 group box gives a 300 grid
            ' and two columns of 148.
            With dgvMessauftragPalettenlaufVariablenShow

                .RowCount = 1
                .ColumnCount = 2

                ' Festlegen der Spaltennamen und Eigenschaften

                .Columns(0).Name = "Variablen"
                .Columns(1).Name = "VariablenWerte"


                ' setzen der Headertexte
                .Columns("Variablen").HeaderText = lng.Menu(26)
                .Columns("VariablenWerte").HeaderText = lng.Menu(27)

                .Rows(0).Cells("Variablen").Value = ""
                .Rows(0).Cells("VariablenWerte").Value = ""

                ' Setzen der Breite.

                .Width = grb_VariablenTabelle.Width - 20
                .Columns("Variablen").Width = CInt(.Width * 0.5 - 2)
                .Columns("VariablenWerte").Width = CInt(.Width * 0.5 - 2)

                ' Legt fest dass die Access der Scrollbalken aucf Automatisch gestellt wird!
                .ScrollBars = ScrollBars.Both

            End With

        Catch ex As Exception

            ' Exceptions while formatting are only logged, so the grid may be left partly set up.
            WriteError(ex.StackTrace, True, False)

        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds the single-program list through EinzellprogrammListe. Any exception only has its
    ''' stack trace passed to WriteError, so a failure never leaves this click handler.
    ''' </summary>
    Private Sub NeuToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles NeuMenue.Click

        Try

            EinzellprogrammListe()

        Catch ex As Exception

            WriteError(ex.StackTrace, True, False)

        End Try

    End Sub

    ''' <summary>
    ''' Reacts only to the left mouse button. Exceptions are caught and dropped without WriteError,
    ''' so a failed browser launch shows nothing to the operator.
    ''' </summary>
    Private Sub MnuIdeaCenter_MouseDown(sender As Object, e As MouseEventArgs) Handles MnuIdeaCenter.MouseDown

        Try
            If e.Button = MouseButtons.Left Then


                Dim URL2IdeaCenter As String = "https://nexus.hexagon.com/community/public/pc-dmis/pc-dmis-solution-modules/i/solution_modules_idea-center#pifragment-18345category=3&pifragment-18345status="

                ' UseShellExecute makes the shell open the address in the default browser.
                Process.Start(New ProcessStartInfo(URL2IdeaCenter) With {.UseShellExecute = True})

            End If

        Catch ex As Exception

        End Try

    End Sub
End Class
