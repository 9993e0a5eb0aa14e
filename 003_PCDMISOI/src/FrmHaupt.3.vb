Imports ArrayTypeMismatchException = System.ArrayTypeMismatchException
Imports Microsoft
Imports Microsoft.VisualBasic
Imports PCDLRN = Hexagon.PCDLRN
Imports System
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Drawing
Imports System.IO
Imports System.Linq
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports Newtonsoft.Json
Imports System.Threading
Imports Engine_PCDLRN
Imports Engine_PCDLRN.Constants
Imports CSPcdParser
Imports System.Threading.Tasks
Imports System.Xml.Serialization

Partial Public Class FrmHaupt
    Inherits Form


#Region "Menues"

    ''' <summary>
    ''' Runs when the Info menu is pressed, before its dropdown is shown, so MnuChanges is enabled
    ''' only if the language-specific readme exists at that moment. The language check uses ToUpper,
    ''' so "german" and "Deutsch" both select LiesMich.txt, and every other language selects
    ''' ReadMe.txt.
    ''' </summary>
    Private Sub InfoMenu_MouseDown(sender As Object, e As MouseEventArgs) Handles InfoMenu.MouseDown

        Try
            
            ' Determine correct ReadMe file based on language
            Dim readmeFileName As String = Nothing
            Select Case lng.CurLanguage.ToUpper()
                Case "GERMAN", "DEUTSCH"
                    readmeFileName = "LiesMich.txt"
                Case Else
                    readmeFileName = "ReadMe.txt"
            End Select

            ' Build full path - ReadMe files are located in the .Docs\ folder
            Dim readmeFullPath As String = Path.Combine(Application.StartupPath, ".Docs", readmeFileName)

            ' Enable menu item only if the file exists
            MnuChanges.Enabled = File.Exists(readmeFullPath)

        Catch ex As Exception

            WriteError(ex.StackTrace, True, False)

        End Try

    End Sub

    Private Sub LizenzinToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles LizenzinfoMenu.Click
        Try
            Dim objlicence As New License
            Dim MyResult As Boolean = False
            MSGBOXCommentsApplicationInformations = AllLicenseInformations(New License.MSGBoxComments_ApplicationInformations)
            MyResult = CBool(objlicence.ShowLicenseInformations(MSGBOXCommentsApplicationInformations))

            ' Shows the main form again after the licence dialog closes.
            Me.Show()
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True)
        End Try
    End Sub

    ''' <summary>
    ''' Has no Try block of its own, so how errors are handled depends entirely on OpenManual.
    ''' </summary>
    Private Sub MnuManual_Click(sender As Object, e As EventArgs) Handles MnuManual.Click

        OpenManual()

    End Sub

    Private Sub MnuAbout_Click(sender As Object, e As EventArgs) Handles MnuAbout.Click
        Try
            Dim objlicence As New License
            Dim MyResult As Boolean = False
            MSGBOXCommentsApplicationInformations = AllLicenseInformations(New License.MSGBoxComments_ApplicationInformations)
            MyResult = CBool(objlicence.ShowApplicationInfos(MSGBOXCommentsApplicationInformations))

            Me.Show()
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the language-specific readme with its associated application. The file name and path
    ''' are worked out exactly as in InfoMenu_MouseDown, and both places must stay in step, or the
    ''' item could be enabled for a file this handler never opens.
    ''' </summary>
    Private Sub MnuChanges_MouseDown(sender As Object, e As MouseEventArgs) Handles MnuChanges.MouseDown

        Try

            Dim readmeFileName As String = Nothing
            Select Case lng.CurLanguage.ToUpper()
                Case "GERMAN", "DEUTSCH"
                    readmeFileName = "LiesMich.txt"
                Case Else
                    readmeFileName = "ReadMe.txt"
            End Select

            Dim readmeFullPath As String = Path.Combine(Application.StartupPath, ".Docs", readmeFileName)

            If File.Exists(readmeFullPath) Then
                ' Dispose only releases the Process object held here. The started viewer keeps
                ' running on its own.
                Process.Start(readmeFullPath).Dispose()
            End If

        Catch ex As Exception

            WriteError(ex.StackTrace, True, False)

        End Try

    End Sub

    ''' <summary>
    ''' The timer disables itself before calling PPHinzufuegen, so each enabling gives exactly one
    ''' call. Other code must set Enabled again to trigger the next one.
    ''' </summary>
    Private Sub PPAuswahl_Tick(sender As Object, e As EventArgs) Handles PPAuswahl.Tick

        Try

            PPAuswahl.Enabled = False

            PPHinzufuegen()


        Catch ex As Exception

            WriteError(ex.StackTrace, True, False)

        End Try

    End Sub

    ''' <summary>
    ''' The menu item is disabled before CloseRoutine(False), so a second click during closing
    ''' cannot start the routine again. It is not re-enabled here, even if CloseRoutine throws.
    ''' </summary>
    Private Sub ProgrammSchließenMenu_Click(sender As Object, e As EventArgs) Handles ProgrammSchließenMenu.Click

        Try

            ProgrammSchließenMenu.Enabled = False

            CloseRoutine(False)

        Catch ex As Exception

            WriteError(ex.StackTrace, True, False)

        End Try

    End Sub

#End Region

#Region "Sprache"

    Private Sub ChangeLanguage(sender As Object, e As EventArgs)
        Try
            ' The sender must be a ToolStripMenuItem. Any other item leaves language as Nothing.
            Dim selectedToolStripMenuItem As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)
            Dim language As String = Nothing

            Select Case True
                Case selectedToolStripMenuItem Is MenuDeutsch
                    language = "German"
                Case selectedToolStripMenuItem Is MenuEnglisch
                    language = "English"
                Case selectedToolStripMenuItem Is MenuPolnisch
                    language = "Polish"
                Case selectedToolStripMenuItem Is MenuSpanisch
                    language = "Spanish"
                Case selectedToolStripMenuItem Is MenuFranzoesisch
                    language = "French"
                Case selectedToolStripMenuItem Is MenuNiederlaendisch
                    language = "Dutch"
            End Select

            LoadLanguage(language)
            ProgrammPfadBestandsteileErmitteln()

        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Splits a scanned barcode according to BarcodeSplitParameter, either at a separator
    ''' (NachZeichen) or at fixed 1-based positions (NachLaenge). It stores the pieces in
    ''' VariablenWert and joins them, in the order given by VariablenNummern, into the start code.
    ''' Any exception ends with "" being returned.
    ''' </summary>
    Private Function StartstringErmitteln(ByVal barcodeString As String) As String
        Try

            Dim codeStart As String = ""
            ' Starts empty, so a MusterType matching neither case leaves every VariablenWert as ""
            ' and the start code empty.
            Dim tokens() As String = Array.Empty(Of String)()

            ' A Nothing barcode is handled as an empty string from here on.
            Dim barcode As String = If(barcodeString, "")
            With BarcodeSplitParameter
                If DebugMode Then WriteLogFile($"Calculate StartCode from input = {barcode}", NameOf(StartstringErmitteln))
                Select Case .MusterType
                    Case MusterTypes.NachZeichen
                        If DebugMode Then WriteLogFile($"Get StartCode by character = {.TrennString}", NameOf(StartstringErmitteln))
                        If String.IsNullOrEmpty(.TrennString) Then
                            ReDim tokens(0)
                            tokens(0) = barcode
                        Else
                            ' Example: "A12-B7-X" with TrennString "-" gives the tokens A12, B7
                            ' and X.
                            tokens = Split(barcode, .TrennString)
                        End If

                    Case MusterTypes.NachLaenge
                        If DebugMode Then WriteLogFile($"Get StartCode by length = {.VariablenIDs.Length}", NameOf(StartstringErmitteln))
                        ' One token is made per VariablenIDs entry. AbschnittStart and
                        ' AbschnittsLaenge are read at the same index, so they must be at least as
                        ' long as VariablenIDs, or the indexing throws into the Catch.
                        ReDim tokens(.VariablenIDs.Length - 1)
                        For i As Integer = 0 To .VariablenIDs.Length - 1
                            Dim currentToken As String = ""
                            Dim start As Integer
                            Dim length As Integer

                            ' A start or length that is not a number, is zero or less, or a start
                            ' past the end of the barcode leaves that token "". Start is 1-based,
                            ' as Mid expects.
                            If Int32.TryParse(.AbschnittStart(i), start) AndAlso
                               Int32.TryParse(.AbschnittsLaenge(i), length) AndAlso
                               start > 0 AndAlso length > 0 AndAlso start <= barcode.Length Then

                                ' Cuts the length down to what remains of the barcode. Example:
                                ' "ABCDEFG" (7 characters), start 5, length 10 gives available
                                ' 7-5+1 = 3, valid length 3 and token "EFG".
                                Dim availableLength As Integer = barcode.Length - start + 1
                                Dim validLength As Integer = Math.Min(length, availableLength)
                                currentToken = Mid(barcode, start, validLength)
                            End If

                            tokens(i) = currentToken
                        Next

                End Select

                ' VariablenWert is reallocated on every call, so values from an earlier barcode
                ' never survive. A VariablenAnzahl of zero or less gives an empty array.
                If .VariablenAnzahl > 0 Then
                    ReDim .VariablenWert(.VariablenAnzahl - 1)
                Else
                    .VariablenWert = Array.Empty(Of String)()
                End If

                ' Tokens beyond VariablenAnzahl are left out of VariablenWert but can still go
                ' into the start code below. Missing tokens are filled with "".
                For v = 0 To .VariablenWert.Length - 1
                    If v <= tokens.Length - 1 Then
                        .VariablenWert(v) = tokens(v)
                    Else
                        .VariablenWert(v) = ""
                    End If
                Next

                ' For each position i from 1 to n, the inner loop looks for the first v whose
                ' VariablenNummern entry parses to i and appends that token. Example:
                ' VariablenNummern {"2","1"} and tokens {"AB","CD"}: i=1 matches v=1 and gives
                ' "CD", i=2 matches v=0 and gives "CDAB". Unparsable numbers and positions with no
                ' match add nothing.
                For i As Integer = 1 To .VariablenIDs.Length
                    For v = 0 To .VariablenIDs.Length - 1
                        Dim VarID As Integer
                        If Int32.TryParse(.VariablenNummern(v), VarID) Then
                            If VarID = i Then
                                ' When the matching token does not exist because the barcode gave
                                ' fewer tokens, both branches leave the inner loop, and that
                                ' position is simply skipped.
                                If v <= tokens.Length - 1 Then
                                    codeStart += tokens(v)
                                Else
                                    Exit For
                                End If
                                Exit For
                            End If
                        End If
                    Next
                Next
                If DebugMode Then WriteLogFile($"Calculated StartCode = {codeStart}", NameOf(StartstringErmitteln))
            End With
            Return codeStart

        Catch ex As Exception

            WriteError(ex.StackTrace, True, False)

        End Try
        ' Reached only after an exception, so the caller gets an empty start code.
        Return ""
    End Function

    ''' <summary>
    ''' Returns a start code only on tabs 1, 2 and 17, found by comparing the selected tab caption
    ''' with the current language texts. With BarcodeNichtSplitten the raw barcode is returned.
    ''' Every other tab, and any exception, gives Nothing rather than "", and callers must allow for
    ''' that.
    ''' </summary>
    Private Function MyStartBarcodeString(ByVal barcode As String) As String
        Try
            Select Case RegisterKarten.SelectedTab.Text
                Case lng.Registerkarten(1), lng.Registerkarten(2), lng.Registerkarten(17)
                    If APPSetting.BarcodeNichtSplitten = True Then
                        Return barcode
                    Else
                        Return StartstringErmitteln(barcode)
                    End If
            End Select
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' One-shot handler: it stops its timer first, on the UI thread when called from another
    ''' thread. With BCFrei it starts the measurement that fits the open tab. Without it, it clears
    ''' the barcode input, sets the focus and arms TimerProgrammLaufEnde.
    ''' </summary>
    Private Sub BCMessung_Tick(sender As Object, e As EventArgs) Handles TimerBCMessung.Tick

        Try

            If Me.InvokeRequired = True Then
                Me.Invoke(New ProcessDelegate(Sub()
                                                  TimerBCMessung.Stop()
                                              End Sub))
            Else
                TimerBCMessung.Stop()
            End If

            ' Fall nicht BC-Frei, dann soll der Barkodeleser gelesen werden, um dann abzuprüfen welche Messung jetzt drankommt.
            If APPSetting.BCFrei = True Then


                ' Start Messung sobald Barkodeleser gelesen wurde und die Option BC, frei für die Messung aktiviert ist
                Select Case RegisterKarten.SelectedTab.Text
                    ' Tab 1 sets WirdGemessen before MessungVorbereiten, because the preparation
                    ' needs the flag already True.
                    Case lng.Registerkarten(1) '  Meßauftrag erstellen

                        ' Flag für die Messung auf True setzen, damit die Messung gestartet werden kann.
                        APPSetting.WirdGemessen = True

                        ' Messung vorbereiten
                        MessungVorbereiten()


                    ' On the automatic pallet tab, the list and fixture grids are hidden and the
                    ' program settings view is selected before PalettenlaufStart runs.
                    Case lng.Registerkarten(17) '  Palettenlauf_Auto

                        ' Listenaufruf Meßplan
                        dgvMessauftragListenPalettenlauf.Visible = False
                        rbtAnsichtProgrammeinstellungen.Checked = True
                        dgvFictureAssignment.Visible = False

                        PalettenlaufStart()


                End Select

            Else
                '  Falls BC nicht frei ist

                ' prüfe und setze Fokus auf Barkodeleserfeld
                Select Case RegisterKarten.SelectedTab.Text

                    ' Tabs other than 1 and 17 fall through both Select blocks. Only the timer and
                    ' Refresh steps then apply.
                    Case lng.Registerkarten(1) ' Listenstart Meßplan

                        ' Eingabefeld Barkodeeingabe löschen
                        tbxBarkodeStart.Text = ""
                        tbxBarkodeStart.Focus()

                    Case lng.Registerkarten(17) '  Palettenlauf_Auto

                        ' Eingabefeld Barkodeeigabe löschen
                        tbxBarkodeProgrammListePalettenlauf.Text = ""
                        tbxBarkodeProgrammListePalettenlauf.Focus()

                End Select

                ' Das Timer Intervall aktivieren um zu erkennen wenn das letzte Programm aus der Liste durchgelaufen ist.
                Me.Invoke(New ProcessDelegate(Sub()
                                                  ' TimerProgrammLaufEnde is enabled only in the
                                                  ' branch without BCFrei, and always through Invoke
                                                  ' on the UI thread.
                                                  TimerProgrammLaufEnde.Enabled = True
                                              End Sub))
            End If

            ' speedBugEntfernen
            Refresh()


        Catch ex As Exception

            WriteError(ex.StackTrace, True, False)

        End Try

    End Sub

    ''' <summary>
    ''' One-shot handler like BCMessung_Tick. It brings this program's window, found by the form
    ''' title, to the front, and then focuses the barcode field so the reader's input lands there.
    ''' </summary>
    Private Sub BCFokus_Tick(sender As Object, e As EventArgs) Handles TimerBCFokus.Tick

        Try

            If Me.InvokeRequired = True Then
                Me.Invoke(New ProcessDelegate(Sub()
                                                  TimerBCFokus.Stop()
                                              End Sub))
            Else
                TimerBCFokus.Stop()
            End If

            ' Oi-Fokus setzen für Barcode Leser
            AufProcessFocusSetzen(Me.Text)

            ' Fokus auf Barcodeeingabefeld setzen
            tbxBarkodeStart.Focus()

        Catch ex As Exception

            WriteError(ex.StackTrace, True, False)

        End Try

    End Sub

    Private Sub Grt_MessauftragEinzell_MouseMove(sender As Object, e As MouseEventArgs) Handles dgvMessauftragEinzell.MouseMove

        Try

            ' Abholen und später zuweisen der X Y Koordinate der Maus

            curMausPosY = e.Y
            ' Keeps the last pointer position over the single-program grid, in grid coordinates,
            ' in the form fields curMausPosX and curMausPosY.
            curMausPosX = e.X

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try

    End Sub

    Private Sub Grt_MessauftragEinzell_RowHeaderMouseDoubleClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles dgvMessauftragEinzell.RowHeaderMouseDoubleClick

        ' Rows are reordered only when Freigabe is True and the program filter is empty. Otherwise
        ' the double-click does nothing.
        Try

            ' Abfrage ob Freigabe zur Programmerweiterung(Errechnen der Reihenfolge Programmlauf) um neue Programme einzufügen, oder vertauschen, nur wenn Freigabe aus und Filter ist "" darf hinzugefügt werden.
            If Freigabe = True And tbx_PPFilter.Text = "" Then

                ' Auswahl der Messprogramme in die Liste Zuweisen
                Dim Grt As DataGridView = CType(sender, DataGridView)

                ' The last grid row is excluded. With RowCount 5, a double-click on row index 4
                ' changes nothing.
                If Not Grt.RowCount - 1 = e.RowIndex Then

                    ' Muss vorher gesetzt werden, weil der Änderungsprozess den Liste abgespeichert wird und dann der Wert auf True stehen muss um dies ablaufen zu lassen.
                    GeladeneListeGeaendert = True

                    ' Reihenfolge Einfügen und Verschieben von Messprogrammen verlauf wenn längeres Drücken auf Listenelement.
                    InsertDgvRow(Grt, e.RowIndex)

                    ' Wichtiger Hinweis: die Manuelle Änderung muss nicht gespeichert werden also hier kein SaveList!
                End If

            End If


        Catch ex As Exception

            WriteError(ex.StackTrace, True, False)

        End Try

    End Sub

    Private Sub ShowFictureGrid()

        Try

            ' Only runs when the selected program label has more than three characters, so an
            ' empty or short label shows no fixture grid.
            If lbl_AusgewaehltesProgramm.Text.Length > 3 Then

                ' Variablen Einstellungen Anzeigen
                ShowFictureSettings()


                ' Erstellt den Maschinenmessplatz und füllt den mit Farben die die jew. 0 Position markieren
                If MessauftragLaeuft = False Then
                    ' Skipped while MessauftragLaeuft is True, so the fixture place status is not
                    ' rebuilt during a running order.
                    StatusFixturePlaces()
                End If

                ' Setzt den Tooltip für die die Aktivierten Palettenplätze
                ToolTipPallet.SetToolTip(butConfigPallet, lng.Menu(39))


                dgvFictureAssignment.Visible = True

                ' Gives the pallet button a recoloured PalletOn image only while the button is
                ' enabled.
                If butConfigPallet.Enabled Then butConfigPallet.BackgroundImage = BildMitGeaenderteFarbe(My.Resources.PalletOn, 1, -0.1, 1, 0, 4)


            End If

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try

    End Sub

    ''' <summary>
    ''' Copies the pallet offset inputs into APPSetting. CDbl and CInt read the text by the current
    ''' culture and throw on empty or non-numeric input. Fields before the failing one are then
    ''' already assigned and the rest keep their old values. CInt rounds half to even, so "2.5"
    ''' gives 2 where the dot is the decimal sign.
    ''' </summary>
    Private Sub AktuelleWerteUebernahme()

        Try

            ' Offset Zuweisungen
            APPSetting.StartOffsetX = CDbl(tbx_StartOffsetX.Text)
            APPSetting.StartOffsetY = CDbl(tbx_StartOffsetY.Text)
            APPSetting.StartOffsetZ = CDbl(tbx_StartOffsetZ.Text)
            APPSetting.SpannplatzRichtung = Lbl_SpannplatzRichtung.Text
            APPSetting.ReihenRichtung = Lbl_ReihenRichtung.Text
            APPSetting.SpannplatzRichtungAnzahlDerVersaetze = CInt(tbx_SpannplatzRichtungAnzahlDerVersaetze.Text)
            APPSetting.ReihenRichtungAnzahlDerVersaetze = CInt(tbx_ReihenRichtungAnzahlDerVersaetze.Text)
            APPSetting.SpannplatzRichtungOffset = CDbl(tbx_SpannplatzRichtungOffset.Text)
            APPSetting.ReihenRichtungOffset = CDbl(tbx_ReihenRichtungOffset.Text)
            APPSetting.AktuellerLaufPalette = CInt(tbx_AktuellerLauf.Text)
            ' A selected external alignment file forces LearnHitsManualyOnFirstPlace to False and
            ' reads the alignment ID from that file. An empty choice clears the ID but leaves
            ' LearnHitsManualyOnFirstPlace unchanged.
            WKSFileFuerPalettenVersatz = cbx_ListeDerExtAusrichtungen.Text
            If Not String.IsNullOrEmpty(WKSFileFuerPalettenVersatz) Then
                LearnHitsManualyOnFirstPlace = False
                WKSFuerPalettenVersatz = AusrichtungIDAusDatei(WKSFileFuerPalettenVersatz)
            Else
                WKSFuerPalettenVersatz = ""
            End If

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try

    End Sub

    ''' <summary>
    ''' Records start place and part count for the run, clears the variables and sections display
    ''' grids, and then calls PalettenlaufStart. Both branches do the same work, once marshalled to
    ''' the UI thread and once directly. A CInt failure skips PalettenlaufStart.
    ''' </summary>
    Private Sub PalettenprogrammStart()

        Try

            If Me.InvokeRequired Then

                Me.Invoke(New ProcessDelegate(Sub()
                                                  GesetzteParameterAmMessauftragStartPalettenlauf.StartPlatz = CInt(tbx_AktuellerLauf.Text)

                                                  GesetzteParameterAmMessauftragStartPalettenlauf.AnzahlDerTeile = CInt(tbx_AnzahlDerTeile.Text)


                                                  dgvMessauftragPalettenlaufVariablenShow.Rows.Clear()

                                                  dgvMessauftragPalettenlaufBereiche.Rows.Clear()
                                              End Sub))
            Else
                GesetzteParameterAmMessauftragStartPalettenlauf.StartPlatz = CInt(tbx_AktuellerLauf.Text)

                GesetzteParameterAmMessauftragStartPalettenlauf.AnzahlDerTeile = CInt(tbx_AnzahlDerTeile.Text)


                dgvMessauftragPalettenlaufVariablenShow.Rows.Clear()

                dgvMessauftragPalettenlaufBereiche.Rows.Clear()
            End If

            PalettenlaufStart()


        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try

    End Sub

    ''' <summary>
    ''' The tooltips are removed from the pallet button on both ToolTip components only after
    ''' PalettenprogrammStart has returned.
    ''' </summary>
    Private Sub But_Palettenprogramm_Start_Click(sender As Object, e As EventArgs) Handles but_Palettenprogramm_Start.Click

        Try

            PalettenprogrammStart()


            ' Tooltip ausschalten
            If Me.InvokeRequired Then
                Me.Invoke(New ProcessDelegate(Sub()
                                                  ToolTipPallet.SetToolTip(butConfigPallet, Nothing)

                                                  myToolTip.SetToolTip(butConfigPallet, Nothing)
                                              End Sub))

            Else
                ToolTipPallet.SetToolTip(butConfigPallet, Nothing)

                myToolTip.SetToolTip(butConfigPallet, Nothing)
            End If


        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try

    End Sub

    ''' <summary>
    ''' Main pallet run start. It checks the pallet layout, makes sure the release list exists,
    ''' checks probe calibration, connects to PCDLRN, closes open programs and locks the sections.
    ''' It then sets the run counters and flags, and hands over to PalettenprogrammStarten. Success
    ''' starts TimerMessAblaufStart; failure ends through NachDemLetztenProgrammlaufPalettenlauf.
    ''' </summary>
    Private Sub PalettenlaufStart()

        ' Only ever True here, so the later comparison with MitTasterkombinationGestartet is
        ' already decided by Case True.
        Dim RtnVal As Boolean = True

        ' Frame 0 is the running method itself. The name is used only in debug log text.
        Dim Methodenname = New System.Diagnostics.StackTrace().GetFrame(0).GetMethod().Name ' werte aus was sonst kann ja auch Messauftrag Erstellen sein! aus dem ablauf der den Befehl Ausführte!


        Try

            ' löschen der Maschinenplatzübersicht sobald ein neuer Lauf des  Paletten Programms gestartet wird ,das als Einzel Programm manuell geladen wurde sind die Maschinen Plätze aktiv -deaktive und leeren wenn Buchstabe angeklickt wird.
            FrmAnzeigeKurzReport.Close()

            ' Starteinstellungen
            Dim spannplatzAnzahlDerVesaetze As Integer = CInt(Val(tbx_SpannplatzRichtungAnzahlDerVersaetze.Text))
            ' Val reads the leading number and ignores the rest, so "3x" gives 3 and empty text
            ' gives 0, with no exception. Example: 4 clamping offsets × 3 row offsets = 12
            ' positions. A 3 × 4 fixture grid also has 12 cells, so ShowPallets is skipped unless
            ' the grid is visible and PalletComplited is True.
            Dim ReihenAnzahlDerVesaetze As Integer = CInt(Val(tbx_ReihenRichtungAnzahlDerVersaetze.Text))

            Dim curGestartetePosProPalette As Integer = spannplatzAnzahlDerVesaetze * ReihenAnzahlDerVesaetze
            Dim curGestartetePosFicture As Integer = dgvFictureAssignment.RowCount * dgvFictureAssignment.ColumnCount


            ' Festigung, Aktivieren B-G-Reihe - Maschinen-Tabellenplatz
            Select Case MitTasterkombinationGestartet
                Case True

                    If MitTasterkombinationGestartet = RtnVal AndAlso lbl_AusgewaehltesProgramm.Text.Length > 3 Then
                        If dgvFictureAssignment.Visible And PalletComplited Then
                            ShowPallets()
                        Else
                            If Not curGestartetePosFicture.Equals(curGestartetePosProPalette) Then ShowPallets()
                        End If


                    End If

                Case Else
                    ' Without the key combination start, only the visibility of the pallet
                    ' configuration is updated.
                    ConfigPalletVisibleOrNotVisible()

            End Select


            ' Prüfung für einen möblichen StartVorgang über die ForTestResultList.ini
            If Not File.Exists(Path.Combine(APPSetting.FolderAlleUserEinstellungen, "ForTestReleasedList.ini")) Then
                If DebugMode Then WriteLogFile($"PRC: {Methodenname}; ForTestReleasedList.ini not exists at beginn", NameOf(PalettenlaufStart))

                ' When the release list file is missing, SetSettings("New") is called and the run
                ' goes on.
                SetSettings("New")
            End If


            ' Übergeben des Programm Quellpfad für die Aktuelle programm Ausführung, weil Quellpfad von dem Palettenprogramm aufgerufen Wird.
            APPSetting.ProgrammQuelle = lbl_AusgewaehltesProgramm.Text
            ' The calibration check gets a one-item list holding the program source. On abort, the
            ' method returns before the waiting form is shown and before any run flag is set.
            If ProbeValidation.AbortIfCalibrationRequired(New List(Of String)() From {APPSetting.ProgrammQuelle}) Then
                AbortMeasurement()
                Return
            End If


            DelErKoFile()


            Dim EingabeAnzahlDerTeile As Integer = CInt(tbx_AnzahlDerTeile.Text)
            Dim EingabeStartSpannplatz As Integer = CInt(tbx_AktuellerLauf.Text)

            ' von vorteil PCDLRN.App zuweisen.
            FrmWarten.Show()
            Try
                ' An existing PCD.App is reused. Any failure while getting it is dropped, so
                ' PCD.App and PCD.Parts may stay Nothing, and the null-conditional access then
                ' gives Nothing for Parts.
                If PCD.App Is Nothing Then PCD.App = CType(GetObject("", "PCDLRN.Application"), PCDLRN.Application)
                PCD.Parts = PCD.App?.PartPrograms
            Catch ex As Exception
            End Try


            ' Schließen und Trennung der bestehenden Programme 
            ' es mussen buchungen herhalten das vom Programm gestartet worden ist.
            AlleProgrammeGeschlossen() ' Ablauf-Abfrage wird gleich mitgeklärt.

            ' Fixieren der Bereichs Tabelle um ungewollte Reihenfolge Tausch zu verhindern.
            BereicheVorMessungSperren()


            ' Bereiche und Variablen Tabelle muss zu vor geprüft werden.
            AnzahlDerTeile = EingabeAnzahlDerTeile
            ' AnzahlProgramme is the last place number: start 3 with 5 parts gives 3+5-1 = 7, so
            ' places 3 to 7.
            StartSpannplatz = EingabeStartSpannplatz
            AnzahlProgramme = StartSpannplatz + AnzahlDerTeile - 1

            ' Speichert die Anzahl der Reiehnfolge Teile Parallel.
            DefinierteAnzahlDerProgramme = AnzahlProgramme

            ' The checkbox selection list starts empty for every new run.
            AuflistungDerAuswahlDerChckBoxen = New Object() {}

            SaveCurrentPaletValues()

            ' These flags are set before PalettenprogrammStarten, so it finds the first fixture
            ' place and a running order already marked.
            APPSetting.FirstFicturePlace = True

            ' Meßauftragkennung Aktivieren, damit keine sonstigen Programme Laufen können
            MessauftragLaeuft = True

            APPSetting.WirdGemessen = True

            PalettenLaufErstesProgramm = True

            If PalettenprogrammStarten() = True Then

                ' Fehleranpassung von mppt da der Timer immer wieder Abgestartet wird
                If Me.InvokeRequired = True Then
                    ' The timer is always started on the UI thread, which drives the rest of the
                    ' run.
                    Me.Invoke(New ProcessDelegate(Sub() TimerMessAblaufStart.Start()))
                Else
                    TimerMessAblaufStart.Start()
                End If
            Else

                ' Only missing parameters or a missing MR reset the running flags. Any other
                ' failure keeps them True. NachDemLetztenProgrammlaufPalettenlauf runs in every
                ' failure case.
                If ParameterFehlen Or MRNotFound Then

                    ' Wichtig
                    MessauftragLaeuft = False

                    APPSetting.WirdGemessen = False


                    ' Die Variable ParameterFehlen muss nicht zurückgesetzt werden da ein NeuEvent eingeleitet wird
                End If

                ' Nach dem Letzten Lauf und wenn keine Messauftrag läuft irtuell
                NachDemLetztenProgrammlaufPalettenlauf()
            End If


        Catch ex As Exception

            WriteError(ex.StackTrace, True, False)

        End Try

    End Sub


    ' GridPalettenlaufChkBereichFormatieren ! wird verwendet in Mainform Loading, Sender und LanguageLäd
    Private Sub GridPalettenlaufChkBereichFormatieren()

        Try

            ' The grid must already have at least two columns. They are named by index and then
            ' addressed by name. RowCount = 1 leaves a single blank row with an unchecked box.
            ' Widths are 70 % and 30 % of the grid minus 2 each: a 420 group box gives a 400 grid
            ' and columns of 278 and 118.
            With dgvMessauftragPalettenlaufBereiche

                ' Festlegen der Spaltennamen und Eigenschaften

                .Columns(0).Name = "Bereiche"

                .Columns(1).Name = "BereicheWahl"


                ' setzen der Headertexte
                .Columns("Bereiche").HeaderText = lng.Menu(24) ' Bereich
                .Columns("BereicheWahl").HeaderText = lng.Menu(25) ' Aktivieren / deaktivieren



                ' Setzen der Breite und der Number der Zeilen 
                .RowCount = 1

                .Rows(0).Cells("Bereiche").Value = ""
                .Rows(0).Cells("BereicheWahl").Value = False

                .Width = grb_BereicheTabelle.Width - 20
                .Columns("Bereiche").Width = CInt(.Width * 0.7 - 2)
                .Columns("BereicheWahl").Width = CInt(.Width * 0.3 - 2)

                ' Legt fest dass die Access der Scrollbalken aucf Automatisch gestellt wird!
                .ScrollBars = ScrollBars.Both

            End With

        Catch ex As Exception

            WriteError(ex.StackTrace, True, False)

        End Try

    End Sub


End Class
