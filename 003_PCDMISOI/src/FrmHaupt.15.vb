Imports System.IO
Imports System.Threading

Partial Public Class FrmHaupt
    Inherits Form

#Region "Declarations"


#End Region

#Region "Funktionen und Subs"

    ''' <summary>
    ''' Prepares and starts one measurement pass. It attaches to the measuring software, resolves
    ''' the current pallet place for pallet runs, and checks the start counter. It then locks the UI
    ''' for the run type, checks probe calibration and opens and starts the part program. Once the
    ''' counter limit is reached it hands over to StopAllTimers instead. RestartAllTimers calls this
    ''' method again after a restart. Exceptions are only logged, so a failure part way through
    ''' leaves the UI in whatever state it had reached.
    ''' </summary>
    Public Sub MessungVorbereiten()

        ' Frame 0 of a fresh stack trace is this method itself, so lPRC holds its name for use as
        ' the prefix in the log lines below.
        Dim lPRC = New StackTrace().GetFrame(0).GetMethod.Name

        Try

            ' Any open context form and the waiting form are closed before a new run begins, so
            ' they do not stay over the measuring software.
            mdlContext.CloseForm(FrmContext)

            'Nun das Warten-Form schließen
            If FrmWarten.IsHandleCreated Then
                FrmWarten.Close()
            End If

            PcdWinExecDlghWnd = -1000

            ' GetObject with an empty path and the class name yields an instance of the automation
            ' server. If none comes back, the method leaves before any run state or UI is touched.
            PCD.App = CType(GetObject("", "PCDLRN.Application"), PCDLRN.Application)

            If PCD.App Is Nothing Then

                Exit Sub
            End If
            ' The part program collection is cached in PCD.Parts, and the application window is
            ' shown unless the setting asks for it to stay hidden.
            PCD.Parts = PCD.App?.PartPrograms
            PCD.App.Visible = Not APPSetting.PCDMIS_Unsichtbar

            ' Pallet run only: the number of places on the pallet is RowCount times ColumnCount
            ' from the ini file, each defaulting to 1. For example, 3 rows and 4 columns give
            ' ArrayLength 12, the last place number.
            If APPSetting.Lauftyp = "Palettenlauf" Then

                Dim iniFile As String = Path.Combine(APPSetting.FolderAlleUserEinstellungen, "ForTestReleasedList.ini")

                If DebugMode Then

                    WriteLogFile($"PRC: {lPRC}; File <{iniFile}> exists = {File.Exists(iniFile)}", NameOf(MessungVorbereiten))

                    WriteLogFile($"PRC: {lPRC}; Pallet Places at start of measurement = {If(PalletPlaces IsNot Nothing, String.Join("; ", PalletPlaces), "Nothing")}", NameOf(MessungVorbereiten))

                End If

                ' A non-numeric entry in the ini file makes CInt throw, and the outer Catch then
                ' ends the whole preparation after logging.
                Dim RowCount As Integer = CInt(IniRead("Settings", "RowCount", 1, iniFile))
                Dim ColumnCount As Integer = CInt(IniRead("Settings", "ColumnCount", 1, iniFile))
                Dim ArrayLength As Integer = RowCount * ColumnCount

                ' The list is created first so that the Count tests below never run on Nothing.
                If PalletPlaces Is Nothing Then PalletPlaces = New List(Of Integer)

                ' The places are only fetched again when the list is empty, so a list left from an
                ' earlier pass keeps its order. When GetPalletPlaces returns no entry for the last
                ' place, -1 is appended as a marker. For example, {2, 5} with ArrayLength 12
                ' becomes {2, 5, -1}.
                If Not PalletPlaces?.Count > 0 Then

                    GetPalletPlaces()

                    If Not PalletPlaces?.Contains(ArrayLength) Then PalletPlaces.Add(-1)

                End If

                ' The first entry is the place measured now. A leading -1 maps to the last place:
                ' a list {-1} with ArrayLength 12 sets AktuellerLaufPalette to 12. Only the other
                ' branch also writes the place number into the text box.
                If PalletPlaces?.Count > 0 Then

                    If PalletPlaces(0) = -1 Then

                        APPSetting.AktuellerLaufPalette = ArrayLength

                    Else

                        APPSetting.AktuellerLaufPalette = PalletPlaces(0)

                        'Fill Current Run Period of "Settings"
                        If Me.InvokeRequired = True Then
                            ' The handler can run off the UI thread, so the text box is written
                            ' through Invoke. The Integer is converted to text by assignment.
                            Me.Invoke(CType(Sub() tbx_AktuellerLauf.Text = PalletPlaces(0), MethodInvoker))
                        Else
                            tbx_AktuellerLauf.Text = PalletPlaces(0)
                        End If

                    End If

                End If


            End If

            ' This is the restart gate. The run goes on while fewer programs have been started
            ' than ShutDownCounter allows, when a restart has just been flagged, or when
            ' ShutDownCounter is 0, which means no limit. For example, with ShutDownCounter 5 and
            ' PartProgramStartCounter already 5, the else branch stops all timers.
            ' RestartAllTimers later resets the counter to 0.
            If (APPSetting.PartProgramStartCounter < APPSetting.ShutDownCounter OrElse APPSetting.PCDLRNProcessRestart = True OrElse APPSetting.ShutDownCounter = 0) Then

                ' The restart flag is cleared and the counter is raised on every pass, so the next
                ' check counts this start. The out-of-tolerance count starts from zero for each
                ' run.
                APPSetting.PCDLRNProcessRestart = False
                APPSetting.PartProgramStartCounter += 1
                AnzahlDerOOTMerkmale = 0

                SetTimerBarcodeActiviertFalse()

                ' The UI is locked and the status is set per run type. Each case repeats the same
                ' block for the Invoke path and for the direct path, so edits must be made in both
                ' copies.
                Select Case APPSetting.Lauftyp

                    Case "Einfachlauf"

                        If Me.InvokeRequired Then
                            Me.Invoke(CType(Sub()
                                                BereicheVorMessungSperren()

                                                StatusText.Text = MessauftragWirdAusgefuehrt
                                                StatusText.BackColor = Color.FromArgb(19, 46, 53)
                                                tooStatus.BackColor = Color.FromArgb(19, 46, 53)
                                            End Sub, MethodInvoker))
                        Else
                            BereicheVorMessungSperren()

                            StatusText.Text = MessauftragWirdAusgefuehrt
                            StatusText.BackColor = Color.FromArgb(19, 46, 53)
                            tooStatus.BackColor = Color.FromArgb(19, 46, 53)

                        End If

                    Case "Mehrfachlauf"

                        If Me.InvokeRequired Then
                            Me.Invoke(CType(Sub()

                                                mdlMehrfacherLauf.AktuellesProgrammLesen()

                                                With dgvMessauftragMehrfachlauf
                                                    ' Keeps the current run in view in the grid. Up to
                                                    ' row 9 the grid shows the top. Beyond that, the
                                                    ' first visible row is AktuellerLauf minus 9, so run
                                                    ' 14 shows rows from 5 onward with the current row
                                                    ' tenth from the top.
                                                    If AktuellerLauf <= 9 Then
                                                        .FirstDisplayedScrollingRowIndex = 0
                                                    Else
                                                        .FirstDisplayedScrollingRowIndex = AktuellerLauf - 9
                                                    End If
                                                End With

                                                StatusText.Text = MessauftragWirdAusgefuehrt
                                                StatusText.BackColor = Color.LightYellow
                                                tooStatus.BackColor = Color.LightYellow

                                                ObjectEnabled(tbxBarkodeStart, False)
                                                ObjectEnabled(MenueBarcodeFileReadingActivate, False)

                                            End Sub, MethodInvoker))
                        Else

                            mdlMehrfacherLauf.AktuellesProgrammLesen()

                            With dgvMessauftragMehrfachlauf
                                If AktuellerLauf <= 9 Then
                                    .FirstDisplayedScrollingRowIndex = 0
                                Else
                                    .FirstDisplayedScrollingRowIndex = AktuellerLauf - 9
                                End If
                            End With

                            StatusText.Text = MessauftragWirdAusgefuehrt
                            StatusText.BackColor = Color.LightYellow
                            tooStatus.BackColor = Color.LightYellow

                            ObjectEnabled(tbxBarkodeStart, False)
                            ObjectEnabled(MenueBarcodeFileReadingActivate, False)

                        End If

                    ' Reads the current program and its release for the pallet run. The pause
                    ' button is only made visible when this is the first program of the pallet
                    ' run.
                    Case "Palettenlauf"

                        If Me.InvokeRequired Then
                            Me.Invoke(CType(Sub()

                                                '20210201 Bereich vorher "AktuellesProgrammUndFreigabeLesenMehrfachlauf" angepasst zu Palettenlauf
                                                mdlPalettenLauf.AktuellesProgrammUndFreigabeLesenPalettenlauf(dgvFictureAssignment)

                                                StatusText.Text = MessauftragWirdAusgefuehrt
                                                StatusText.BackColor = Color.LightYellow
                                                tooStatus.BackColor = Color.LightYellow

                                                If PalettenLaufErstesProgramm Then
                                                    butPause.Visible = True
                                                End If

                                                ObjectEnabled(tbxBarkodeStart, False)
                                                ObjectEnabled(MenueBarcodeFileReadingActivate, False)

                                            End Sub, MethodInvoker))
                        Else
                            '20210201 Bereich vorher "AktuellesProgrammUndFreigabeLesenMehrfachlauf" angepasst zu Palettenlauf
                            mdlPalettenLauf.AktuellesProgrammUndFreigabeLesenPalettenlauf(dgvFictureAssignment)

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

                ' Records the window state of the measuring software before the run. A minimised
                ' window is maximised so the run is visible.
                FensterStatus = ""

                Select Case PCDMIS_WindowState()

                    Case PCDMIS_WindowState.Normal
                        FensterStatus = "Normal"

                    Case PCDMIS_WindowState.Minimiert
                        FensterStatus = "Minimiert"

                        PCD.App.Maximize()

                    Case PCDMIS_WindowState.Maximiert
                        FensterStatus = "Maximiert"

                End Select

                ' The probe calibration check gets a list holding only the selected program path.
                ' Pallet runs skip this check. When calibration is required, the run ends with the
                ' interrupted status and the UI is released again.
                Dim listOfFolders As New List(Of String) From {
                    ProgrammVerzeichnis
                }

                If Not APPSetting.Lauftyp.Equals("Palettenlauf", StringComparison.OrdinalIgnoreCase) AndAlso ProbeValidation.AbortIfCalibrationRequired(listOfFolders) Then

                    AbortMeasurement()

                    Exit Sub

                End If

                ' When WirdGemessen is false no program is loaded. TimerProgrammLaufEnde is
                ' started instead.
                If APPSetting.WirdGemessen = True Then 'Wird weiter an PCDMIS übergeben

                    'Wird vom Bediener ausgewählt in der Collectionbox und übergibt die Quelle!
                    If ProgrammVerzeichnis <> "" Then

                        ' A missing program file clears WirdGemessen, tells the operator which
                        ' path was not found, and aborts with the UI released.
                        If File.Exists(ProgrammVerzeichnis) = False Then

                            APPSetting.WirdGemessen = False

                            MRNotFound = False

                            If Me.InvokeRequired Then
                                Me.Invoke(CType(Sub()
                                                    InfoProgrammNichtGefunden(ProgrammVerzeichnis)
                                                    AbortMeasurement()
                                                End Sub, MethodInvoker))
                            Else
                                InfoProgrammNichtGefunden(ProgrammVerzeichnis)
                                AbortMeasurement()
                            End If

                            Exit Sub

                        Else

                            ' ProgrammVerzeichnis is the source chosen by the operator. Each run
                            ' type takes its own path from here to the program start.
                            Select Case APPSetting.Lauftyp

                                Case "Einfachlauf"

                                    ' The single run grid colours are reset, and the source path
                                    ' is kept in ProgrammQuelle before the waiting form is shown.
                                    ResetDgvColor(dgvMessauftragEinzell)

                                    APPSetting.ProgrammQuelle = ProgrammVerzeichnis

                                    FrmWarten.Show()

                                    ' On the first run of a re-measurement inside a pallet run,
                                    ' the program is taken to be already open. Loading is skipped
                                    ' and the flag is cleared once, so the next single run loads
                                    ' normally.
                                    If APPSetting.ErsterLaufBeimNachmessenImPalettenlauf = False Then

                                        ' All open programs are closed first, and a local copy is
                                        ' provided if configured, before LoadRoutine opens the
                                        ' program. A failed load resets the job and ends the
                                        ' method.
                                        AlleProgrammeGeschlossen()

                                        If APPSetting.MessungMitLokalerProgrammKopie Then

                                            ProgrammKopieBereitstellen(ProgrammVerzeichnis)

                                        End If

                                        If Not LoadRoutine(ProgrammVerzeichnis, False) Then

                                            ResetJob()
                                            Exit Sub

                                        End If

                                        PP_Geöffnet = True

                                        ' After a short pause the add-ons configured for the point
                                        ' after the part program was opened are run.
                                        Thread.Sleep(100)
                                        RunAddOns(APPSetting.UseAddOns.UseAddOnAfterPartProgramWasOpen.Use, APPSetting.UseAddOns.UseAddOnAfterPartProgramWasOpen.ListOfUsedMethod, Lng.KommentareFuerMSGBOX(102), "After Part Program Was Open")

                                    Else

                                        APPSetting.ErsterLaufBeimNachmessenImPalettenlauf = False

                                    End If

                                    ' A new System.Timers.Timer with a 100 ms interval is created
                                    ' and started on each pass. It is not among the form's
                                    ' components, so the loop in StopAllTimers does not reach it.
                                    TimerActivateMachineEvents = New System.Timers.Timer()
                                    With TimerActivateMachineEvents
                                        .Interval = 100
                                        .Start()
                                    End With

                                    ' The config path is the opened part's full name with its
                                    ' extension swapped, so Part1.prg gives Part1.cfg. With no
                                    ' open part, CfgFile.Single_ keeps its earlier value.
                                    If PCD.Part IsNot Nothing Then
                                        CfgFile.Single_ = Path.ChangeExtension(PCD.Part.FullName, ".cfg")
                                    End If

                                    If (FrmWarten?.IsHandleCreated).GetValueOrDefault() Then FrmWarten.Close()

                                    ' When variables are to be handed over and the config file
                                    ' exists, the variable dialog is shown modally and the program
                                    ' is not started from here. Otherwise the run type and barcode
                                    ' variables are written and the program starts at once.
                                    If APPSetting.UebergebenImEinzelllauf AndAlso IO.File.Exists(CfgFile.Single_) Then

                                        Dim frmVariables As New FrmVariableEinzelUndMehrfachlaufEinrichten

                                        If Me.InvokeRequired Then
                                            Me.Invoke(CType(Sub() frmVariables.ShowDialog(), MethodInvoker))
                                        Else
                                            frmVariables.ShowDialog()
                                        End If

                                    Else

                                        LaufTypUndBarcodeStringVariableschreiben()

                                        ProgrammStart()

                                    End If

                                Case "Mehrfachlauf"

                                    ' Unlike the single run, the multiple run always closes all
                                    ' programs and loads the program again.
                                    AlleProgrammeGeschlossen()

                                    APPSetting.ProgrammQuelle = ProgrammVerzeichnis

                                    If APPSetting.MessungMitLokalerProgrammKopie Then

                                        ProgrammKopieBereitstellen(ProgrammVerzeichnis)

                                    End If

                                    If Not LoadRoutine(ProgrammVerzeichnis, False) Then

                                        ResetJob()

                                        Exit Sub

                                    End If

                                    Thread.Sleep(100)
                                    RunAddOns(APPSetting.UseAddOns.UseAddOnAfterPartProgramWasOpen.Use, APPSetting.UseAddOns.UseAddOnAfterPartProgramWasOpen.ListOfUsedMethod, Lng.KommentareFuerMSGBOX(102), "After Part Program Was Open")

                                    TimerActivateMachineEvents = New System.Timers.Timer()
                                    With TimerActivateMachineEvents
                                        .Interval = 100
                                        .Start()
                                    End With

                                    '//////////////////////////////Wichtig//////////////////////////////////////////////
                                    LesenUm = "Uebernehmen"

                                    ' The multiple run path sets LesenUm to "Uebernehmen" only
                                    ' here, directly before this call. Keep the two in this order.
                                    VariablenUndEinstellungenEinfachlauf(ProgrammVerzeichnis, APPSetting.ProgrammQuelle)

                                    '//////////////////////////////////////////////////////////////////////////////////

                                    CfgFile.Multi_ = Path.ChangeExtension(APPSetting.ProgrammQuelle, ".cfg")

                                    ' The config file is derived from ProgrammQuelle, not from a
                                    ' local copy. Because And does not short-circuit, File.Exists
                                    ' is evaluated even when handing over is switched off.
                                    If APPSetting.UebergebenImMehrfachlauf = True And IO.File.Exists(CfgFile.Multi_) = True Then

                                        If GesetztVariablen IsNot Nothing Then

                                            ' The set variables are copied into row 0 of a fresh
                                            ' array with one column per variable, taken from
                                            ' column 0 of GesetztVariablen. With 3 variables this
                                            ' fills (0,0) to (0,2). With 0 variables the array has
                                            ' no columns and the loop does nothing.
                                            ReDim LaufvariablenPalettenlauf(0, AnzahlDerVariablen - 1)

                                            For k As Integer = 0 To AnzahlDerVariablen - 1
                                                LaufvariablenPalettenlauf(0, k) = GesetztVariablen(k, 0)
                                            Next

                                        End If

                                        If GesetztBereiche IsNot Nothing Then

                                            ' The checkbox selections are copied in order. An
                                            ' empty GesetztBereiche gives an empty array.
                                            ReDim AuflistungDerAuswahlDerChckBoxen(GesetztBereiche.Count - 1)

                                            For k As Integer = 0 To GesetztBereiche.Count - 1
                                                AuflistungDerAuswahlDerChckBoxen(k) = GesetztBereiche.Item(k)
                                            Next

                                        End If

                                        ' After the variables are replaced in the program, the
                                        ' group picture is read from the config file. It stays
                                        ' empty when the file names no readable image.
                                        VariablenImProgrammErsetzen()
                                        If Me.InvokeRequired Then
                                            Me.Invoke(CType(Sub()
                                                                Pic_Gruppe.Image = GetBictureFromCFGFile(CfgFile.Multi_)
                                                            End Sub, MethodInvoker))
                                        Else
                                            Pic_Gruppe.Image = GetBictureFromCFGFile(CfgFile.Multi_)
                                        End If

                                    End If

                                    ' The form is shown before the run type, barcode and variable
                                    ' values are written into the program and the program is
                                    ' started.
                                    If Me.InvokeRequired Then
                                        Me.Invoke(CType(Sub()
                                                            MyBase.Show()
                                                        End Sub, MethodInvoker))
                                    Else
                                        MyBase.Show()
                                    End If

                                    LaufTypUndBarcodeStringVariableschreiben()

                                    VariableInsProgrammSchreiben()

                                    ProgrammStart()

                                ' The pallet run does not load anything here. It only starts the
                                ' release timer on the UI thread, and loading and starting follow
                                ' from that timer.
                                Case "Palettenlauf"

                                    If Me.InvokeRequired Then
                                        Me.Invoke(CType(Sub()
                                                            TimerLaufFreigabePalettenlauf.Start()
                                                        End Sub, MethodInvoker))
                                    Else
                                        TimerLaufFreigabePalettenlauf.Start()
                                    End If

                            End Select

                        End If

                    End If

                Else

                    If Me.InvokeRequired Then
                        Me.Invoke(CType(Sub()
                                            TimerProgrammLaufEnde.Start()
                                        End Sub, MethodInvoker))
                    Else
                        TimerProgrammLaufEnde.Start()
                    End If

                End If

            Else

                ' The start limit has been reached. Timers are saved and stopped on the UI thread
                ' so the measuring software can be restarted.
                If Me.InvokeRequired Then
                    Me.Invoke(CType(Sub()
                                        StopAllTimers()
                                    End Sub, MethodInvoker))
                Else

                    StopAllTimers()

                End If

            End If

        Catch ex As Exception
            ' Only the stack trace is logged. Status and locked areas are not reset here.
            WriteError(ex.StackTrace, True)
        End Try

    End Sub

    ''' <summary>
    ''' Marks the run as interrupted in red and releases the UI areas locked before the measurement.
    ''' Both steps run on the UI thread, whichever thread calls.
    ''' </summary>
    Private Sub AbortMeasurement()

        Try


            If Me.InvokeRequired Then
                Me.Invoke(CType(Sub()
                                    StatusText.Text = MessauftragWurdeUnterbrochen
                                    StatusText.BackColor = Color.LightCoral
                                    tooStatus.BackColor = Color.LightCoral

                                    BereicheNachMessungFreigeben()
                                End Sub, MethodInvoker))
            Else

                StatusText.Text = MessauftragWurdeUnterbrochen
                StatusText.BackColor = Color.LightCoral
                tooStatus.BackColor = Color.LightCoral

                BereicheNachMessungFreigeben()

            End If

        Catch ex As Exception
            WriteError(ex.StackTrace, True)
        End Try

    End Sub

    ''' <summary>
    ''' Counterpart of StopAllTimers, reached through TimerAfterPCDMISStart. Each timer gets back
    ''' the Enabled state saved in Timer. Any timer added to one method must also be added to the
    ''' other. The counter and restart flag are reset first, so the gate in MessungVorbereiten lets
    ''' the next pass through and counts it as start 1.
    ''' </summary>
    Private Sub RestartAllTimers()

        Try

            APPSetting.PartProgramStartCounter = 0
            APPSetting.PCDLRNProcessRestart = False

            TimerStarttimer.Enabled = Timer.Starttimer
            TimerProgrammAbbruchStarten.Enabled = Timer.ProgrammAbbruchStarten
            TimerMsgBoxUpdate.Enabled = Timer.MsgBoxUpdate
            TimerOIMitArgumentGestartet.Enabled = Timer.OIMitArgumentGestartet
            TimerEingabeFeldTimer.Enabled = Timer.EingabeFeldTimer
            '////////Rahmenfarben Prozesse/////////
            TimerRahmenFarbeProzesseUmschalten.Enabled = Timer.RahmenFarbeProzesseUmschalten
            '///////////////////////////////////////////////////
            TimerMessAblaufStart.Enabled = Timer.MessAblaufStart
            TimerEventsStarter.Enabled = Timer.EventsStarter
            '/////////Einfachlauf/////////
            TimerProgrammAngehaltenEinfachlauf.Enabled = Timer.ProgrammAngehaltenEinfachlauf
            TimerProgrammEndeEinfachlauf.Enabled = Timer.ProgrammEndeEinfachlauf
            TimerProzesseGeschlossenEinfachlauf.Enabled = Timer.ProzesseGeschlossenEinfachlauf
            '////////////////////////////////////////////////
            TimerBCProgrammStart.Enabled = Timer.BCProgrammStart
            TimerBCMessung.Enabled = Timer.BCMessung
            TimerBCFokus.Enabled = Timer.BCFokus
            '/////////Mehrfachlauf/////////
            TimerProgrammEndeMehrfachlauf.Enabled = Timer.ProgrammEndeMehrfachlauf
            TimerProzesseGeschlossenMehrfachlauf.Enabled = Timer.ProzesseGeschlossenMehrfachlauf
            TimerCopyBarcodeFromFile.Enabled = Timer.CopyBarcodeFromFile
            '///////////////////////////////////////////////////////////////////////////////////////
            '///////Palettenlauf////////////////////////////////////////////////////////////////////
            TimerProgrammEndePalettenlauf.Enabled = Timer.ProgrammEndePalettenlauf
            TimerProzesseGeschlossenPalettenlauf.Enabled = Timer.ProzesseGeschlossenPalettenlauf
            TimerLaufFreigabePalettenlauf.Enabled = Timer.LaufFreigabePalettenlauf
            '///////////////////////////////////////////////////////////////////////////////////////
            TimerProgrammAngehalten.Enabled = Timer.ProgrammAngehalten

            TimerMonitoringBarcodeFileExists.Enabled = Timer.MonitoringBarcodeFileExists
            TimerProgrammLaufEnde.Enabled = Timer.ProgrammLaufEnde
            TimerTasteranzeigeMonitor.Enabled = Timer.TasteranzeigeMonitor
            '//////////////////////////////PCD Filter und Barcode//////////////////////////////////
            TimerSetFilter.Enabled = Timer.SetFilter
            TimerBarcodeActiviert.Enabled = Timer.BarcodeActiviert
            TimerRunPartProgram.Enabled = Timer.RunPartProgram
            ' For a pallet run, the program that was open before the restart is loaded again, and
            ' the method waits one second after a successful load. MessungVorbereiten is called
            ' even when loading fails.
            If APPSetting.Lauftyp = "Palettenlauf" Then

                If LoadRoutine(TempPalettenProgramm, False) Then

                    Thread.Sleep(1000)

                End If

            End If

            MessungVorbereiten()

        Catch ex As Exception
            WriteError(ex.StackTrace, True)
        End Try

    End Sub

    Private Sub StopAllTimers()
        Try
            ' Marks the restart as intended before timers and routines are shut down.
            PcdWillRestart = True
            Timer.Starttimer = TimerStarttimer.Enabled
            Timer.ProgrammAbbruchStarten = TimerProgrammAbbruchStarten.Enabled
            Timer.MsgBoxUpdate = TimerMsgBoxUpdate.Enabled
            Timer.OIMitArgumentGestartet = TimerOIMitArgumentGestartet.Enabled
            Timer.EingabeFeldTimer = TimerEingabeFeldTimer.Enabled
            Timer.RahmenFarbeProzesseUmschalten = TimerRahmenFarbeProzesseUmschalten.Enabled
            Timer.MessAblaufStart = TimerMessAblaufStart.Enabled
            Timer.EventsStarter = TimerEventsStarter.Enabled
            Timer.ProgrammAngehaltenEinfachlauf = TimerProgrammAngehaltenEinfachlauf.Enabled
            Timer.ProgrammEndeEinfachlauf = TimerProgrammEndeEinfachlauf.Enabled
            Timer.ProzesseGeschlossenEinfachlauf = TimerProzesseGeschlossenEinfachlauf.Enabled
            Timer.BCProgrammStart = TimerBCProgrammStart.Enabled
            Timer.BCMessung = TimerBCMessung.Enabled
            Timer.BCFokus = TimerBCFokus.Enabled
            Timer.ProgrammEndeMehrfachlauf = TimerProgrammEndeMehrfachlauf.Enabled
            Timer.ProzesseGeschlossenMehrfachlauf = TimerProzesseGeschlossenMehrfachlauf.Enabled
            Timer.CopyBarcodeFromFile = TimerCopyBarcodeFromFile.Enabled
            Timer.ProgrammEndePalettenlauf = TimerProgrammEndePalettenlauf.Enabled
            Timer.ProzesseGeschlossenPalettenlauf = TimerProzesseGeschlossenPalettenlauf.Enabled
            Timer.LaufFreigabePalettenlauf = TimerLaufFreigabePalettenlauf.Enabled
            Timer.ProgrammAngehalten = TimerProgrammAngehalten.Enabled
            Timer.MonitoringBarcodeFileExists = TimerMonitoringBarcodeFileExists.Enabled
            Timer.ProgrammLaufEnde = TimerProgrammLaufEnde.Enabled
            Timer.TasteranzeigeMonitor = TimerTasteranzeigeMonitor.Enabled
            Timer.SetFilter = TimerSetFilter.Enabled
            Timer.BarcodeActiviert = TimerBarcodeActiviert.Enabled
            Timer.RunPartProgram = TimerRunPartProgram.Enabled

            ' The timer states above must be saved before this loop stops them, or every saved
            ' state would read False. Any timer added to the form needs a line here and a matching
            ' line in RestartAllTimers.
            For Each tmr As System.Windows.Forms.Timer In components.Components.OfType(Of System.Windows.Forms.Timer)()
                tmr.Stop()
            Next

            TimerGrabPcdExecuteWindow?.Stop()

            If APPSetting.Lauftyp = "Palettenlauf" Then
                ' Saved so RestartAllTimers can load the same pallet routine again. It is Nothing
                ' if no part program is open.
                TempPalettenProgramm = PCD.Part?.FullName
                If CloseRoutine() Then
                    ' Blocks the UI thread in 200 ms steps and has no timeout. The loop ends as
                    ' soon as either event object becomes Nothing.
                    Do
                        System.Threading.Thread.Sleep(200)
                    Loop While (PCD_Events IsNot Nothing) AndAlso (Pcd_EventsMaschine IsNot Nothing)
                End If
            End If
            EnableExecuteButtons(False)

            FrmWarten.Show()
            ' Started after the stop loop, so it is the only timer left running while the
            ' measuring program restarts.
            TimerCloseProcess.Start()
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Finds the picture named in a config file. Lines are scanned until one starts with "[Bild]",
    ''' and only the line directly after it is used. If that line has an extension and names an
    ''' existing file, such as part.png, the image is loaded. Otherwise, or with no header or on
    ''' error, Nothing is returned.
    ''' </summary>
    Private Function GetBictureFromCFGFile(sFile As String) As Bitmap

        Dim lPRC = New StackTrace().GetFrame(0).GetMethod.Name

        Dim startEffect As Boolean = False

        Try

            Dim lst = MdlFiles.GetFileContent(lPRC, sFile, Nothing)

            For Each line In lst

                If line.StartsWith("[Bild]") Then

                    startEffect = True
                    Continue For

                End If

                If startEffect Then

                    If Path.HasExtension(line) AndAlso File.Exists(line) Then

                        Return GetImageFromFile(line)

                    Else
                        Exit For
                    End If

                End If

            Next

        Catch ex As Exception
            WriteError(ex.StackTrace, True)
        End Try

        Return Nothing

    End Function

    ''' <summary>
    ''' One-shot handler after the measuring software has started. The timer is stopped first so
    ''' RestartAllTimers runs only once per start. It is stopped again in the Catch so that a
    ''' failure does not repeat on every tick.
    ''' </summary>
    Private Sub TimerAfterPCDMISStart_Tick(sender As Object, e As EventArgs) Handles TimerAfterPCDMISStart.Tick

        Try

            If Me.InvokeRequired = True Then
                Me.Invoke(CType(Sub() TimerAfterPCDMISStart.Stop(), MethodInvoker))
            Else
                TimerAfterPCDMISStart.Stop()
            End If

            If Me.InvokeRequired = True Then
                Me.Invoke(CType(Sub()
                                    RestartAllTimers()

                                End Sub, MethodInvoker))
            Else

                RestartAllTimers()
            End If

        Catch ex As Exception
            TimerAfterPCDMISStart.Stop()
            WriteError(ex.StackTrace, True)
        End Try

    End Sub

#End Region

End Class
