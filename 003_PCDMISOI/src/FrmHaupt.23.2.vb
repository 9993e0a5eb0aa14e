' Handles PCD-DMIS automation events for the main form and keeps its UI in step with them. The
' start-execution handler sets IsAfterOnStartEvent, which gates the message-box, status and
' comment-dialog handlers. Before it is set, only a schema-mismatch text and the save-as prompt
' are acted on. Message boxes that match configured texts are answered by a short System.Timers
' timer whose handler presses OK or Yes, and the close handler clears the shared PcdMsgText and
' PCD_MessageBox state. The rest covers a timed program start that runs add-ons before
' AsyncExecute, closing the context form on mouse movement, and saving or restoring the three job
' lists by comparing grid rows with file contents.
Imports System.Diagnostics.Debugger
Imports System.IO
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.ComTypes
Imports System.Threading
Imports System.Timers
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Xml
Imports Engine_PCDLRN
Imports PCDOIAddOn_AfterCreatingFileForSettingsByPalletRun
Imports PCDOIAddOn_AfterReceivedDataFromBarCodeReader
Imports PCDOIAddOn_BeforeProgramStart
Imports PCDOIAddOn_OnStartOfOperatorInterface
Imports PCDLRN

Partial Public Class FrmHaupt
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Called when PCD-DMIS opens a message box. It stores the box and its text in shared fields
    ''' that TimerPcdMessage_Tick and the close handler read later. Before execution starts it only
    ''' watches for the schema-mismatch text and the save-as prompt. After that it colours the
    ''' message, wires the remote-panel buttons and may schedule an automatic button press.
    ''' </summary>
    Private Sub PCD_Events_OnPCDMessageBoxOpen(PCDMessageBox As PCDMessageBox)
        Dim Wert As Boolean = True
        Dim prc = New StackTrace().GetFrame(0).GetMethod().Name

        ' Reset on every box so that the Finally block drops PCD_Events only for a box that
        ' actually carried the schema text.
        WrongSchema = False

        Try
            PCD_MessageBox = PCDMessageBox
            PcdMsgText = PCDMessageBox.Message.ToString
            Dim CaptionText = PCDMessageBox.Caption.ToString()

            If IsAfterOnStartEvent Then
                Dim PcdMsgButtonPressed As Boolean
                MsgType = "User"
                ' PCD-DMIS events can arrive off the UI thread, so every control access in these
                ' handlers goes through Invoke when it is required.
                If InvokeRequired Then
                    Invoke(Sub()
                               lblPCDMISMessageBox.ForeColor = AdjustColor(lblPCDMISMessageBox.BackColor,
                                                                           Color.DarkGreen,
                                                                           Color.Yellow)
                           End Sub)
                Else
                    lblPCDMISMessageBox.ForeColor = AdjustColor(lblPCDMISMessageBox.BackColor,
                                                                Color.DarkGreen,
                                                                Color.Yellow)
                End If


                If InvokeRequired Then
                    Invoke(Sub()
                               PcdMsgButtonPressed = Start_PCDMIS_MsgBox_RemotepanelButtons()
                           End Sub)
                Else
                    PcdMsgButtonPressed = Start_PCDMIS_MsgBox_RemotepanelButtons()
                End If

                ' Finds the live dialog window by its caption and reads the text of control 1,
                ' which fills PcdMsgOkButtonText.
                pcdMsgBoxHWnd = MdlAPI.FindWindow(Nothing, CaptionText)
                PcdMsgOkButtonText = GetTextFromControl(pcdMsgBoxHWnd, 1)

                ' A caption such as "OK (10)" gives True and a plain "OK" gives False. Only the
                ' presence of both parentheses is checked, not their order or content.
                PcdAutoContinueMsg = PcdMsgOkButtonText.Contains("(") AndAlso PcdMsgOkButtonText.Contains(")")

                If InvokeRequired Then
                    Invoke(Sub()
                               ObjektTimerMsgBoxUpdate.Start()
                           End Sub)
                Else
                    ObjektTimerMsgBoxUpdate.Start()
                End If

                If DebugMode Then Mdl_ErrorLog.WriteLogFile($"PRC: {prc}; PCD Message text = {PcdMsgText.Replace(vbLf, " ")}",
                                                            NameOf(PCD_Events_OnPCDMessageBoxOpen))
                If DebugMode Then Mdl_ErrorLog.WriteLogFile($"PRC: {prc}; PCD MsgMoveWrist from DLL = {PcdMsg?.MsgMoveWrist?.ToString()}",
                                                            NameOf(PCD_Events_OnPCDMessageBoxOpen))

                ' Without the configured message texts in PcdMsg there is nothing to match
                ' against, so no automatic press is scheduled.
                If PcdMsg IsNot Nothing Then

                    If DebugMode Then Mdl_ErrorLog.WriteLogFile($"PRC: {prc}; Compared Message text = {PcdMsg.MsgMoveWrist.Replace("%s", CurTip)}",
                                                                NameOf(PCD_Events_OnPCDMessageBoxOpen))

                    ' Matches the exact message text against the templates. The move-wrist
                    ' template has its %s replaced by CurTip, so with a template "Move to %s" and
                    ' CurTip "T1A0B0" only "Move to T1A0B0" matches.
                    Select Case PcdMsgText

                        Case PcdMsg?.MsgMoveWrist.Replace("%s", CurTip)
                            ' For a move-wrist message, the automatic OK depends on the run type
                            ' and that type's ignore flag. Any Lauftyp other than these two never
                            ' schedules a press here.
                            Select Case APPSetting.Lauftyp
                                Case "Mehrfachlauf"
                                    If DebugMode Then Mdl_ErrorLog.WriteLogFile($"PRC: {prc}; IgnorePcdMsg.MoveWristMulti = {APPSetting.IgnorePcdMsg.MoveWristMulti}",
                                                                                NameOf(PCD_Events_OnPCDMessageBoxOpen))

                                    If DebugMode Then Mdl_ErrorLog.WriteLogFile($"PRC: {prc}; First part of multiple run = {FirstMrEndMulti}",
                                                                      NameOf(PCD_Events_OnPCDMessageBoxOpen))

                                    If APPSetting.IgnorePcdMsg.MoveWristMulti Then
                                        If DebugMode Then Mdl_ErrorLog.WriteLogFile($"PRC: {prc}; TimerPcdMessage.Start Mehrfachlauf",
                                                                                    NameOf(PCD_Events_OnPCDMessageBoxOpen))
                                        ' A new System.Timers.Timer assigned to the WithEvents
                                        ' field takes over the Handles wiring.
                                        ' TimerPcdMessage_Tick therefore runs about 100 ms later
                                        ' on a pool thread, after this handler has returned.
                                        TimerPcdMessage = New System.Timers.Timer With {.Interval = 100}
                                        TimerPcdMessage.Start()
                                    End If

                                Case "Palettenlauf"

                                    If DebugMode Then Mdl_ErrorLog.WriteLogFile($"PRC: {prc}; IgnorePcdMsg.MoveWristPallet = {APPSetting.IgnorePcdMsg.MoveWristPallet}",
                                                                                 NameOf(PCD_Events_OnPCDMessageBoxOpen))
                                    If DebugMode Then Mdl_ErrorLog.WriteLogFile($"PRC: {prc}; First Ficture Place = {APPSetting.FirstFicturePlace}",
                                                                      NameOf(PCD_Events_OnPCDMessageBoxOpen))

                                    If APPSetting.IgnorePcdMsg.MoveWristPallet Then
                                        If DebugMode Then Mdl_ErrorLog.WriteLogFile($"PRC: {prc}; TimerPcdMessage.Start Palettenlauf",
                                                                                    NameOf(PCD_Events_OnPCDMessageBoxOpen))
                                        TimerPcdMessage = New System.Timers.Timer With {.Interval = 100}
                                        TimerPcdMessage.Start()
                                    End If

                            End Select

                        ' The save-as prompt is scheduled for an automatic Yes regardless of run
                        ' type.
                        Case PcdMsg?.MsgPrgSaveAs
                            TimerPcdMessage = New System.Timers.Timer With {.Interval = 100}
                            TimerPcdMessage.Start()

                        Case Else
                    End Select

                End If

            Else
                ' Before execution, the file name of ProgrammVerzeichnis is searched for
                ' case-insensitively as "<name> (Schema:". For a path ending in Part.PRG, the
                ' upper-cased text must contain "PART.PRG (SCHEMA:".
                Dim ProgrammName As String = Path.GetFileName(ProgrammVerzeichnis)

                If PcdMsgText.ToUpper.Contains($"{ProgrammName} (Schema:".ToUpper) Then
                    pcdMsgBoxHWnd = MdlAPI.FindWindow(Nothing, CaptionText)
                    ' Passes -1 as the insert-after handle with zero position and size, which puts
                    ' the schema message window in the topmost band so it stays visible.
                    SetWindowPos(pcdMsgBoxHWnd, New IntPtr(-1), 0, 0, 0, 0, 40)

                    WrongSchema = True
                ElseIf PcdMsgText.Equals(PcdMsg?.MsgPrgSaveAs) Then
                    TimerPcdMessage = New System.Timers.Timer With {.Interval = 100}
                    TimerPcdMessage.Start()
                End If

            End If

        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        Finally
            ' Runs even after an exception and releases PCD_Events only when the schema text was
            ' seen.
            If WrongSchema Then PCD_Events = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' One-shot responder for the timer scheduled by the open handler. It matches PcdMsgText again
    ''' at tick time, so if the box was closed in between, the cleared text or the Nothing
    ''' PCD_MessageBox means no button is pressed.
    ''' </summary>
    Private Sub TimerPcdMessage_Tick(sender As Object, e As EventArgs) Handles TimerPcdMessage.Elapsed
        Dim prc = New StackTrace().GetFrame(0).GetMethod().Name

        Try
            ' System.Timers.Timer repeats by default (AutoReset), so it is stopped first to make
            ' it fire only once.
            TimerPcdMessage.Stop()

            Select Case PcdMsgText
                Case PcdMsg?.MsgMoveWrist.Replace("%s", CurTip)
                    ' When PCD_MessageBox is Nothing, the ?. yields Nothing, which If treats as
                    ' False.
                    If PCD_MessageBox?.HasButton(ENUM_BUTTON_TYPE.BUTTON_TYPE_OK) Then
                        Sleep(100)
                        PressPcdMsgButton = PCD_MessageBox.PressButton(ENUM_BUTTON_TYPE.BUTTON_TYPE_OK)
                        If DebugMode Then Mdl_ErrorLog.WriteLogFile($"PRC: {prc}; PCD BUTTON_TYPE_OK pressed",
                                                                    NameOf(TimerPcdMessage_Tick))
                    End If

                Case PcdMsg?.MsgPrgSaveAs
                    If PCD_MessageBox?.HasButton(ENUM_BUTTON_TYPE.BUTTON_TYPE_YES) Then
                        PressPcdMsgButton = PCD_MessageBox.PressButton(ENUM_BUTTON_TYPE.BUTTON_TYPE_YES)
                        ' After save-as is confirmed, both the event object and the box reference
                        ' are dropped.
                        PCD_Events = Nothing
                        PCD_MessageBox = Nothing
                        If DebugMode Then Mdl_ErrorLog.WriteLogFile($"PRC: {prc}; PCD BUTTON_TYPE_YES pressed",
                                                                    NameOf(TimerPcdMessage_Tick))
                    End If

                Case Else
            End Select

        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Clears the state set when the box opened: the text that TimerPcdMessage_Tick matches
    ''' against, the auto-continue timer, the label and the box reference. Remote-panel buttons are
    ''' reset only once execution has started, mirroring the open handler.
    ''' </summary>
    Private Sub PCD_Events_OnPCDMessageBoxClose(PCDMessageBox As PCDMessageBox,
                                                PushedBtnID As Integer)
        Dim Wert As Boolean = True

        Try
            PcdMsgText = ""
            TimerPcdAutoContinueMsg?.Stop()

            If InvokeRequired Then
                Invoke(Sub()
                           LblPcdMsg.Text = Nothing
                       End Sub)
            Else
                LblPcdMsg.Text = Nothing
            End If

            If IsAfterOnStartEvent Then RemotePanelButtonsDefaultValues()

            PCD_MessageBox = Nothing

        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub


    ''' <summary>
    ''' Status text is ignored before execution starts and while TimerTasteranzeigeMonitor is
    ''' enabled. Otherwise it is stored in PcdStatusText and shown in white, unlike user messages,
    ''' whose colour the open handler gets from AdjustColor.
    ''' </summary>
    Private Sub PCD_Events_OnUpdateStatusMessage(Msg As String)
        Try

            If Not IsAfterOnStartEvent Or TimerTasteranzeigeMonitor.Enabled Then Exit Sub

            PcdStatusText = Msg

            If InvokeRequired Then
                Invoke(Sub()
                           lblPCDMISMessageBox.ForeColor = Color.White
                           ObjektTimerMsgBoxUpdate.Start()
                       End Sub)
            Else
                lblPCDMISMessageBox.ForeColor = Color.White
                ObjektTimerMsgBoxUpdate.Start()
            End If

        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Shows status in white and restarts the display timer. It also asks PCD-DMIS for the string
    ''' from GETSETTING("LANGSTR(5994)"), and when msg equals it exactly it calls Debugger.Break
    ''' (imported above), which halts in an attached debugger.
    ''' </summary>
    Private Sub OnUpdateStatusMessage(msg As String)
        Try
            lblPCDMISMessageBox.ForeColor = Color.White

            ' The ?. chain yields Nothing when PCD.Cmds is Nothing, so the comparison below is
            ' skipped instead of throwing.
            Dim pcdreturn = PCD.Cmds?.Item(1).SolveExpression("GETSETTING(""LANGSTR(5994)"")").StringValue
            If msg IsNot Nothing AndAlso pcdreturn IsNot Nothing AndAlso msg.Equals(pcdreturn) Then
                Break()
            End If

            ObjektTimerMsgBoxUpdate.Start()

        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Runs when PCD-DMIS starts executing a part program. Setting IsAfterOnStartEvent here is what
    ''' switches the message-box, status and comment handlers into their active behaviour.
    ''' </summary>
    Private Sub PCD_Events_OnStartExecution(PartProg As PartProgram)
        Try
            APPSetting.ErsterLaufBeimNachmessenImPalettenlauf = False
            IsAfterOnStartEvent = True
            AnzahlDerAuswertungenInEKDatei = CounterOutputs()
            PCD.ModeDCC = False
            ' Button greying runs on its own thread so this event handler returns quickly. That
            ' thread marshals back to the UI through Invoke.
            ThreadDisableStartButtons = New Threading.Thread(AddressOf DisableStartButtons) With {.Name = "ThreadDisableStartButtons"}
            ThreadDisableStartButtons.Start()
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Starts the 100 ms TimerActivateMachineEvents and greys out the erase-hit and continue
    ''' buttons with their grey images. Any exception ends the method silently, without logging.
    ''' </summary>
    Private Sub DisableStartButtons()
        Try
            TimerActivateMachineEvents = New System.Timers.Timer With {.Interval = 100}
            TimerActivateMachineEvents.Start()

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
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Once execution has started, mirrors a PCD-DMIS comment input dialog in tbxMeinKommentar,
    ''' prefilled with the Input of the current comment command. The dialog itself is kept in
    ''' Pcd_InputDialog.
    ''' </summary>
    Private Sub PCD_Events_OnCommentInputDialogOpen(CommentInputDialog As CommentInputDialog)

        Dim Value As Boolean = True

        Try
            If Not IsAfterOnStartEvent Then Exit Sub

            Pcd_InputDialog = CommentInputDialog
            MsgType = "User"

            PcdMsgText = Pcd_InputDialog.Message.ToString()

            If Me.InvokeRequired Then
                Me.Invoke(Sub()
                              lblPCDMISMessageBox.ForeColor = Color.White
                              tbxMeinKommentar.BackColor = StartFarbe
                              TimerEingabeFeldTimer.Enabled = True
                              tbxMeinKommentar.Visible = True

                              ' Reads the command PCD-DMIS is currently on and relies on it being
                              ' the comment that opened the dialog.
                              PCD.Cmd = PCD.Part.Commands.CurrentCommand()
                              PCD.Com = PCD.Cmd.CommentCommand
                              tbxMeinKommentar.Text = PCD.Com.Input

                              ' The window is brought forward only when the minimise setting is
                              ' off.
                              If APPSetting.APP_Minimieren = False Then AktiviereFenster(Me.Text)
                              Start_PCDMIS_MsgBox_RemotepanelButtons()
                          End Sub)
            Else
                lblPCDMISMessageBox.ForeColor = Color.White
                tbxMeinKommentar.BackColor = StartFarbe
                TimerEingabeFeldTimer.Enabled = True
                tbxMeinKommentar.Visible = True

                PCD.Cmd = PCD.Part.Commands.CurrentCommand()
                PCD.Com = PCD.Cmd.CommentCommand
                tbxMeinKommentar.Text = PCD.Com.Input

                If APPSetting.APP_Minimieren = False Then AktiviereFenster(Me.Text)
                Start_PCDMIS_MsgBox_RemotepanelButtons()
            End If

            ' Invoke is called unconditionally here. From the UI thread it runs the delegate
            ' synchronously, so focus is set after the box has been made visible above.
            Me.Invoke(Sub()
                          tbxMeinKommentar.Focus()
                          ObjektTimerMsgBoxUpdate.Start()
                      End Sub)

        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Forwards each executed object to ObjectExecuted; the Arm argument is not passed on.
    ''' </summary>
    Private Sub PCD_Events_OnObjectExecuted2(PartProg As PartProgram, Cmmd As Command, Arm As Integer)
        Try
            ObjectExecuted(PartProg, Cmmd)
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Reads a time span from attribute xAttr of element xElem directly under the document root and
    ''' returns it in seconds; for example, "00:01:30" gives 90. xRoot is only tested for Nothing. A
    ''' missing file, element or attribute, or an unparsable value, all return 0.
    ''' </summary>
    Public Function GetXmlValue(ByVal xFile As String,
                                ByVal xRoot As String,
                                ByVal xElem As String,
                                ByVal xAttr As String) As Double

        Try
            Dim xml As XDocument = XDocument.Load(xFile)
            Dim cycleTime As XElement = xml.Root.Element(xElem)

            If xRoot Is Nothing OrElse cycleTime Is Nothing Then
                Return 0
            End If

            ' A missing attribute makes .Value throw, and the empty Catch turns that into 0.
            Dim timeSpan As TimeSpan = TimeSpan.Parse(cycleTime.Attribute(xAttr).Value)

            Return TimeSpan.FromTicks(timeSpan.Ticks).TotalSeconds

        Catch
        End Try

        Return 0
    End Function

    ''' <summary>
    ''' When the label is hidden, its text is reset to template 52 with the {0} placeholder removed,
    ''' so a stale time is not shown when it appears again.
    ''' </summary>
    Private Sub LblTimeRemaining_VisibleChanged(sender As Object, e As EventArgs) Handles LblTimeRemaining.VisibleChanged
        Try

            If LblTimeRemaining.Visible Then Exit Sub
            LblTimeRemaining.Text = Lng.Registerkarten?(52).Replace("{0}", "")

        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Deferred start of a part program. The timer fires once, the waiting form is closed, the
    ''' before-start add-ons run on the UI thread, the current pallet place is shown and the
    ''' dimension collections are reset. Only then is the machine run started asynchronously.
    ''' </summary>
    Private Sub TimerRunPartProgram_Tick(sender As Object, e As EventArgs) Handles TimerRunPartProgram.Tick
        Dim Wert As Boolean = True

        Try
            ' Stopped first so the start sequence runs once per timer start.
            If InvokeRequired Then
                Invoke(Sub()
                           TimerRunPartProgram.Stop()
                       End Sub)
            Else
                TimerRunPartProgram.Stop()
            End If

            If My.Forms.FrmWarten?.IsHandleCreated Then My.Forms.FrmWarten.Close()

            Me.Invoke(Sub()
                          RunAddOns(APPSetting.UseAddOns.UseAddOnBeforeProgramStart.Use,
                                    APPSetting.UseAddOns.UseAddOnBeforeProgramStart.ListOfUsedMethod,
                                    Lng.KommentareFuerMSGBOX(94),
                                    "Before start part program")
                      End Sub)

            Dim CurrentPlaceText As String = $"{Lng.Registerkarten(53)} {APPSetting.AktuellerLaufPalette}"
            If LblCurrentPlace.InvokeRequired Then
                LblCurrentPlace.Invoke(Sub()
                                           LblCurrentPlace.Text = CurrentPlaceText
                                       End Sub)
            Else
                LblCurrentPlace.Text = CurrentPlaceText
            End If

            ' New containers for each run keep dimension results from the previous run out of this
            ' one.
            DimenParam = New PCDMIS
            DimenCmd = New List(Of ClassDimension)
            DimenCmds = New List(Of ClassDimension)

            ' If PCD.Part is Nothing, the ?. skips the start without an exception.
            PCD.Part?.AsyncExecute() 'Maschinenlauf starten

        Catch ex As Exception
            ' Stopped again in case the exception came before the first Stop.
            TimerRunPartProgram.Stop()
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Gives focus to the barcode input when the pointer enters the form, if
    ''' SetBarcodeFocusIfNeeded finds it necessary.
    ''' </summary>
    Private Sub FrmHaupt_MouseEnter(sender As Object, e As EventArgs) Handles Me.MouseEnter
        SetBarcodeFocusIfNeeded()
    End Sub

    ''' <summary>
    ''' Pointer movement over the tabs, menu bar, progress bar or status bar closes FrmContext
    ''' through CloseForm.
    ''' </summary>
    Private Sub Register_MouseEnter(sender As Object, e As EventArgs)
        CloseForm(My.Forms.FrmContext)
    End Sub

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

    ''' <summary>
    ''' Briefly setting TopMost and then restoring APPImmerVorne raises the form above other windows
    ''' once each time it becomes visible, even when it is not meant to stay on top. Exceptions are
    ''' ignored.
    ''' </summary>
    Private Sub FrmHaupt_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        Try
            If Visible Then
                ' Toggle Order of PCDMIS Message Box and Dimension Box
                TopMost = True
                Thread.Sleep(10)
                TopMost = APPSetting.APPImmerVorne
            End If

        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Handles unsaved changes in the single-run, multiple-run and pallet-run lists in three
    ''' parallel blocks. For each changed list the user is asked. On confirmation the grid is saved
    ''' and compared with the file the loaded-list path points to, and the path is cleared if they
    ''' differ. On refusal the path is restored from stored settings through GetOriginalList with
    ''' index 0, 1 or 2.
    ''' </summary>
    Private Sub SaveListsIfNeeded()

        Dim prc = New StackTrace().GetFrame(0).GetMethod().Name

        Try
            Dim LoadedListContent As List(Of String)

            If GeladeneListeGeaendert Then
                If InfoListeSpeichern(Lng.Registerkarten(1)) Then
                    SchaltflaecheEinzelllaufSpeichern()
                    SaveLoadedList("Einzellauf")
                    Dim ContentOfDgv As List(Of String) = GetDgvContent(dgvMessauftragEinzell)
                    LoadedListContent = GetFileContent(prc, APPSetting.GeladeneListe.Einzellauf, Nothing).ToList()
                    ' An empty path marks the grid as no longer matching any saved file.
                    If Not ContentsEquals(ContentOfDgv, LoadedListContent) Then APPSetting.GeladeneListe.Einzellauf = ""
                Else
                    APPSetting.GeladeneListe.Einzellauf = GetOriginalList(0)
                End If
            End If

            If GeladeneListeListeGeaendert Then
                If InfoListeListeSpeichern(Lng.Registerkarten(2)) Then
                    SchaltflaecheListenListeSpeichern()
                    SaveLoadedList("Mehrfachlauf")
                    Dim ContentOfDgv As List(Of String) = GetDgvContent(dgvMessauftragListen)
                    LoadedListContent = GetFileContent(prc, APPSetting.GeladeneListe.Mehrfachlauf.Liste, Nothing).ToList()
                    If Not ContentsEquals(ContentOfDgv, LoadedListContent) Then APPSetting.GeladeneListe.Mehrfachlauf.Liste = ""
                Else
                    APPSetting.GeladeneListe.Mehrfachlauf.Liste = GetOriginalList(1)
                End If
            End If

            If GeladenePalettenlaufProgrammListeGeaendert Then
                If InfoListeSpeichern(Lng.Registerkarten(17)) Then
                    SchaltflaechePalettenprogrammListeSpeichern()
                    SaveLoadedList("Palettenlauf")
                    Dim ContentOfDgv As List(Of String) = GetDgvContent(dgvMessauftragListenPalettenlauf)
                    LoadedListContent = GetFileContent(prc, APPSetting.GeladeneListe.Palettenlauf, Nothing).ToList()
                    If Not ContentsEquals(ContentOfDgv, LoadedListContent) Then APPSetting.GeladeneListe.Palettenlauf = ""
                Else
                    APPSetting.GeladeneListe.Palettenlauf = GetOriginalList(2)
                End If
            End If
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the stored loaded-list path for index 0 (single run), 1 (multiple run) or 2 (pallet
    ''' run). When APPEinstellungenPfadWaehlbar is True it reads an ini file in
    ''' FolderAlleEinstellungen, otherwise it reads the registry through RegKey. Any other index, or
    ''' any exception, gives an empty string.
    ''' </summary>
    Private Function GetOriginalList(i As Integer) As String
        Dim Wert As Boolean = True

        Try
            Dim intReturnValue As String = String.Empty
            Dim AppSettingsFolder As String = APPSetting.FolderAlleEinstellungen

            If APPSetting.APPEinstellungenPfadWaehlbar = Wert Then
                Select Case i
                    Case 0
                        ' The folder is joined to the file name without a separator, so
                        ' FolderAlleEinstellungen must already end with one.
                        intReturnValue = IniRead("AppSettings", "GeladeneListe.Einzellauf", "",
                                                 AppSettingsFolder & "EinzellaufEinrichtung.ini")
                    Case 1
                        intReturnValue = IniRead("AppSettings", "GeladeneListe.Mehrfachlauf.Liste", "",
                                                 AppSettingsFolder & "ListenListe.ini")
                    Case 2
                        intReturnValue = IniRead("AppSettings", "GeladeneListe.Palettenlauf", "",
                                                 AppSettingsFolder & "PalettenprogrammeListe.ini")
                End Select
            Else
                Select Case i
                    Case 0
                        intReturnValue = RegKey("GeladeneListe.Einzellauf", "")
                    Case 1
                        intReturnValue = RegKey("GeladeneListe.Mehrfachlauf.Liste", "")
                    Case 2
                        intReturnValue = RegKey("GeladeneListe.Palettenlauf", "")
                End Select
            End If

            Return intReturnValue

        Catch
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Turns a job grid into one line per row, "program;path;barcode;image path;flag", for
    ''' comparison with a list file. Each known grid has its own program column, while the two list
    ''' grids share the path, barcode and image columns. Any other grid, or a grid with one row or
    ''' fewer, gives an empty list.
    ''' </summary>
    Private Function GetDgvContent(ByVal dgv As DataGridView) As List(Of String)
        Try
            Dim intPfadFrei As Integer
            Dim ColumnProgramm As String = Nothing
            Dim ColumnProgrammPfad As String = Nothing
            Dim ColumnBarcode As String = Nothing
            Dim ColumnBildPfad As String = Nothing

            If dgv Is dgvMessauftragEinzell Then
                ColumnProgramm = "Programm_Einzell"
                ColumnProgrammPfad = "Pfad_Einzell"
                ColumnBarcode = "Barcode_Einzell"
                ColumnBildPfad = "BildPfad_Einzell"
            ElseIf dgv Is dgvMessauftragListen Then
                ColumnProgramm = "Liste_Liste"
                ColumnProgrammPfad = "Pfad_Liste"
                ColumnBarcode = "Barcode_Liste"
                ColumnBildPfad = "BildPfad_Liste"
            ElseIf dgv Is dgvMessauftragListenPalettenlauf Then
                ColumnProgramm = "Programm_Liste"
                ColumnProgrammPfad = "Pfad_Liste"
                ColumnBarcode = "Barcode_Liste"
                ColumnBildPfad = "BildPfad_Liste"
            Else
                Return New List(Of String)
            End If

            Dim ListCurrentPartstoMeasured As New List(Of String)
            ' RowCount includes the new-row placeholder when adding rows is allowed, so a single
            ' row is treated as empty. The placeholder and rows without a program name are skipped
            ' below.
            If dgv.RowCount > 1 Then
                For Each r As DataGridViewRow In dgv.Rows
                    If r.IsNewRow OrElse String.IsNullOrEmpty(CStr(r.Cells(ColumnProgramm).FormattedValue)) Then Continue For
                    ' Rows coloured FarbeFrei or black get flag 0, and any other colour gets 1. A
                    ' black row "P1", "C:\P1.PRG", "123", "" becomes "P1;C:\P1.PRG;123;;0".
                    Select Case r.DefaultCellStyle.ForeColor
                        Case APPSetting.FarbeFrei, Color.Black
                            intPfadFrei = 0
                        Case Else
                            intPfadFrei = 1
                    End Select
                    ListCurrentPartstoMeasured.Add(String.Join(";", {r.Cells(ColumnProgramm).FormattedValue, r.Cells(ColumnProgrammPfad).FormattedValue,
                                                   r.Cells(ColumnBarcode).FormattedValue, r.Cells(ColumnBildPfad).FormattedValue, intPfadFrei}))
                Next

                Return ListCurrentPartstoMeasured
            End If

        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try

        ' Reached after an exception or when the grid has no data rows.
        Return New List(Of String)
    End Function

End Class
