Imports Engine_PCDLRN
Imports PCDLRN
Imports System.Windows.Forms
Imports System.IO
Imports System.ComponentModel

Partial Public Class FrmHaupt
    Inherits System.Windows.Forms.Form

    Public WithEvents TimerAfterPCDMISStart As Timer
    Public WithEvents TimerCloseProcess As Timer


    ''' <summary>
    ''' Runs the start sequence for one job start: closes FrmContext, minimizes PC-DMIS if
    ''' requested, waits, updates the title, records the window state and shows the remote panel
    ''' according to the run type, and finally starts TimerEventsStarter, which continues the
    ''' sequence. Any exception is logged by stack trace and the remaining steps are skipped.
    ''' </summary>
    Public Sub ProgrammStart()


        Try


            CloseForm(FrmContext)

            ObjektTimerMsgBoxUpdate = TimerMsgBoxUpdate

            ' FensterStatus is consumed once: it is cleared right after this check, so only the
            ' start that follows setting it to "Minimiert" minimizes PC-DMIS.
            If FensterStatus = "Minimiert" Then
                PCD.App.Minimize()
            End If
            FensterStatus = ""

            ' Thread.Sleep takes milliseconds and blocks the calling thread, so when this runs on
            ' the UI thread the form does not repaint during the wait.
            Threading.Thread.Sleep(APPSetting.Zeit_ProgrammStart)
            SchowTitle()

            StepCounter = 0

            Select Case APPSetting.Lauftyp

                Case "Einfachlauf"
                    ' The window state is recorded only when no timed barcode start is active
                    ' (duration 0 or barcode start off); otherwise the previously stored state is
                    ' kept.
                    If APPSetting.AnzeigeDauerBarcodeStart = 0 Or Not APPSetting.StartMitBarCodeActiv Then
                        APPSetting.curAPP_WindowState = WindowState
                    End If
                    If APPSetting.NachProgrammStartRemotePanelAktivierenEinfachlauf Then
                        LblRemote.Visible = True
                        RegisterKarten.SelectTab(3)
                    End If
                Case "Mehrfachlauf"

                    ' Only the first repetition (AktuellerLauf 0) records the state, because
                    ' APP_Minimieren minimizes on that run and later runs would otherwise store
                    ' Minimized.
                    If AktuellerLauf = 0 Then
                        APPSetting.curAPP_WindowState = WindowState
                    End If

                    If APPSetting.NachProgrammStartRemotePanelAktivierenMehrfachlauf = True Then
                        LblRemote.Visible = True
                        RegisterKarten.SelectTab(3)
                    End If

                Case "Palettenlauf"

                    ' Pallet places count from 1, so the first place is the one that records the
                    ' window state.
                    If APPSetting.AktuellerLaufPalette = 1 Then
                        APPSetting.curAPP_WindowState = WindowState
                    End If

                    If APPSetting.NachProgrammStartRemotePanelAktivierenPalettenlauf = True Then

                        ' Only this branch marshals to the UI thread; the other run types set the
                        ' controls directly.
                        If LblRemote.InvokeRequired Then
                            LblRemote.Invoke(Sub()
                                                 LblRemote.Visible = True
                                                 RegisterKarten.SelectTab(3)
                                             End Sub)
                        Else
                            LblRemote.Visible = True
                            RegisterKarten.SelectTab(3)
                        End If
                    End If


            End Select

            RegisterKarten.Refresh()

            ' Minimizes only on the first run or the first pallet place, so an operator who
            ' restores the window between runs does not have it minimized again.
            If APPSetting.APP_Minimieren Then
                If AktuellerLauf = 0 Or APPSetting.AktuellerLaufPalette = 1 Then
                    WindowState = FormWindowState.Minimized
                End If
            End If

            LogProgrammSchreiben(ProgrammVerzeichnis)

            IsAfterOnStartEvent = False '' Wird in RunParttprogram von FrmHaupt auf true gesetzt
            ' TimerEventsStarter is a Windows Forms timer, so it must be started on the UI thread
            ' to tick there.
            If Me.InvokeRequired Then
                Me.Invoke(Sub()
                              TimerEventsStarter.Start()
                          End Sub)
            Else
                TimerEventsStarter.Start()
            End If


            ' Set last, so an exception in any step above leaves the remote panel flag unchanged.
            APPSetting.RemotePanelEnabled = True
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try

    End Sub

    ''' <summary>
    ''' One-shot continuation of ProgrammStart: it stops itself, sets the initial result from the
    ''' warning limit, binds the PC-DMIS application and machine event objects, enables the execute
    ''' buttons and starts the 100 ms machine-events timer, then the probe display monitor and the
    ''' part program run timer, in that order.
    ''' </summary>
    Private Sub TimerEventsStarter_Tick(sender As Object, e As EventArgs) Handles TimerEventsStarter.Tick
        Try

            If Me.InvokeRequired Then
                Me.Invoke(Sub()

                              TimerEventsStarter.Stop()

                          End Sub)
            End If

            ' Stopping first keeps the tick from firing again while the work below runs.
            TimerEventsStarter.Stop()

            ''Hier wid nach Ende des Robot geprüft ob Teile nachgemessnen werden müssen

            WarnGrenzeLocal = APPSetting.WarnGrenze '' Da wergen while in Buton2Klick die WarnGrenze = nothing gesetzt wird aber als Globale Variable ja die WarnGrenze übernommen ist also nicht Nothing wird Programm geschlossen

            ' A non-empty warning limit starts the result as Good; an empty or Nothing limit
            ' starts it as Undefined.
            If Not (String.IsNullOrEmpty(WarnGrenzeLocal)) Then
                APPSetting.Result = EnumResult.Good
            Else
                APPSetting.Result = EnumResult.Undefined
            End If

            ' Globale Variable 'PcdMIS Events' einsgnen

            PCD_Events = PCD.App?.ApplicationEvents

            '' Excute Buttons aktivieren
            EnableExecuteButtons(True)

            ' Assigning a WithEvents field moves its Handles handlers from the previous machine
            ' object to the new one.
            Pcd_EventsMaschine = PCD.App?.ActivePartProgram?.ActiveMachine

            ' Each start creates a new instance; the WithEvents field moves its handlers to it.
            TimerActivateMachineEvents = New Timers.Timer

            With TimerActivateMachineEvents
                .Interval = 100
                .Start()

            End With


            If Me.InvokeRequired Then
                Me.Invoke(Sub()

                              TimerTasteranzeigeMonitor.Start()

                          End Sub)

                Me.Invoke(Sub()

                              TimerRunPartProgram.Start()

                          End Sub)

            Else
                TimerTasteranzeigeMonitor.Start()
                TimerRunPartProgram.Start()

            End If

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try

    End Sub

    ''' <summary>
    ''' Both count boxes share ChangePalletPlaces; the sender tells which grid direction changed.
    ''' </summary>
    Private Sub Tbx_SpannplatzRichtungAnzahlDerVersaetze_TextChanged(sender As Object, e As EventArgs) Handles tbx_SpannplatzRichtungAnzahlDerVersaetze.TextChanged
        Dim tb As TextBox
        tb = sender
        ChangePalletPlaces(tb)
    End Sub
    Private Sub Tbx_ReihenRichtungAnzahlDerVersaetze_TextChanged(sender As Object, e As EventArgs) Handles tbx_ReihenRichtungAnzahlDerVersaetze.TextChanged
        Dim tb As TextBox
        tb = sender
        ChangePalletPlaces(tb)
    End Sub
    ''' <summary>
    ''' Validates a fixture count box and, while the application is open, updates parts count and
    ''' start place, stores both counts in APPSetting, and either rebuilds the fixture grid with its
    ''' settings file or, if the grid is hidden and no multi-pallet is used, writes the count into
    ''' ForTestReleasedList.ini. Each correction of tb.Text raises TextChanged again and re-enters
    ''' this method with the corrected value; the Exit Try after it leaves the rest to that nested
    ''' call.
    ''' </summary>
    Private Sub ChangePalletPlaces(tb As TextBox)
        Try

            ' Default ini key; it is replaced by ColumnCount or RowCount below according to the
            ' box that changed.
            Dim KeyValueNameSubKey As String = "ColumnCount"
            ' The label text is used as the program path: a length above 3 selects the multi-part
            ' handling, and its .val sibling holds the release status.
            Dim tbxBatSelected As String = lbl_AusgewaehltesProgramm.Text
            Dim keyValue As String

            If LaufvariablenPalettenlauf IsNot Nothing Then
                If LaufvariablenPalettenlauf.Length > 0 Then 'Solange der Palettenlauf abgearbeitet wird, wird keine Prüfung ausgeführt
                    If WennPrueffungAus Then
                        WennPrueffungAus = False

                        Exit Try
                    End If
                End If
            End If

            keyValue = tb.Text
            Dim keyValueint As Integer = 0

            ' Non-integer or empty text becomes 1, and that assignment re-enters this method with
            ' "1".
            If (Not Integer.TryParse(keyValue, keyValueint)) Then
                tb.Text = 1
                Exit Try
            End If

            TextDurchsuchen(tb)

            ' CLng rounds, so for the text 2.7 it gives 3, and 3 \ 1 = 3 differs from 2.7; the box
            ' is set to 3 and the nested call continues from there.
            If CLng(tb.Text) \ 1 <> CDbl(tb.Text) Then
                tb.Text = CStr(CLng(tb.Text) \ 1)

                Exit Try
            End If

            ' Mehrteileverfalren (-1 entfernen)
            If tbxBatSelected.Length > 3 Then

                ' Counts below 1 are raised to 1, and the offset box for a direction is shown only
                ' with at least 2 places there, since a single place has no spacing.
                If CInt(tb.Text) < 1 Then
                    tb.Text = 1
                End If
                If tb Is tbx_SpannplatzRichtungAnzahlDerVersaetze Then
                    tbx_SpannplatzRichtungOffset.Visible = CInt(tb.Text) > 1
                ElseIf tb Is tbx_ReihenRichtungAnzahlDerVersaetze Then
                    tbx_ReihenRichtungOffset.Visible = CInt(tb.Text) > 1
                End If
            End If

            ' Empties the pallet run variables, so the WennPrueffungAus shortcut no longer applies
            ' until a pallet run fills them again.
            LaufvariablenPalettenlauf = New String(-1, -1) {}

            If APPSetting.APP_Open Then
                ' PartsCount still uses the start place currently shown; setting the start place
                ' to 1 on the next line fires its handler, which recomputes the parts count with 1
                ' whenever the text actually changes.
                tbx_AnzahlDerTeile.Text = PartsCount()
                tbx_AktuellerLauf.Text = 1
                APPSetting.SpannplatzRichtungAnzahlDerVersaetze = CInt(tbx_SpannplatzRichtungAnzahlDerVersaetze.Text)
                APPSetting.ReihenRichtungAnzahlDerVersaetze = CInt(tbx_ReihenRichtungAnzahlDerVersaetze.Text)

                If tb Is tbx_SpannplatzRichtungAnzahlDerVersaetze Then
                    KeyValueNameSubKey = "ColumnCount"


                    ' The column box takes focus only without barcode start; the row box always
                    ' takes it.
                    If Not APPSetting.StartMitBarCodeActiv Then

                        tb.Focus()

                    End If

                ElseIf tb Is tbx_ReihenRichtungAnzahlDerVersaetze Then
                    KeyValueNameSubKey = "RowCount"


                    tb.Focus()
                End If

                ' Settings file for the fixture counts and release status, kept in the folder for
                ' all user settings.
                Dim l_filenamePathUserSettingOld As String = IO.Path.Combine(APPSetting.FolderAlleUserEinstellungen, "ForTestReleasedList.ini")


                Dim i As DataGridView = dgvFictureAssignment

                ' The grid is rebuilt when it is already shown or a multi-pallet job is used;
                ' otherwise only the ini key below is updated.
                If i.Visible Or MultiPallet.Use Then ' Wenn eine indexänderung oder wechsel des Palettenlauf 
                    i.Visible = False
                    Dim anz_spp As Integer = Integer.Parse(tbx_SpannplatzRichtungAnzahlDerVersaetze.Text) '' We iel Spalten wird erstellt
                    Dim anz_rr As Integer = Integer.Parse(tbx_ReihenRichtungAnzahlDerVersaetze.Text) '' We viel Zeilen wird erstellt

                    ' Columns come from the place direction, rows from the row direction.
                    CreateFictureAssignmentDGV(anz_spp, anz_rr)

                    ' The restore path reuses the existing file; otherwise the old file is deleted
                    ' before SetSettings("New") creates one, so counts from an earlier pallet do
                    ' not carry over.
                    If RestoringFixtureReleaseStatus Then 'Aus Palettelauf aktuellen Durchlauf setzten Neu Erzeugte Dateti werden nicht überschrieben 
                        SetSettings("UseSettings") '# UseSettings = Vorhandene Datei wird verwendet
                    Else
                        If File.Exists(l_filenamePathUserSettingOld) Then
                            File.Delete(l_filenamePathUserSettingOld)
                        End If
                        SetSettings("New") ' Neue Datei wird erstellt   SpannplätzeStatusDatenBankErstellen 
                    End If


                    If tbxBatSelected.Length > 3 Then ' MehrteileVerfahren 
                        If Not MultiPallet.Use Then
                            If RestoringFixtureReleaseStatus Then
                                '2nd Use
                                'Nothing , Wird dem ForTestReleasedList.ini file ganz unten hinzugefügt

                            Else
                                ' 1st Use erste Verwendung von Einteileverfahren
                                Dim val_path As String
                                val_path = IO.Path.ChangeExtension(tbxBatSelected, ".val")
                                ' On first use with the save-place-status option on, the checkbox
                                ' is cleared and the stored release status is removed from the
                                ' .val file; ChangeExtension replaces only the last extension of
                                ' the program path.
                                If SavePlaceStatus Then 'Reset der erfolgreich durchgelaufenen Teile
                                    ChSavePlaceStatus.CheckState = CheckState.Unchecked
                                    'Löscht Geprüfte Aufgenommene Teile aus Val-Datei
                                    PalletReleaseStatus.DeleteFixtureReleaseStatusFromVal(val_path)

                                End If

                            End If
                        End If

                    End If

                    ' The grid becomes visible again only after sizing, so an exception anywhere
                    ' above leaves it hidden.
                    SizeRowsColsFictureAssignment()

                    i.Visible = True

                Else


                    ' The key is written only into an existing file; no file is created here.
                    If File.Exists(l_filenamePathUserSettingOld) Then 'UserSettings Saven

                        Mdl_SettingsIniFile.IniWrite("Settings", KeyValueNameSubKey, tb.Text, l_filenamePathUserSettingOld)
                    End If


                End If


            End If


        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try


    End Sub


    ''' <summary>
    ''' Offset boxes accept any double, and invalid text becomes 1 through re-entry; the value is
    ''' not stored in APPSetting here.
    ''' </summary>
    Private Sub Tbx_SpannplatzRichtungOffset_TextChanged(sender As Object, e As EventArgs) Handles tbx_SpannplatzRichtungOffset.TextChanged
        Try
            Dim tb As TextBox = sender
            Dim keyValue As String
            keyValue = tb.Text
            Dim keyValueDbl As Double

            If (Not Double.TryParse(keyValue, keyValueDbl)) Then
                tb.Text = 1
                Exit Try
            End If

            TextDurchsuchen(tb)

            tb.Focus()

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try


    End Sub

    ''' <summary>
    ''' Clamps the start place to 1..columns×rows and stores it in StartPlatz. Example: 3 columns ×
    ''' 2 rows = 6 places; entering 8 sets 6, the nested call computes parts 6 − 6 + 1 = 1, and
    ''' StartPlatz becomes 6.
    ''' </summary>
    Private Sub Tbx_AktuellerLauf_TextChanged(sender As Object, e As EventArgs) Handles tbx_AktuellerLauf.TextChanged
        Try

            Dim keyValue As String
            Dim tb As TextBox = sender
            keyValue = tb.Text
            Dim keyValueDbl As Integer
            If (Not Integer.TryParse(keyValue, keyValueDbl)) Then
                tb.Text = 1
                Exit Try
            End If

            TextDurchsuchen(tb)

            '' Mehrteileverfalren (-1 entfernen)
            If CInt(tb.Text) \ 1 <> CDbl(tb.Text) Then
                tb.Text = CLng(tb.Text) \ 1
                Exit Try
            End If

            If APPSetting.APP_Open Then
                Dim tbx_AnzahlSpalten As Integer

                tbx_AnzahlSpalten = CInt(Val(tbx_SpannplatzRichtungAnzahlDerVersaetze.Text)) * CInt(Val(tbx_ReihenRichtungAnzahlDerVersaetze.Text))

                If CInt(tb.Text) <= tbx_AnzahlSpalten Then
                    ' Detaching the parts count handler keeps its validation and
                    ' StatusFixturePlaces call from running for this programmatic update.
                    RemoveHandler tbx_AnzahlDerTeile.TextChanged, AddressOf Tbx_AnzahlDerTeile_TextChanged
                    tbx_AnzahlDerTeile.Text = PartsCount()
                    AddHandler tbx_AnzahlDerTeile.TextChanged, AddressOf Tbx_AnzahlDerTeile_TextChanged
                Else
                    tb.Text = Math.Max(tbx_AnzahlSpalten, 1)
                End If

                ' The clamp above never goes below 1; an entered start place of 0 is raised to 1 here.
                If CInt(tb.Text) = 0 Then
                    tb.Text = 1
                End If

                ' Fixture place status is refreshed only while no measurement job is running.
                If Not MessauftragLaeuft Then
                    StatusFixturePlaces()
                End If

                APPSetting.StartPlatz = CInt(tb.Text)

                tb.Refresh()

                tb.Focus()

            End If

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try

    End Sub

    ''' <summary>
    ''' Clamps the parts count to the remaining places, with 0 meaning all of them. Example: 6
    ''' places and start place 2 leave 5, so both 9 and 0 become 5. When fewer than 1 place remains,
    ''' no upper clamp applies.
    ''' </summary>
    Private Sub Tbx_AnzahlDerTeile_TextChanged(sender As Object, e As EventArgs) Handles tbx_AnzahlDerTeile.TextChanged
        Try

            Dim tb As TextBox = sender

            If Not IsNumeric(tb.Text) Then
                tb.Text = 1
                Exit Try
            End If

            TextDurchsuchen(tb)

            '' Mehrteileverfalren (-1 entfernen)
            If CLng(tb.Text) \ 1 <> CDbl(tb.Text) Then
                tb.Text = CStr(CLng(tb.Text) \ 1)

                Exit Try
            End If

            If APPSetting.APP_Open Then
                Dim l_AnzTeileList As Integer = PartsCount()

                If CDbl(tb.Text) > l_AnzTeileList AndAlso l_AnzTeileList >= 1 Then
                    tb.Text = l_AnzTeileList
                End If

                If CDbl(tb.Text) = 0 Then
                    tb.Text = l_AnzTeileList
                End If

                If Not MessauftragLaeuft Then
                    StatusFixturePlaces()
                End If

                tb.Refresh()
                tb.Focus()
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try

    End Sub

    ''' <summary>
    ''' Val reads leading digits and returns 0 for non-numeric text, so empty boxes count as 0.
    ''' Example: 4 columns, 3 rows and start place 5 give 12 − 5 + 1 = 8 places including the start
    ''' place. The result can be 0 or negative when the start place lies beyond the grid; a
    ''' conversion overflow returns 0.
    ''' </summary>
    Private Function PartsCount() As Integer
        Dim ReturnParts As Integer
        Dim l_AnzahlSpalten, l_AnzahlZeilen, l_AktuellerLauf As Integer

        Try

            l_AnzahlSpalten = Val(tbx_SpannplatzRichtungAnzahlDerVersaetze.Text)
            l_AnzahlZeilen = Val(tbx_ReihenRichtungAnzahlDerVersaetze.Text)
            l_AktuellerLauf = Val(tbx_AktuellerLauf.Text)


            ReturnParts = l_AnzahlSpalten * l_AnzahlZeilen - l_AktuellerLauf + 1

        Catch ex As Exception

            ReturnParts = 0
        End Try

        Return ReturnParts

    End Function

    Private Sub Tbx_ReihenRichtungOffset_TextChanged(sender As Object, e As EventArgs) Handles tbx_ReihenRichtungOffset.TextChanged
        Try
            Dim tb As TextBox = sender
            Dim keyValue As String
            keyValue = tb.Text
            Dim keyValueDbl As Double

            If (Not Double.TryParse(keyValue, keyValueDbl)) Then
                tb.Text = 1

                Exit Try
            End If

            TextDurchsuchen(tb)

            tb.Focus()

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try

    End Sub

    ''' <summary>
    ''' All three start offset boxes share one handler; the sender selects the axis.
    ''' </summary>
    Private Sub TbStartOffset_TextChanged(sender As Object, e As EventArgs) Handles tbx_StartOffsetZ.TextChanged, tbx_StartOffsetY.TextChanged, tbx_StartOffsetX.TextChanged
        Dim tb As TextBox
        tb = sender
        CalculateStartOffsets(tb)
    End Sub

    Private Sub CalculateStartOffsets(tb As TextBox)

        Try

            Dim keyValue As String
            Dim keyValueInt As Double
            keyValue = tb.Text
            ' There is no Exit Try here: setting 0 re-enters and stores 0, then the outer call
            ' parses "0" and stores it again.
            If (Not Double.TryParse(keyValue, keyValueInt)) Then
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
    ''' One-shot: stops itself, closes the first running PCDLRN process, calling KillProcess when
    ''' CloseProcessByPID returns above 0, waits, then starts AsyncWorker to launch PC-DMIS again.
    ''' The wait loop runs in 100 ms steps, at most 11 of them.
    ''' </summary>
    Private Sub TimerCloseProcess_Tick(sender As Object, e As EventArgs) Handles TimerCloseProcess.Tick

        Dim processes() As Process

        Try

            If Me.InvokeRequired Then
                Me.Invoke(Sub()

                              TimerCloseProcess.Stop()

                          End Sub)
            Else
                TimerCloseProcess.Stop()
            End If


            processes = Process.GetProcessesByName("PCDLRN")

            If processes.Length > 0 Then
                Dim processesPID = processes(0).Id


                Dim oWinApi As New LORROTIX.WinAPI
                If oWinApi.CloseProcessByPID(processesPID, 1) > 0 Then
                    ' -- metode2 alternativ PID kill --
                    oWinApi.KillProcess("PCDLRN")
                End If

                '' Wartezet um Aktive Process zu beem Schließen

                '' Der Forzang um das Programm schnell zu schließen
                Dim I = 0
                While (Not ((processes.Length = 0) Or (I > 10)))

                    Dim t = Task.Delay(100)
                    t.Wait()
                    processes = Process.GetProcessesByName("PCDLRN")
                    I += 1

                End While

            End If

            ' RunWorkerAsync throws InvalidOperationException while the worker is still busy; the
            ' catch then stops the timer and logs the error.
            AsyncWorker.RunWorkerAsync()

        Catch ex As Exception
            TimerCloseProcess.Stop()
            WriteError(ex.StackTrace, True, False)
        End Try

    End Sub

    Private Sub AsyncWorker_DoWork(sender As Object, e As DoWorkEventArgs) Handles AsyncWorker.DoWork

        Try
            AsyncWorker.CancelAsync()

            Dim pcdEngine As New Engine_PCDLRN.PCDMIS
            Dim version = pcdEngine.ConvertPCDMISVersionStringToVersion(APPSetting.FolderAlleUserEinstellungen, pcdEngine.GetLastUsedPCDMISVersion(APPSetting.FolderAlleEinstellungen, True))
            ' The measurement software is started in the last used version. It is shown unless it
            ' is configured to run invisible.
            PCD.App = pcdEngine.StartPCDMISProces(APPSetting.FolderAlleUserEinstellungen, Not APPSetting.PCDMIS_Unsichtbar, version, True)
            If PCD.App IsNot Nothing Then
                ' The wait is limited so that a start that never becomes ready does not block the
                ' worker forever.
                PCD.App.WaitUntilReady(300)
                PCD.Parts = PCD.App.PartPrograms
                PCD.App.Visible = Not APPSetting.PCDMIS_Unsichtbar
            End If
            ' A Windows Forms timer needs an Interval above 0, so a wait time of 0 or less is
            ' raised to 1 second.
            If APPSetting.WaitTimeOnStartPCDMIS <= 0 Then
                APPSetting.WaitTimeOnStartPCDMIS = 1
            End If

            ' DoWork runs off the UI thread. The wait form and the timer must be handled through
            ' Invoke.
            If Me.InvokeRequired Then
                Invoke(Sub()
                           FrmWarten.Close()
                           ' The wait time is in seconds and Interval is in milliseconds, so 5
                           ' becomes 5000.
                           TimerAfterPCDMISStart.Interval = APPSetting.WaitTimeOnStartPCDMIS * 1000
                           TimerAfterPCDMISStart.Start()
                       End Sub)
            Else
                FrmWarten.Close()
                TimerAfterPCDMISStart.Interval = APPSetting.WaitTimeOnStartPCDMIS * 1000
                TimerAfterPCDMISStart.Start()
            End If

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub


End Class
