Imports System.IO
Imports PCDLRN
Imports Engine_PCDLRN
Imports System.Threading
Imports System.Xml.Linq
Imports PCDMIS_OI.mdlFiles
Imports System.Timers

Partial Public Class FrmHaupt
    Inherits System.Windows.Forms.Form

#Region "Prof.timer"

#End Region

#Region "InputX/Z"

#End Region

#Region "Expexted results"

#End Region

#Region "ParamError"

#End Region
#Region "Einlesen von Text aus Remote Panel"

    'Objektherstellen --> Sub.Application_Objects
#End Region

#Region "Objecktinstanz ohne WithEvents"

    'Objekttimer; Abhängig von Ausleseterminen des Remote Panels speichern bzw. erneuern.
#End Region

#Region "Threads"

#End Region

#Region "MSGBOX show"

#End Region

#Region "AutoContinue MsgBox"

    'Wenn ein Button mit Auto_Continue gemacht wurde; warten bis dieser gedrückt wurde.
    '[Sek] im Namen des Buttons

#End Region

#Region "PcdMsgBox"

#End Region

#Region "BEFORE PROGRAM START"

    ''' <summary>
    ''' Handles a PC-DMIS message box. After start, it mirrors the text to the panel, detects
    ''' auto-continue buttons and, for known texts, arms TimerPcdMessage to press a button 100 ms
    ''' later. Before start, it only handles schema errors, save-as prompts and probe-calibration
    ''' warnings.
    ''' </summary>
    Private Sub PCD_Events_OnPCDMessageBoxOpen(PCDMessageBox As PCDLRN.PCDMessageBox) Handles PCD_Events.OnPCDMessageBoxOpen

        ' Frame 0 of a new stack trace is this method itself, so its name tags the log lines.
        Dim MeMethodName As String = New StackTrace().GetFrame(0).GetMethod().Name
        ' Reset for every box; the Finally block detaches all events only when this box set it.
        WrongSchema = False
        Try

            PCD_MessageBox = PCDMessageBox

            'keine schöne lösung aber es funktuniert
            PcdMsgText = PCDMessageBox.Message

            Dim PcdSmallMsgBoxTitle As String = PCDMessageBox.Caption

            If IsAfterOnStartEvent Then

                MsgType = "User"

                ' Events can arrive off the UI thread, so each control change goes through Invoke
                ' when InvokeRequired is True.
                If InvokeRequired Then
                    Invoke(Sub()
                               lblPCDMISMessageBox.ForeColor = AdjustColor(lblPCDMISMessageBox.BackColor, Color.DarkGreen, Color.Yellow)
                           End Sub)
                Else
                    lblPCDMISMessageBox.ForeColor = AdjustColor(lblPCDMISMessageBox.BackColor, Color.DarkGreen, Color.Yellow)
                End If

                If InvokeRequired Then
                    Invoke(Sub() Start_PCDMIS_MsgBox_RemotepanelButtons())
                Else
                    Start_PCDMIS_MsgBox_RemotepanelButtons()
                End If
                ' A null class name makes FindWindow match on the window title alone, which here
                ' is the box's caption.
                pcdMsgBoxHWnd = FindWindow(Nothing, PcdSmallMsgBoxTitle)
                ' Control ID 1 is the standard Windows ID of the OK button; its caption is read to
                ' look for an auto-continue countdown.
                PcdMsgOkButtonText = GetTextFromControl(pcdMsgBoxHWnd, 1)
                'Prüfung ob Auth Continue drin enthalten ist component Button1
                PcdAutoContinueMsg = PcdMsgOkButtonText.Contains("(") AndAlso PcdMsgOkButtonText.Contains(")")

                If InvokeRequired Then
                    Invoke(Sub() ObjektTimerMsgBoxUpdate.Start())
                Else
                    ObjektTimerMsgBoxUpdate.Start()
                End If


                If DebugMode Then WriteLogFile($"PRC: {MeMethodName}; PCD Message text = {PcdMsgText.Replace(vbLf, " ")}")
                If DebugMode Then WriteLogFile($"PRC: {MeMethodName}; PCD MsgMoveWrist from DLL = {PcdMsg?.MsgMoveWrist?.ToString()}")

                ' Every text comparison below dereferences PcdMsg, so nothing is matched when it
                ' is Nothing.
                If PcdMsg IsNot Nothing Then

                    If DebugMode Then WriteLogFile($"PRC: {MeMethodName}; Compared Message text = {PcdMsg.MsgMoveWrist.Replace("%s", CurTip)}")

                    ' Matching needs exact, full-text equality. The move-wrist template has its %s
                    ' replaced by CurTip first, so the template text with the current tip name
                    ' inserted is what gets compared.
                    Select Case PcdMsgText
                        Case PcdMsg?.MsgMoveWrist.Replace("%s", CurTip)
                            ' Only multiple and pallet runs auto-confirm move-wrist, and only when
                            ' the matching IgnorePcdMsg setting is on. In a single run the
                            ' operator must answer it.
                            Select Case APPSetting.Lauftyp
                                Case "Mehrfachlauf"

                                    If DebugMode Then WriteLogFile($"PRC: {MeMethodName}; IgnorePcdMsg.MoveWristMulti = {APPSetting.IgnorePcdMsg.MoveWristMulti}")
                                    If DebugMode Then WriteLogFile($"PRC: {MeMethodName}; First part of multiple run = {FirstMrEndMulti}")
                                    If APPSetting.IgnorePcdMsg.MoveWristMulti Then
                                        If DebugMode Then WriteLogFile($"PRC: {MeMethodName}; TimerPcdMessage.Start Mehrfachlauf")
                                        ' The button is pressed from the timer's Elapsed handler
                                        ' on another thread, after this event handler has
                                        ' returned. A new timer replaces the previous one, and
                                        ' WithEvents moves the handler to the new instance.
                                        TimerPcdMessage = New Timers.Timer With {.Interval = 100}
                                        TimerPcdMessage.Start()
                                    End If

                                Case "Palettenlauf"

                                    If DebugMode Then WriteLogFile($"PRC: {MeMethodName}; IgnorePcdMsg.MoveWristPallet = {APPSetting.IgnorePcdMsg.MoveWristPallet}")
                                    If DebugMode Then WriteLogFile($"PRC: {MeMethodName}; First Ficture Place = {APPSetting.FirstFicturePlace}")
                                    If APPSetting.IgnorePcdMsg.MoveWristPallet Then
                                        If DebugMode Then WriteLogFile($"PRC: {MeMethodName}; TimerPcdMessage.Start Palettenlauf")

                                        TimerPcdMessage = New Timers.Timer With {.Interval = 100}
                                        TimerPcdMessage.Start()

                                    End If
                            End Select

                        ' The save-as prompt is confirmed whatever the run type.
                        Case PcdMsg?.MsgPrgSaveAs
                            TimerPcdMessage = New Timers.Timer With {.Interval = 100}
                            TimerPcdMessage.Start()

                    End Select

                End If

            Else
                ' Before start, only the file name part of ProgrammVerzeichnis is used, to
                ' recognise a schema-error text that names the loaded program.
                Dim FileName As String = Path.GetFileName(ProgrammVerzeichnis)
                'wenn fehler vorhanden ist wird sofort die PCD aktualisiert und diese msgBox geht direkt auf die GUI des PCDMIS Kernels schließt sich aber
                If PcdMsgText.ToUpper().Contains((FileName & " (Schema:").ToUpper()) Then
                    pcdMsgBoxHWnd = FindWindow(Nothing, PcdSmallMsgBoxTitle)
                    ' An insert-after handle of -1 places the box in the topmost window band so
                    ' the operator sees it.
                    SetWindowPos(New IntPtr(pcdMsgBoxHWnd), New IntPtr(-1), 0, 0, 0, 0, &H28)
                    ' The Finally block then sets PCD_Events to Nothing, so this form receives no
                    ' further PC-DMIS events.
                    WrongSchema = True
                Else

                    If PcdMsgText.Equals(PcdMsg?.MsgPrgSaveAs) Then
                        TimerPcdMessage = New Timers.Timer With {.Interval = 100}
                        TimerPcdMessage.Start()
                    ElseIf PcdMsgText.Equals(PcdMsg?.MsgPrbNotCalibrated) OrElse PcdMsgText.Equals(PcdMsg?.MsgPrbNotCalibratedRecently) OrElse PcdMsgText.Equals(PcdMsg?.MsgPrbNotCalibrated & vbLf & PcdMsg?.MsgPrbNotCalibratedRecently) Then
                        PCDMessageBox.BringToZPosition(BringToZPositionMode.TopMost)
                    End If
                End If
            End If


        Catch ex As Exception
            ' Exceptions are only logged with their stack trace; the event still returns normally
            ' to PC-DMIS.
            Mdl_ErrorLog.WriteError(ex.StackTrace)
        Finally
            ' Runs even after an exception, so a detected schema error always detaches the events.
            If WrongSchema Then PCD_Events = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' The timer's Elapsed event runs on a thread-pool thread. The text is re-checked because the
    ''' box may have closed in the meantime; an emptied text matches no case, and a Nothing box
    ''' reference makes HasButton yield Nothing, which If treats as False.
    ''' </summary>
    Private Sub TimerPcdMessage_Tick(sender As Object, e As EventArgs) Handles TimerPcdMessage.Elapsed

        Dim MeMethodName As String = New StackTrace().GetFrame(0).GetMethod().Name
        Try
            ' System.Timers.Timer repeats by default, so it is stopped first to make each arming
            ' press at most once.
            TimerPcdMessage.Stop()
            Select Case PcdMsgText

                Case PcdMsg?.MsgMoveWrist.Replace("%s", CurTip)
                    If PCD_MessageBox?.HasButton(ENUM_BUTTON_TYPE.BUTTON_TYPE_OK) Then
                        ' Adds another 100 ms wait before OK is pressed.
                        Thread.Sleep(100)
                        PressPcdMsgButton = PCD_MessageBox.PressButton(ENUM_BUTTON_TYPE.BUTTON_TYPE_OK)
                        If DebugMode Then WriteLogFile($"PRC: {MeMethodName}; PCD BUTTON_TYPE_OK pressed")
                    End If

                Case PcdMsg?.MsgPrgSaveAs
                    If PCD_MessageBox?.HasButton(ENUM_BUTTON_TYPE.BUTTON_TYPE_YES) Then
                        PressPcdMsgButton = PCD_MessageBox.PressButton(ENUM_BUTTON_TYPE.BUTTON_TYPE_YES)
                        ' After the save-as prompt is confirmed, the event link is dropped, so no
                        ' later box, comment or status event reaches this form.
                        PCD_Events = Nothing
                        PCD_MessageBox = Nothing
                        If DebugMode Then WriteLogFile($"PRC: {MeMethodName}; PCD BUTTON_TYPE_YES pressed")
                    End If

            End Select
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Clears all message state: it empties the text and label, stops the auto-continue timer,
    ''' restores the remote panel buttons after start and drops the box reference.
    ''' </summary>
    Private Sub PCD_Events_OnPCDMessageBoxClose(PCDMessageBox As PCDMessageBox, PushedBtnID As Integer) Handles PCD_Events.OnPCDMessageBoxClose
        Try

            PcdMsgText = ""

            TimerPcdAutoContinueMsg?.Stop()

            If InvokeRequired Then
                Invoke(Sub() LblPcdMsg.Text = Nothing)
            Else
                LblPcdMsg.Text = Nothing
            End If


            If IsAfterOnStartEvent Then
                RemotePanelButtonsDefaultValues()
            End If

            PCD_MessageBox = Nothing
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace)
        End Try
    End Sub

    Private Sub PCD_Events_OnUpdateStatusMessage(Msg As String) Handles PCD_Events.OnUpdateStatusMessage
        Try

            ' Messages are ignored before program start and while TimerTasteranzeigeMonitor runs.
            If IsAfterOnStartEvent And Not TimerTasteranzeigeMonitor.Enabled Then
                PcdStatusText = Msg
                If InvokeRequired Then
                    Invoke(Sub()
                               lblPCDMISMessageBox.ForeColor = Color.White
                               ' ObjektTimerMsgBoxUpdate is started inside Invoke, on the UI
                               ' thread that owns the form.
                               ObjektTimerMsgBoxUpdate.Start()
                           End Sub)
                Else
                    lblPCDMISMessageBox.ForeColor = Color.White
                    ObjektTimerMsgBoxUpdate.Start()
                End If

            End If

        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Compares a status message with a language string that the application returns through
    ''' SolveExpression on the first command. When Cmds is Nothing, the ?. chain gives Nothing and
    ''' the comparison is skipped; the label refresh is started either way.
    ''' </summary>
    Private Sub OnUpdateStatusMessage(msg As String)


        Try
            lblPCDMISMessageBox.ForeColor = Color.White

            Dim moveCmd As String = PCD.Cmds?.Item(1).SolveExpression("GETSETTING(""LANGSTR(5994)"")").StringValue
            If msg IsNot Nothing AndAlso moveCmd IsNot Nothing AndAlso msg.Equals(moveCmd) Then

                Stop

            End If

            ObjektTimerMsgBoxUpdate.Start()

        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace)
        End Try

    End Sub

#End Region

#Region "ON START"

    ''' <summary>
    ''' Runs when PC-DMIS starts a part program. It clears the pallet re-measure first-run flag,
    ''' switches the form into after-start handling, counts the outputs, sets ModeDCC off and locks
    ''' the start buttons on a separate thread.
    ''' </summary>
    Private Sub PCD_Events_OnStartExecution(PartProg As PCDLRN.PartProgram) Handles PCD_Events.OnStartExecution
        Try

            APPSetting.ErsterLaufBeimNachmessenImPalettenlauf = False

            IsAfterOnStartEvent = True
            AnzahlDerAuswertungenInEKDatei = CounterOutputs()

            PCD.ModeDCC = False

            ThreadDisableStartButtons = New Thread(AddressOf DisableStartButtons) With {.Name = "ThreadDisableStartButtons"}
            ThreadDisableStartButtons.Start()

        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Runs on the worker thread started by OnStartExecution, so the Invoke branch is the normal
    ''' path.
    ''' </summary>
    Private Sub DisableStartButtons()
        Try

            TimerActivateMachineEvents = New Timers.Timer With {.Interval = 100}
            TimerActivateMachineEvents.Start()
            'deaktivieren der Buttoms auf GUI
            If InvokeRequired Then
                Invoke(Sub()
                           butEraseHit.Enabled = False
                           butEraseHit.BackgroundImage = My.Resources.StepBackGrey
                           butContinue.Enabled = False
                           butContinue.BackgroundImage = My.Resources.PlayGray
                       End Sub)
            Else
                butEraseHit.Enabled = False
                butEraseHit.BackgroundImage = My.Resources.StepBackGrey
                butContinue.Enabled = False
                butContinue.BackgroundImage = My.Resources.PlayGray
            End If

        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "LblComment"

    ''' <summary>
    ''' Mirrors a PC-DMIS comment prompt after start. It loads the current command's comment input
    ''' into tbxMeinKommentar, brings the window forward unless minimising is configured, and then
    ''' focuses the box.
    ''' </summary>
    Private Sub PCD_Events_OnCommentInputDialogOpen(CommentInputDialog As CommentInputDialog) Handles PCD_Events.OnCommentInputDialogOpen

        Try

            If IsAfterOnStartEvent Then
                Pcd_InputDialog = CommentInputDialog
                MsgType = "User"
                PcdMsgText = Pcd_InputDialog.Message.ToString()

                If InvokeRequired Then
                    Invoke(Sub()
                               lblPCDMISMessageBox.ForeColor = Color.White
                               tbxMeinKommentar.BackColor = StartFarbe
                               TimerEingabeFeldTimer.Enabled = True
                               tbxMeinKommentar.Visible = True
                               ' PCD.Cmd and PCD.Com are replaced with the command being executed
                               ' now, so later code works with this prompt's comment.
                               PCD.Cmd = PCD.Part.Commands.CurrentCommand
                               PCD.Com = PCD.Cmd.CommentCommand
                               tbxMeinKommentar.Text = PCD.Com.Input

                               If APPSetting.APP_Minimieren = False Then AktiviereFenster(Text)

                               Start_PCDMIS_MsgBox_RemotepanelButtons()

                           End Sub)
                Else
                    lblPCDMISMessageBox.ForeColor = Color.White
                    tbxMeinKommentar.BackColor = StartFarbe
                    TimerEingabeFeldTimer.Enabled = True
                    tbxMeinKommentar.Visible = True
                    PCD.Cmd = PCD.Part.Commands.CurrentCommand
                    PCD.Com = PCD.Cmd.CommentCommand
                    tbxMeinKommentar.Text = PCD.Com.Input

                    If APPSetting.APP_Minimieren = False Then AktiviereFenster(Text)

                    Start_PCDMIS_MsgBox_RemotepanelButtons()
                End If

                ' This Invoke is not guarded. On the UI thread, Control.Invoke runs the delegate
                ' directly, so focus and the refresh happen on either path.
                Invoke(Sub()
                           tbxMeinKommentar.Focus()
                           ObjektTimerMsgBoxUpdate.Start()
                       End Sub)


            End If


        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace)
        End Try

    End Sub

#End Region

#Region "ON OBJECT EXECUTED"

    ''' <summary>
    ''' Forwards each executed command to ObjectExecuted; the arm number is not used.
    ''' </summary>
    Private Sub PCD_Events_OnObjectExecuted2(PartProg As PartProgram, Cmmd As Command, Arm As Integer) Handles PCD_Events.OnObjectExecuted2

        Try

            ObjectExecuted(PartProg, Cmmd)

        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace)
        End Try

    End Sub
#End Region

#Region "DATEIZEITRICHTIG MACHEN"
    ''' <summary>
    ''' Loads the file, takes the child of the root named xElem, parses its xAttr attribute as a
    ''' TimeSpan and returns total seconds; for example, "00:01:30" gives 90. xRoot is only checked
    ''' for Nothing. A missing file, element or attribute, or bad format, all give 0.
    ''' </summary>
    Public Function GetXmlValue(xFile As String, xRoot As String, xElem As String, xAttr As String) As Double
        Try
            Dim elem As XElement = XDocument.Load(xFile).Root.Element(xElem)
            If xRoot IsNot Nothing AndAlso elem IsNot Nothing Then
                Return TimeSpan.FromTicks(TimeSpan.Parse(elem.Attribute(xAttr).Value).Ticks).TotalSeconds
            End If
        Catch ex As Exception
        End Try
        Return 0
    End Function

#End Region

#Region "Vorlauf anzeiger"

    Private Sub LblTimeRemaining_VisibleChanged(sender As Object, e As EventArgs) Handles LblTimeRemaining.VisibleChanged
        Try
            ' When hidden, the label gets text 52 with its {0} placeholder removed, so no old time
            ' is left in it.
            If Not LblTimeRemaining.Visible Then LblTimeRemaining.Text = Lng.Registerkarten?(52).Replace("{0}", "")
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace)
        End Try
    End Sub

#End Region

#Region "startebutton Einzell/Multilauf/Palettenlauf"

    ''' <summary>
    ''' One-shot start of the loaded program. It closes the wait form, runs the before-start
    ''' add-ons, shows the current pallet place, resets the result lists and starts execution
    ''' without waiting. If Part is Nothing, nothing starts.
    ''' </summary>
    Private Sub TimerRunPartProgram_Tick(sender As Object, e As EventArgs) Handles TimerRunPartProgram.Tick
        Try
            TimerRunPartProgram.Stop()

            If My.Forms.FrmWarten?.IsHandleCreated Then My.Forms.FrmWarten.Close()

            If InvokeRequired Then
                Invoke(Sub() RunAddOns(APPSetting.UseAddOns.UseAddOnBeforeProgramStart.Use, APPSetting.UseAddOns.UseAddOnBeforeProgramStart.ListOfUsedMethod, Lng.KommentareFuerMSGBOX(94), "Before start part program"))
            Else
                RunAddOns(APPSetting.UseAddOns.UseAddOnBeforeProgramStart.Use, APPSetting.UseAddOns.UseAddOnBeforeProgramStart.ListOfUsedMethod, Lng.KommentareFuerMSGBOX(94), "Before start part program")
            End If
            ' For example, AktuellerLaufPalette 3 gives text 53, a space and then "3".
            Dim currentRun As String = $"{Lng.Registerkarten?(53)} {APPSetting.AktuellerLaufPalette}"

            If LblCurrentPlace.InvokeRequired Then
                LblCurrentPlace.Invoke(Sub() LblCurrentPlace.Text = currentRun)
            Else
                LblCurrentPlace.Text = currentRun
            End If

            DimenParam = New Engine_PCDLRN.PCDMIS
            DimenCmd = New List(Of ClassDimension)
            DimenCmds = New List(Of ClassDimension)
            PCD.Part?.AsyncExecute()


        Catch ex As Exception
            ' Stopped again here, so an exception cannot leave the trigger running.
            TimerRunPartProgram?.Stop()
            Mdl_ErrorLog.WriteError(ex.StackTrace)
        End Try
    End Sub

#End Region

#Region "Set Focus on ModBusCode"

    ''' <summary>
    ''' Entering the form with the mouse lets SetBarcodeFocusIfNeeded decide whether to move focus.
    ''' </summary>
    Private Sub FrmHaupt_MouseEnter(sender As Object, e As EventArgs) Handles Me.MouseEnter
        SetBarcodeFocusIfNeeded()
    End Sub

#End Region

#Region "Close Contextform"

    ''' <summary>
    ''' Closes the context form as soon as the pointer enters.
    ''' </summary>
    Private Sub Register_MouseEnter(sender As Object, e As EventArgs)

        CloseForm(My.Forms.FrmContext)

    End Sub


    ''' <summary>
    ''' Any pointer movement, hover or focus on the menu bar, progress bar or status strip closes
    ''' the context form.
    ''' </summary>
    Private Sub MenuLeiste_MouseMove(sender As Object, e As MouseEventArgs) Handles MenuLeiste.MouseMove
        CloseForm(My.Forms.FrmContext)
    End Sub
    Private Sub MenuLeiste_GotFocus(sender As Object, e As EventArgs) Handles MenuLeiste.GotFocus
        CloseForm(My.Forms.FrmContext)
    End Sub
    Private Sub MenuLeiste_MouseHover(sender As Object, e As EventArgs) Handles MenuLeiste.MouseHover
        CloseForm(My.Forms.FrmContext)
    End Sub
    Private Sub PP_Fortschritt_MouseMove(sender As Object, e As MouseEventArgs) Handles PP_Fortschritt.MouseMove
        CloseForm(My.Forms.FrmContext)
    End Sub

    Private Sub TooStatus_MouseMove(sender As Object, e As MouseEventArgs) Handles tooStatus.MouseMove
        CloseForm(My.Forms.FrmContext)
    End Sub

#End Region

#Region "posOnTop"
    ''' <summary>
    ''' Setting TopMost to True and then back to the configured value after 10 ms brings the form to
    ''' the front once, even when APPImmerVorne is False.
    ''' </summary>
    Private Sub FrmHaupt_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        Try

            If Visible Then
                'Das Form immer an oberster Stelle darstellen

                TopMost = True
                System.Threading.Thread.Sleep(10)
                TopMost = APPSetting.APPImmerVorne
            End If

        Catch ex As Exception

        End Try
    End Sub

#End Region


#Region "Listen speichern"
    ''' <summary>
    ''' For each changed list (single, multiple, pallet), it asks whether to save. On yes, it saves,
    ''' stores the list path, then compares the grid rows with the file at that path and clears the
    ''' stored path if they differ. On no, it restores the stored path from settings.
    ''' </summary>
    Private Sub SaveListsIfNeeded()
        Dim MeMethodName As String = New StackTrace().GetFrame(0).GetMethod().Name
        Try

            ' -----------------------------
            ' --- Save modified listbox ---
            ' -----------------------------
            If GeladeneListeGeaendert Then
                If InfoListeSpeichern(Lng.Registerkarten(1)) Then
                    SchaltflaecheEinzelllaufSpeichern()
                    SaveLoadedList("Einzellauf") 'Speicher den Dateipfad und den Name für das nächste Mal!
                    Dim NewDatei As List(Of String) = GetDgvContent(dgvMessauftragEinzell)
                    ' If this read differs from the grid, the stored path is cleared instead of
                    ' pointing at a file with other content.
                    Dim OldDatei As List(Of String) = GetFileContent(MeMethodName, APPSetting.GeladeneListe.Einzellauf).ToList
                    If Not ContentsEquals(NewDatei, OldDatei) Then
                        APPSetting.GeladeneListe.Einzellauf = ""
                    End If
                Else
                    APPSetting.GeladeneListe.Einzellauf = GetOriginalList(0)
                End If
            End If

            ' --------------------------------
            ' --- Save modified listbox Set
            ' --------------------------------
            If GeladeneListeListeGeaendert Then
                ' The multiple-run list uses its own InfoListeListeSpeichern prompt, while the
                ' single and pallet lists share InfoListeSpeichern.
                If InfoListeListeSpeichern(Lng.Registerkarten(2)) Then
                    SchaltflaecheListenListeSpeichern()
                    SaveLoadedList("Mehrfachlauf") 'Speicher den Dateipfad und den Name für das nächste Mal!

                    Dim NewDatei As List(Of String) = GetDgvContent(dgvMessauftragListen)
                    Dim OldDatei As List(Of String) = GetFileContent(MeMethodName, APPSetting.GeladeneListe.Mehrfachlauf.Liste).ToList
                    If Not ContentsEquals(NewDatei, OldDatei) Then
                        APPSetting.GeladeneListe.Mehrfachlauf.Liste = ""
                    End If
                Else
                    APPSetting.GeladeneListe.Mehrfachlauf.Liste = GetOriginalList(1)
                End If
            End If

            ' ----------------------------------
            ' --- Save modified listbox Pallet
            ' ----------------------------------

            If GeladenePalettenlaufProgrammListeGeaendert Then
                If InfoListeSpeichern(Lng.Registerkarten(17)) Then
                    SchaltflaechePalettenprogrammListeSpeichern()
                    SaveLoadedList("Palettenlauf") 'Speicher den Dateipfad und den Name für das nächste Mal!
                    Dim NewDatei As List(Of String) = GetDgvContent(dgvMessauftragListenPalettenlauf)
                    Dim OldDatei As List(Of String) = GetFileContent(MeMethodName, APPSetting.GeladeneListe.Palettenlauf).ToList
                    If Not ContentsEquals(NewDatei, OldDatei) Then
                        APPSetting.GeladeneListe.Palettenlauf = ""
                    End If
                Else
                    APPSetting.GeladeneListe.Palettenlauf = GetOriginalList(2)
                End If
            End If
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Index 0 is the single list, 1 the multiple list and 2 the pallet list. Any other index, and
    ''' any exception, gives an empty string.
    ''' </summary>
    Private Function GetOriginalList(i As Integer) As String
        Try

            Dim original As String = String.Empty

            ' The INI file name is appended directly, so this folder path must already end with a
            ' separator.
            Dim settingDir As String = APPSetting.FolderAlleUserEinstellungen

            ' When the settings path is selectable, values come from INI files in the user
            ' settings folder; otherwise they come from the registry.
            If APPSetting.APPEinstellungenPfadWaehlbar Then

                Select Case i
                    Case 0
                        original = IniRead("AppSettings", "GeladeneListe.Einzellauf", "", settingDir & "EinzellaufEinrichtung.ini")
                    Case 1
                        original = IniRead("AppSettings", "GeladeneListe.Mehrfachlauf.Liste", "", settingDir & "ListenListe.ini")
                    Case 2
                        original = IniRead("AppSettings", "GeladeneListe.Palettenlauf", "", settingDir & "PalettenprogrammeListe.ini")
                End Select

            Else

                Select Case i
                    Case 0
                        original = RegKey("GeladeneListe.Einzellauf", "")
                    Case 1
                        original = RegKey("GeladeneListe.Mehrfachlauf.Liste", "")
                    Case 2
                        original = RegKey("GeladeneListe.Palettenlauf", "")

                End Select
            End If

            Return original
        Catch
            Return String.Empty
        End Try
    End Function

#End Region

#Region "AutoReload"

#End Region

End Class
