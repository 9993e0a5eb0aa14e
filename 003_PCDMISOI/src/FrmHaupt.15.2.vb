' Event handlers and helpers of the main form that check the run and part-count text boxes, store
' the start offsets in APPSetting, restart the PC-DMIS process and prepare each measurement run.
' The run box and the part-count box both clamp to the number of fixture places, which is the
' product of the two offset-count boxes. The run box rewrites the part count through PartsCount
' with that box's handler detached, so the two handlers do not validate each other in a loop. A
' restart flows from the TimerCloseProcess tick, which closes the process, to AsyncWorker, which
' starts a new one, and then to TimerAfterPCDMISStart. MessungVorbereiten attaches to PC-DMIS,
' picks the pallet place, enforces the start-counter limit, updates the status display for the run
' type, and then loads and starts the part program or hands the work to a timer.
Imports System.ComponentModel
Imports System.IO
Imports System.Threading
Imports System.Threading.Thread
Imports System.Xml.XPath
Imports Newtonsoft.Json

Partial Public Class FrmHaupt
    Inherits System.Windows.Forms.Form

#Region "Deklarations Forms Objects"

#End Region

    ''' <summary>
    ''' Keeps tbx_AktuellerLauf a whole run number between 1 and the number of fixture places, and
    ''' pushes the result into APPSetting.StartPlatz and the part count. Each assignment to tb.Text
    ''' changes the text and so raises TextChanged again, and that nested call does the remaining
    ''' checks; this is why the correcting branches simply exit.
    ''' </summary>
    Private Sub Tbx_AktuellerLauf_TextChanged(sender As Object, e As EventArgs) Handles tbx_AktuellerLauf.TextChanged

        Try
            Dim tb As TextBox
            tb = CType(sender, TextBox)
            Dim lauf As Integer

            ' Text that is not an integer, such as an empty box or "2.5", is replaced by 1. The
            ' replacement re-enters this handler with valid text.
            If Not Integer.TryParse(tb.Text, lauf) Then
                tb.Text = 1
                Exit Sub
            Else
                TextDurchsuchen(tb)

                ' Compares the rounded integer with the floating value. A text that converts to a
                ' fractional number is replaced by its whole part and checked again on re-entry.
                If CInt(tb.Text) / 1 <> CDbl(tb.Text) Then
                    tb.Text = CLng(tb.Text) \ 1
                    Exit Sub
                End If

                ' The limits are applied only once the application is marked open, so values
                ' loaded during start-up are not clamped.
                If APPSetting.APP_Open = True Then
                    Dim anzahl As Integer
                    ' Val gives 0 for non-numeric text. With 4 places in one direction and 3 in
                    ' the other, anzahl is 12, and an entry of 15 is cut back to 12.
                    anzahl = CInt(Val(tbx_SpannplatzRichtungAnzahlDerVersaetze.Text)) * CInt(Val(tbx_ReihenRichtungAnzahlDerVersaetze.Text))
                    ' When there is no grid (anzahl 0), no upper limit is applied. When the value
                    ' is clamped, the part count is updated by the nested call that the clamp
                    ' triggers.
                    If anzahl >= 1 AndAlso CInt(tb.Text) > anzahl Then
                        tb.Text = anzahl
                    Else
                        ' The part-count handler is detached while PartsCount is written, so its
                        ' own clamping does not run against a half-updated run value. It is
                        ' attached again right after.
                        RemoveHandler tbx_AnzahlDerTeile.TextChanged, AddressOf Tbx_AnzahlDerTeile_TextChanged 'eventhandler entfernen
                        tbx_AnzahlDerTeile.Text = PartsCount()
                        AddHandler tbx_AnzahlDerTeile.TextChanged, AddressOf Tbx_AnzahlDerTeile_TextChanged 'eventhandler wieder hinzufügen
                    End If
                    ' A run of 0 is raised to 1, because run numbers start at 1.
                    If CInt(tb.Text) = 0 Then
                        tb.Text = 1
                    End If
                    ' The fixture-place display is refreshed only while no measurement job is
                    ' running.
                    If MessauftragLaeuft = False Then StatusFixturePlaces()
                    APPSetting.StartPlatz = CInt(tb.Text)

                    tb.Refresh()
                    tb.Focus()
                End If
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try

    End Sub

    ''' <summary>
    ''' Keeps tbx_AnzahlDerTeile a whole number that does not exceed the places left from the
    ''' current run, as computed by PartsCount.
    ''' </summary>
    Private Sub Tbx_AnzahlDerTeile_TextChanged(sender As Object, e As EventArgs) Handles tbx_AnzahlDerTeile.TextChanged
        Try
            Dim tb As TextBox
            Dim anzahl As Integer
            tb = CType(sender, TextBox)

            ' IsNumeric accepts decimals, so the fraction check below matters here. For example,
            ' "2.5" becomes CLng(2.5) = 2, 2 differs from 2.5, and the text is rewritten to "2"
            ' and checked again.
            If Not IsNumeric(tb.Text) Then
                tb.Text = 1
                Exit Sub
            Else
                TextDurchsuchen(tb)

                If CLng(tb.Text) / 1 <> CDbl(tb.Text) Then
                    tb.Text = CLng(tb.Text) \ 1
                    Exit Sub
                End If
                If APPSetting.APP_Open = True Then
                    anzahl = PartsCount()
                    ' Clamping happens only when at least one place is left. With 8 places left,
                    ' an entry of 10 becomes 8.
                    If CDbl(tb.Text) > anzahl Then
                        If anzahl >= 1 Then
                            tb.Text = anzahl
                        End If
                    End If
                    ' An entry of 0 is replaced by all remaining places, so clearing the count to
                    ' zero means "measure the rest".
                    If CDbl(tb.Text) = 0 Then
                        tb.Text = anzahl
                    End If
                    If MessauftragLaeuft = False Then StatusFixturePlaces()
                    tb.Refresh()
                    tb.Focus()
                End If
            End If

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Returns how many places remain, the current run included: rows × columns + 1 − current run.
    ''' For example, 4 × 3 with run 5 gives 12 + 1 − 5 = 8. Empty boxes count as 0. Any conversion
    ''' error, such as an overflow in CInt, returns 0.
    ''' </summary>
    Private Function PartsCount() As Integer
        Try
            Dim spannplatz As Integer = CInt(Val(tbx_SpannplatzRichtungAnzahlDerVersaetze.Text))
            Dim reihen As Integer = CInt(Val(tbx_ReihenRichtungAnzahlDerVersaetze.Text))
            Dim lauf = CInt(Val(tbx_AktuellerLauf.Text))
            Dim Anzahl = (((spannplatz * reihen) + 1) - lauf)
            Return Anzahl
        Catch ex As Exception
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' A row offset that does not parse as a Double is replaced by 1. The replacement re-enters
    ''' this handler with valid text.
    ''' </summary>
    Private Sub Tbx_ReihenRichtungOffset_TextChanged(sender As Object, e As EventArgs) Handles tbx_ReihenRichtungOffset.TextChanged
        Try

            Dim tb As TextBox
            tb = CType(sender, TextBox)
            Dim strng As Double

            If Not Double.TryParse(tb.Text, strng) Then
                tb.Text = 1
                Exit Sub
            Else
                TextDurchsuchen(tb)
                tb.Focus()
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' One handler serves all three start-offset boxes. The sender decides which setting is
    ''' updated.
    ''' </summary>
    Private Sub TbStartOffset_TextChanged(sender As Object, e As EventArgs) Handles tbx_StartOffsetX.TextChanged, tbx_StartOffsetY.TextChanged, tbx_StartOffsetZ.TextChanged
        Dim tb As TextBox
        tb = CType(sender, TextBox)
        CalculateStartOffsets(tb)

    End Sub

    ''' <summary>
    ''' Unparsable text is set to 0. That assignment re-raises TextChanged and so calls this method
    ''' again with "0" before the current call continues. The box is matched by reference to pick
    ''' the X, Y or Z setting. TryParse and Parse both use the current culture, so any text accepted
    ''' by the check also parses here.
    ''' </summary>
    Private Sub CalculateStartOffsets(tb As TextBox)
        Try
            Dim strng As Double
            If Not Double.TryParse(tb.Text, strng) Then
                tb.Text = 0
            End If
            If tb Is tbx_StartOffsetX Then
                APPSetting.StartOffsetX = Double.Parse(tb.Text)
            ElseIf tb Is tbx_StartOffsetY Then
                APPSetting.StartOffsetY = Double.Parse(tb.Text)
            ElseIf tb Is tbx_StartOffsetZ Then
                APPSetting.StartOffsetZ = Double.Parse(tb.Text)
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Restarts PC-DMIS once per timer firing. The timer is stopped first so it does not tick again
    ''' while the close and restart are under way. The restart itself runs on AsyncWorker so the UI
    ''' thread is not blocked.
    ''' </summary>
    Private Sub TimerCloseProcess_Tick(sender As Object, e As EventArgs) Handles TimerCloseProcess.Tick
        Try
            If InvokeRequired = True Then
                Invoke(Sub() TimerCloseProcess.Stop())
            Else
                TimerCloseProcess.Stop()
            End If
            Dim PCDMisLRN As New Engine_PCDLRN.PCDMIS
            Dim closed = PCDMisLRN.ClosePCDMISProces(APPSetting.FolderAlleUserEinstellungen, PCD.App)
            ' RunWorkerAsync throws when the worker is still busy. The Catch below then stops the
            ' timer and logs the error.
            AsyncWorker.RunWorkerAsync()
        Catch ex As Exception
            TimerCloseProcess.Stop()
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Runs on a background thread: starts a new PC-DMIS process with the all-users settings folder
    ''' and the configured visibility, waits 200 ms, then waits for readiness and binds
    ''' PartPrograms. Finally it closes the wait form and starts TimerAfterPCDMISStart on the UI
    ''' thread.
    ''' </summary>
    Private Sub AsyncWorker_DoWork(sender As Object, e As DoWorkEventArgs) Handles AsyncWorker.DoWork
        Try
            AsyncWorker.CancelAsync()

            Dim MyPcd = New PCDMIS()

            App = PCD.App ' setting variable after opening a file using file >open. If not done the variable will become invalid

            PCD.App = MyPcd.StartPCDMISProces(APPSetting.FolderAlleUserEinstellungen, Not APPSetting.PCDMIS_Unsichtbar, Nothing, False)

            Dim t = Task.Delay(200)
            t.Wait()

            If PCD.App IsNot Nothing Then

                PCD.App.WaitUntilReady(300)
                PCD.Parts = PCD.App.PartPrograms

                'Programm wird unsichtbar, das verursacht Probleme mit PCDsuche und beim Teach//Auta, Fenster geht im Hintergrund auf, gut um unsichtbar zu arbeiten
                PCD.App.Visible = Not APPSetting.PCDMIS_Unsichtbar


            End If

            ' A wait time of 0 or less is raised to 1 second, so the timer interval is at least
            ' 1000 ms.
            If APPSetting.WaitTimeOnStartPCDMIS <= 0 Then APPSetting.WaitTimeOnStartPCDMIS = 1

            ' DoWork runs on a thread pool thread, so this branch closes the wait form and starts
            ' the form timer through the UI thread whenever the form handle exists.
            If Me.InvokeRequired Then
                Me.Invoke(Sub()


                              FrmWarten.Close()
                              ' The setting is in seconds. For example, a value of 10 gives an
                              ' interval of 10000 ms.
                              TimerAfterPCDMISStart.Interval = APPSetting.WaitTimeOnStartPCDMIS * 1000
                              TimerAfterPCDMISStart.Start()


                          End Sub)
            Else


                ' Reached on the UI thread, or before the form handle exists. The same
                ' close-and-start steps then run directly.
                FrmWarten.Close()

                ' Pcdmis ist evtl noch nicht ganz eingefahren' warten  Standartzeit 10 sekunden dann geht es in der interface weiter

                TimerAfterPCDMISStart.Interval = APPSetting.WaitTimeOnStartPCDMIS * 1000
                TimerAfterPCDMISStart.Start()

            End If

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Prepares and starts one measurement run for the current run type (Einfachlauf, Mehrfachlauf
    ''' or Palettenlauf). It may be called from a worker thread, so every UI change goes through
    ''' Invoke when InvokeRequired is True.
    ''' </summary>
    Public Sub MessungVorbereiten()
        ' The name of this method is used to tag the debug log entries written below.
        Dim currentMethod As String = New StackTrace().GetFrame(0).GetMethod().Name

        Try
            CloseForm(FrmContext)
            If FrmWarten.IsHandleCreated Then FrmWarten.Close()
            PcdWinExecDlghWnd = -1000

            ' With an empty path string, GetObject asks COM for an object of the
            ' PCDLRN.Application class rather than one bound to a file. Everything below runs only
            ' if that call yields an object.
            PCD.App = GetObject("", "PCDLRN.Application")
            If PCD.App IsNot Nothing Then
                PCD.Parts = PCD.App?.PartPrograms
                PCD.App.Visible = Not APPSetting.PCDMIS_Unsichtbar

                If APPSetting.Lauftyp = "Palettenlauf" Then
                    Dim iniFile As String = Path.Combine(APPSetting.FolderAlleUserEinstellungen, "ForTestReleasedList.ini")

                    If DebugMode Then
                        WriteLogFile($"PRC: {currentMethod}; File <{iniFile}> exists = {File.Exists(iniFile)}", "MessungVorbereiten")
                        WriteLogFile($"PRC: {currentMethod}; Pallet Places at start of measurement = {If(PalletPlaces IsNot Nothing, String.Join("; ", PalletPlaces), "Nothing")}", "MessungVorbereiten")
                    End If

                    ' The pallet grid size is read from ForTestReleasedList.ini with 1 as the
                    ' default for each value. For example, 3 rows × 4 columns gives 12 positions.
                    Dim anzahlReihen As Integer = CInt(IniRead("Settings", "RowCount", 1, iniFile))
                    Dim anzahlSpalten As Integer = CInt(IniRead("Settings", "ColumnCount", 1, iniFile))
                    Dim anzahlPositionen As Integer = anzahlReihen * anzahlSpalten

                    If PalletPlaces Is Nothing Then PalletPlaces = New List(Of Integer)
                    ' An empty list is filled by GetPalletPlaces. If the last position, such as
                    ' 12, is not among the places found, −1 is appended as a marker. A call that
                    ' finds nothing therefore leaves the list as just {−1}.
                    If PalletPlaces?.Count <= 0 Then
                        GetPalletPlaces()
                        If PalletPlaces?.Contains(anzahlPositionen) = False Then
                            PalletPlaces.Add(-1)
                        End If
                    End If
                    If PalletPlaces?.Count > 0 Then
                        ' For example, the list {2, 5, −1} starts at place 2, while {−1} alone
                        ' sets the run to the last position, such as 12.
                        If PalletPlaces(Index:=0) = -1 Then
                            'This represent the last XOR Special-Mode
                            APPSetting.AktuellerLaufPalette = anzahlPositionen
                        Else
                            APPSetting.AktuellerLaufPalette = PalletPlaces(Index:=0)

                            If InvokeRequired Then
                                ' Writing the run box raises Tbx_AktuellerLauf_TextChanged, which
                                ' validates the place and updates StartPlatz and the part count.
                                Invoke(Sub() tbx_AktuellerLauf.Text = PalletPlaces(Index:=0))

                            Else
                                tbx_AktuellerLauf.Text = PalletPlaces(Index:=0)
                            End If
                        End If
                    End If
                End If

                ' A run is allowed while the start counter is below ShutDownCounter, after a
                ' requested process restart, or when ShutDownCounter is 0, meaning no limit. For
                ' example, with a limit of 5, the fifth start raises the counter to 5, and the
                ' next call stops all timers instead.
                If APPSetting.PartProgramStartCounter < APPSetting.ShutDownCounter OrElse APPSetting.PCDLRNProcessRestart OrElse APPSetting.ShutDownCounter = 0 Then
                    ' The restart flag is cleared so that one restart request allows exactly one
                    ' extra run.
                    APPSetting.PCDLRNProcessRestart = False

                    APPSetting.PartProgramStartCounter += 1
                    AnzahlDerOOTMerkmale = 0
                    SetTimerBarcodeActiviertFalse()

                    Select Case APPSetting.Lauftyp
                        Case "Einfachlauf"
                            ' Each run type updates the status bar and locks its controls. The
                            ' Invoke and direct branches perform the same steps.
                            If InvokeRequired Then
                                Invoke(Sub()
                                           BereicheVorMessungSperren()
                                           StatusText.Text = MessauftragWirdAusgefuehrt
                                           StatusText.BackColor = Color.FromArgb(19, 46, 53)
                                           tooStatus.BackColor = Color.FromArgb(19, 46, 53)
                                       End Sub)
                            Else
                                BereicheVorMessungSperren()
                                StatusText.Text = MessauftragWirdAusgefuehrt
                                StatusText.BackColor = Color.FromArgb(19, 46, 53)
                                tooStatus.BackColor = Color.FromArgb(19, 46, 53)
                            End If

                        Case "Mehrfachlauf"
                            If InvokeRequired Then
                                Invoke(Sub()
                                           AktuellesProgrammLesen()

                                           ' The multi-run grid scrolls so the current run stays
                                           ' in view. Runs up to 9 show the top rows, and run 15
                                           ' makes row 6 the first row displayed.
                                           Select Case AktuellerLauf
                                               Case <= 9
                                                   dgvMessauftragMehrfachlauf.FirstDisplayedScrollingRowIndex = 0
                                               Case Else
                                                   dgvMessauftragMehrfachlauf.FirstDisplayedScrollingRowIndex = AktuellerLauf - 9
                                           End Select

                                           StatusText.Text = MessauftragWirdAusgefuehrt
                                           StatusText.BackColor = Color.LightYellow
                                           tooStatus.BackColor = Color.LightYellow
                                           ObjectEnabled(tbxBarkodeStart, False)
                                           ObjectEnabled(MenueBarcodeFileReadingActivate, False)
                                       End Sub)
                            Else
                                AktuellesProgrammLesen()

                                Select Case AktuellerLauf
                                    Case <= 9
                                        dgvMessauftragMehrfachlauf.FirstDisplayedScrollingRowIndex = 0
                                    Case Else
                                        dgvMessauftragMehrfachlauf.FirstDisplayedScrollingRowIndex = AktuellerLauf - 9
                                End Select

                                StatusText.Text = MessauftragWirdAusgefuehrt
                                StatusText.BackColor = Color.LightYellow
                                tooStatus.BackColor = Color.LightYellow
                                ObjectEnabled(tbxBarkodeStart, False)
                                ObjectEnabled(MenueBarcodeFileReadingActivate, False)
                            End If

                        Case "Palettenlauf"
                            If InvokeRequired Then
                                Invoke(Sub()
                                           AktuellesProgrammUndFreigabeLesenPalettenlauf(dgvFictureAssignment)

                                           StatusText.Text = MessauftragWirdAusgefuehrt
                                           StatusText.BackColor = Color.LightYellow
                                           tooStatus.BackColor = Color.LightYellow
                                           ' The pause button is shown only for the first program
                                           ' of a pallet run.
                                           If PalettenLaufErstesProgramm Then
                                               butPause.Visible = True
                                           End If
                                           ObjectEnabled(tbxBarkodeStart, False)
                                           ObjectEnabled(MenueBarcodeFileReadingActivate, False)
                                       End Sub)
                            Else
                                AktuellesProgrammUndFreigabeLesenPalettenlauf(dgvFictureAssignment)

                                StatusText.Text = MessauftragWirdAusgefuehrt
                                StatusText.BackColor = Color.LightYellow
                                tooStatus.BackColor = Color.LightYellow
                                If PalettenLaufErstesProgramm Then
                                    butPause.Visible = True
                                End If
                                ObjectEnabled(tbxBarkodeStart, False)
                                ObjectEnabled(MenueBarcodeFileReadingActivate, False)
                            End If
                    End Select
                    FensterStatus = ""
                    ' Maps the PC-DMIS window state to a text (0, 1 or 2). A minimized window is
                    ' maximized again. Any other value leaves FensterStatus empty.
                    Select Case PCDMIS_WindowState()
                        Case 0
                            FensterStatus = "Normal"
                        Case 1
                            FensterStatus = "Minimiert"
                            PCD.App.Maximize()
                        Case 2
                            FensterStatus = "Maximiert"
                    End Select

                    If APPSetting.WirdGemessen Then
                        ' With an empty program path, nothing further is started in this branch.
                        If ProgrammVerzeichnis <> "" Then
                            ' A missing program file ends the job: the measuring flag is cleared,
                            ' the user is told, the status turns red and the locked areas are
                            ' released before returning.
                            If Not File.Exists(ProgrammVerzeichnis) Then
                                APPSetting.WirdGemessen = False
                                If InvokeRequired Then
                                    Invoke(Sub()
                                               InfoProgrammNichtGefunden(ProgrammVerzeichnis)
                                               StatusText.Text = MessauftragWurdeUnterbrochen
                                               StatusText.BackColor = Color.LightCoral
                                               tooStatus.BackColor = Color.LightCoral
                                               BereicheNachMessungFreigeben()
                                               MRNotFound = False
                                           End Sub)
                                Else
                                    InfoProgrammNichtGefunden(ProgrammVerzeichnis)
                                    StatusText.Text = MessauftragWurdeUnterbrochen
                                    StatusText.BackColor = Color.LightCoral
                                    tooStatus.BackColor = Color.LightCoral
                                    BereicheNachMessungFreigeben()
                                    MRNotFound = False
                                End If
                                Exit Sub
                            Else
                                Select Case APPSetting.Lauftyp
                                    Case "Einfachlauf"
                                        ResetDgvColor(dgvMessauftragEinzell)

                                        APPSetting.ProgrammQuelle = ProgrammVerzeichnis
                                        FrmWarten.Show()

                                        ' On the first re-measure of a pallet run, loading is
                                        ' skipped and the flag is cleared, so only that single run
                                        ' takes the shortcut.
                                        If Not APPSetting.ErsterLaufBeimNachmessenImPalettenlauf Then
                                            Dim schliessen = AlleProgrammeGeschlossen()

                                            If APPSetting.MessungMitLokalerProgrammKopie = True Then ProgrammKopieBereitstellen(ProgrammVerzeichnis)

                                            ' If the part program fails to load, the job is reset
                                            ' and the method returns before any timer or program
                                            ' start.
                                            If LoadRoutine(ProgrammVerzeichnis, False) = False Then
                                                ResetJob()
                                                Exit Sub
                                            End If
                                            ' Waits 100 ms after loading before the add-ons that
                                            ' are configured for after the part program opens are
                                            ' run.
                                            Sleep(100)
                                            Dim EntryPointAfterPartProgramWasOpen = RunAddOns(APPSetting.UseAddOns.UseAddOnAfterPartProgramWasOpen.Use, APPSetting.UseAddOns.UseAddOnAfterPartProgramWasOpen.ListOfUsedMethod, Lng.KommentareFuerMSGBOX(102), "After Part Program Was Open")
                                        Else
                                            APPSetting.ErsterLaufBeimNachmessenImPalettenlauf = False
                                        End If

                                        ' A new 100 ms System.Timers.Timer is created and started
                                        ' for each run.
                                        TimerActivateMachineEvents = New System.Timers.Timer With {
                                        .Interval = 100
                                        }
                                        TimerActivateMachineEvents.Start()

                                        ' The run's configuration file sits next to the part
                                        ' program with a .cfg extension, so Part.prg gives
                                        ' Part.cfg.
                                        If PCD.Part IsNot Nothing Then CfgFile.Single_ = Path.ChangeExtension(PCD.Part.FullName, ".cfg")

                                        If FrmWarten?.IsHandleCreated Then FrmWarten.Close()
                                        ' When handing over is enabled and the .cfg file exists,
                                        ' the variable dialog is shown modally. This path does not
                                        ' call ProgrammStart here. Otherwise the run-type and
                                        ' barcode variables are written and the program starts at
                                        ' once.
                                        If APPSetting.UebergebenImEinzelllauf AndAlso File.Exists(CfgFile.Single_) Then
                                            Dim FrmEinzellaufVariablen As New FrmVariableEinzelUndMehrfachlaufEinrichten()
                                            If InvokeRequired Then
                                                Invoke(Sub() FrmEinzellaufVariablen.ShowDialog())
                                            Else
                                                FrmEinzellaufVariablen.ShowDialog()
                                            End If
                                        Else
                                            LaufTypUndBarcodeStringVariableschreiben()
                                            ProgrammStart()
                                        End If

                                    Case "Mehrfachlauf"

                                        Dim schliessen = AlleProgrammeGeschlossen()

                                        APPSetting.ProgrammQuelle = ProgrammVerzeichnis

                                        If APPSetting.MessungMitLokalerProgrammKopie = True Then ProgrammKopieBereitstellen(ProgrammVerzeichnis)

                                        If LoadRoutine(ProgrammVerzeichnis, False) = False Then
                                            ResetJob()
                                            Exit Sub
                                        End If
                                        Sleep(100)
                                        Dim EntryPointAfterPartProgramWasOpen = RunAddOns(APPSetting.UseAddOns.UseAddOnAfterPartProgramWasOpen.Use, APPSetting.UseAddOns.UseAddOnAfterPartProgramWasOpen.ListOfUsedMethod, Lng.KommentareFuerMSGBOX(102), "After Part Program Was Open")

                                        TimerActivateMachineEvents = New System.Timers.Timer With {
                                        .Interval = 100
                                        }
                                        TimerActivateMachineEvents.Start()

                                        ' LesenUm is set before
                                        ' VariablenUndEinstellungenEinfachlauf, which reads the
                                        ' variables and settings for this program.
                                        LesenUm = "Uebernehmen"

                                        VariablenUndEinstellungenEinfachlauf(ProgrammVerzeichnis, APPSetting.ProgrammQuelle)
                                        CfgFile.Multi_ = Path.ChangeExtension(APPSetting.ProgrammQuelle, ".cfg")

                                        ' And evaluates both operands, so File.Exists is checked
                                        ' even when handing over is disabled.
                                        If APPSetting.UebergebenImMehrfachlauf = True And File.Exists(CfgFile.Multi_) Then

                                            If GesetztVariablen IsNot Nothing Then
                                                ' Row 0 of LaufvariablenPalettenlauf receives the
                                                ' first column of GesetztVariablen, which is
                                                ' AnzahlDerVariablen values.
                                                ReDim LaufvariablenPalettenlauf(0, AnzahlDerVariablen - 1)
                                                For i As Integer = 0 To AnzahlDerVariablen - 1
                                                    LaufvariablenPalettenlauf(0, i) = GesetztVariablen(i, 0)
                                                Next
                                            End If

                                            If GesetztBereiche IsNot Nothing Then
                                                ' The selected areas are copied into a new array of
                                                ' the same length before VariablenImProgrammErsetzen
                                                ' uses them.
                                                ReDim AuflistungDerAuswahlDerChckBoxen(GesetztBereiche.Count - 1)
                                                For i As Integer = 0 To GesetztBereiche.Count - 1
                                                    AuflistungDerAuswahlDerChckBoxen(i) = GesetztBereiche(i)
                                                Next
                                            End If

                                            VariablenImProgrammErsetzen()
                                            If Me.InvokeRequired = False Then
                                                Pic_Gruppe.Image = GetBictureFromCFGFile(CfgFile.Multi_)
                                            ElseIf Me.InvokeRequired Then
                                                Invoke(Sub() Pic_Gruppe.Image = GetBictureFromCFGFile(CfgFile.Multi_))
                                            End If

                                        End If

                                        If Me.InvokeRequired = False Then
                                            Me.Show()
                                        ElseIf Me.InvokeRequired Then
                                            Invoke(Sub() Me.Show())
                                        End If

                                        ' The run-type and barcode variables are written and the
                                        ' program variables are set before ProgrammStart, so the
                                        ' run sees the current values.
                                        LaufTypUndBarcodeStringVariableschreiben()
                                        VariableInsProgrammSchreiben()

                                        ProgrammStart()

                                    Case "Palettenlauf"

                                        ' A pallet run does not load here. Loading and start are
                                        ' left to TimerLaufFreigabePalettenlauf.
                                        If Me.InvokeRequired Then
                                            Invoke(Sub() TimerLaufFreigabePalettenlauf.Start())
                                        Else
                                            TimerLaufFreigabePalettenlauf.Start()
                                        End If

                                End Select
                            End If
                        End If
                    Else

                        ' When no measurement is active, TimerProgrammLaufEnde takes over the
                        ' end-of-run handling.
                        If InvokeRequired Then
                            Invoke(Sub() TimerProgrammLaufEnde.Start())
                        Else
                            TimerProgrammLaufEnde.Start()
                        End If

                    End If
                Else
                    ' When the start-counter limit is reached and no restart is pending, all
                    ' timers are stopped, which ends the cycle of runs.
                    If InvokeRequired Then
                        Invoke(Sub() StopAllTimers())
                    Else
                        StopAllTimers()
                    End If
                End If
            End If
        Catch ex As Exception
            ' Any failure is logged with its stack trace, and the job state is left as it was at
            ' the point of failure.
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

End Class
