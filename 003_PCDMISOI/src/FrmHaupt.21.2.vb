' Connects this form to PCDLRN part-program callbacks and to its own controls while a measurement
' runs. Command callbacks act only once IsAfterOnStartEvent is set. Before and after each command
' they track the DCC mode and the tip, and they bring the PCDLRN windows forward for hyper
' commands. The window state they replace is saved in the shared OnHyperOpen object and restored
' afterwards. The remote panel callbacks store the execute dialog's window handle and button IDs,
' and then start timers that read that dialog's controls to copy the remaining time and progress
' onto this form. Control events save pallet values, and button images are compared by hash to
' switch between their normal and set images.
Imports System.Text.RegularExpressions
Imports PCDLRN
Imports Timer = System.Timers.Timer

Partial Public Class FrmHaupt
    Inherits System.Windows.Forms.Form

#Region " --- E V E N T S ------------------------------------"

    ''' <summary>
    ''' Wenn sich der Inhalt der StausLeiste ändert, wird die Play-Taste eingeschaltet bzw ausgeschalten
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    '''
    Private Sub StatusText_BackColorChanged(sender As Object, e As EventArgs) Handles StatusText.BackColorChanged
        ' Passes the new back colour to AdjustColor together with black and white, so the text
        ' colour is worked out again on every status colour change.
        StatusText.ForeColor = AdjustColor(StatusText.BackColor, Color.Black, Color.White)
    End Sub

    ''' <summary>
    ''' Wenn das Eingabefeld für den Barkode einfährt, soll auch der Button um das Tafspeichern einfahren
    ''' Dieser wird nur benötigt, wenn das Messprogramm mittels Barkodenummer gestartet wird und dann von Hand das Messprogramm gestartet wird  
    ''' Wird durch die Property Changed an der Textbox Barkode getriggert
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' 
    Private Sub TbxBarkodeStart_VisibleChanged(sender As Object, e As EventArgs) Handles tbxBarkodeStart.VisibleChanged
        ' Only hiding is passed on. Showing the barcode box again leaves MnuFlash as it is.
        If tbxBarkodeStart.Visible = False Then
            MnuFlash.Visible = False
        End If
    End Sub
    '''<summary>
    ''' Blendet die Start/Beenden Taste ein.
    '''  </summary>
    Private Sub StatusText_TextChanged(sender As Object, e As EventArgs) Handles StatusText.TextChanged
        ' Runs again on every status text change, because ShowPlayButton compares that text with
        ' MessauftragWirdAusgefuehrt.
        butStartPalletRun.Visible = ShowPlayButton()
    End Sub

    ''' <summary>
    ''' Einblenden der Start Taste auf wenn gewissen Bedingungen erfüllt sind
    ''' </summary>
    Private Function ShowPlayButton() As Boolean
        ' The button can only be shown when the form is loaded and the status text differs from
        ' MessauftragWirdAusgefuehrt. Every other path returns False, including an exception such
        ' as SelectedTab being Nothing.
        Try
            If Me.FormIsLoaded = True Then
                ' Tabs are told apart by their localized caption, so the caption must match the
                ' Lng.Registerkarten entry exactly. Index 2 selects the grid branch and index 17
                ' selects the pallet branch.
                Dim SelTabText = RegisterKarten.SelectedTab.Text
                If SelTabText = Lng.Registerkarten(2) Then
                    If dgvMessauftragMehrfachlauf.RowCount > 0 Then
                        ' Only the first row's Programm_Mehrfach cell is checked. An empty first
                        ' row keeps the button hidden, even when later rows hold programs.
                        If Not dgvMessauftragMehrfachlauf.Rows(0).Cells("Programm_Mehrfach").Value = Nothing Then
                            If StatusText.Text <> MessauftragWirdAusgefuehrt Then
                                ' On this tab the result follows the list-view radio button rather
                                ' than being forced to True.
                                Return rbt_AnsichtListe.Checked
                            End If
                        End If
                    End If
                ElseIf SelTabText = Lng.Registerkarten(17) Then

                    ' In multi-pallet mode, at least one pallet is enough. No selected program
                    ' label is needed.
                    If MultiPallet.Use AndAlso MultiPallet.Pallets.Count > 0 Then
                        If StatusText.Text <> MessauftragWirdAusgefuehrt Then
                            Return True
                        End If
                    Else
                        ' Length greater than 3 is used as the test for "a program is selected".
                        ' For example, an empty label or a text of three characters keeps the
                        ' button hidden.
                        If lbl_AusgewaehltesProgramm.Text.Length > 3 Then
                            If StatusText.Text <> MessauftragWirdAusgefuehrt Then
                                Return True
                            End If
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Runs after each command. Returns True when no exception occurs. After a caught exception the
    ''' function reaches its end without a Return, so VB returns the Boolean default, False.
    ''' </summary>
    Private Function ObjectExecuted(ByVal PartProg As PartProgram, ByVal Cmmd As Command) As Boolean

        ' OnUIThread is always True, so "InvokeRequired = OnUIThread" reads as "called from a
        ' thread other than the UI thread".
        Dim OnUIThread As Boolean = True

        Try
            If IsAfterOnStartEvent = True Then
                ' StepCounter counts every executed command, but only after the start event.
                StepCounter = StepCounter + 1
                PCD.Cmd = Cmmd
                Select Case Cmmd.Type
                    Case OBTYPE.MAN_DCC_MODE
                        ' A MODE_TYPE value of 1 sets ModeDCC to True. Any other value, for
                        ' example 0, sets it to False.
                        PCD.ModeDCC = If(CInt(Cmmd(ENUM_FIELD_TYPES.MODE_TYPE, 0)) = 1, True, False)
                    Case OBTYPE.GET_PROBE_DATA
                        If Me.InvokeRequired = OnUIThread Then
                            ' Invoke waits until the UI thread has stopped the timer, so the probe
                            ' display monitor is stopped before this callback returns.
                            Me.Invoke(Sub() TimerTasteranzeigeMonitor.Stop())
                        Else
                            TimerTasteranzeigeMonitor.Stop()
                        End If
                    Case OBTYPE.HYPER_LEGACY, OBTYPE.HYPER_FORM, OBTYPE.HYPER_CUSTOM, OBTYPE.HYPER_REPORT
                        ' OnHyperOpen is filled by ObjectAboutToExecute for marked hyper commands.
                        ' Here the saved PCDLRN visibility and this form's window state are put
                        ' back. The object is then cleared so that the next marked hyper command
                        ' records fresh state.
                        If Not OnHyperOpen Is Nothing Then
                            PCD.App.Visible = OnHyperOpen.PcdIsVisible
                            PCD.ExWin.Visible = OnHyperOpen.PcdIsVisible
                            Dim thisState As FormWindowState = OnHyperOpen.ThisWinState
                            ' The state is copied into a local first. BeginInvoke runs the lambda
                            ' later, after OnHyperOpen has been set to Nothing, so the lambda must
                            ' not read that field.
                            Me.BeginInvoke(Sub() Me.WindowState = thisState)
                            OnHyperOpen = Nothing
                        End If

                End Select
            End If

            Return True

        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try

    End Function

    ''' <summary>
    ''' Called before PC-DMIS object like, measure and move executes.
    ''' Is not called for commands in the CNC part program if CNC is Off.
    ''' </summary>
    ''' <param name="PartProg"></param>
    ''' <param name="Cmmd"></param>
    ''' <returns></returns>
    ''' <remarks>OnStartOfOperatorInterface Method 4</remarks>
    Private Function ObjectAboutToExecute(ByVal PartProg As PartProgram, ByVal Cmmd As Command) As Boolean
        ' The name of the current stack frame's method is used only as the prefix of the debug log
        ' line.
        Dim ProcedureName As String = (New StackTrace).GetFrame(0).GetMethod.Name
        Try
            If IsAfterOnStartEvent = True AndAlso Cmmd IsNot Nothing Then
                Select Case Cmmd?.Type
                    Case OBTYPE.HYPER_LEGACY, OBTYPE.HYPER_FORM, OBTYPE.HYPER_CUSTOM, OBTYPE.HYPER_REPORT
                        If Cmmd.Marked = True Then
                            ' Only the first marked hyper command records the prior state. While
                            ' OnHyperOpen is still set, a later command keeps the original values,
                            ' so the restore returns to the state before any window was forced
                            ' visible.
                            If OnHyperOpen Is Nothing Then
                                OnHyperOpen = New OnHyperReport With {.ThisWinState = Me.WindowState,
                                                                      .PcdIsVisible = PCD.App.Visible}
                            End If

                            PCD.App.Visible = True
                            PCD.ExWin.Visible = True
                            ' This form is minimized after the PCDLRN application and execution
                            ' window are made visible, which leaves those windows in front.
                            ' BeginInvoke marshals the change to the UI thread without blocking
                            ' the callback.
                            Me.BeginInvoke(Sub() Me.WindowState = FormWindowState.Minimized)
                        End If
                    Case OBTYPE.TIP_DEFINITION
                        ' CurTip is overwritten by the REF_ID text of each tip definition that is
                        ' about to run.
                        CurTip = Cmmd.GetText(ENUM_FIELD_TYPES.REF_ID, Nothing)
                        If DebugMode Then WriteLogFile($"PRC: {ProcedureName}; Current TIP = {CurTip}", NameOf(ObjectAboutToExecute))
                    Case OBTYPE.INHERITED_COMMENT
                        ' An empty CancelTraceName turns this check off. Otherwise a comment whose
                        ' trace field name matches, ignoring case, calls CancelRun before that
                        ' command executes. For example, a setting of "ABORT" matches a trace
                        ' named "abort".
                        If Not String.IsNullOrEmpty(APPSetting.CancelTraceName) Then
                            Dim theTrace As TRACEFIELD = Cmmd.TraceFieldCommand
                            ' When there is no trace field, theTrace? yields Nothing, and If
                            ' treats that as False, so no cancel happens.
                            If theTrace?.Name.Equals(APPSetting.CancelTraceName, StringComparison.InvariantCultureIgnoreCase) Then
                                CancelRun()
                            End If
                        End If
                    Case Else
                        'do nothing
                End Select
            End If

            Return True

        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try
    End Function


    ''' <summary>
    ''' Geht das Msg Dialogfeld durch und schaut ob die einzelnen Felder angezeigt werden
    ''' Wenn die Meldung nicht PcdErrorText (Times, Msg Nr, Msg) ist wird die Msg Nr von den Start und Enswerten abgezogen
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub TimerMsgBoxUpdate_Tick(sender As Object, e As EventArgs) Handles TimerMsgBoxUpdate.Tick
        Try

            ' The timer is stopped first, so each message is shown once until the timer is started
            ' again. The method returns early while ProgrammVerzeichnis is Nothing.
            ObjektTimerMsgBoxUpdate.Stop()
            If IsNothing(ProgrammVerzeichnis) Then Exit Sub
            ' The status text is the default. Line breaks become spaces so a multi-line message
            ' fits the one-line label.
            lblPCDMISMessageBox.Text = PcdStatusText.Replace(vbCrLf, " ")
            Select Case MsgType
                Case "Error"
                    lblPCDMISMessageBox.Text = PcdErrorText.Replace(vbCrLf, " ")
                Case "Update"
                    lblPCDMISMessageBox.Text = PcdStatusText.Replace(vbCrLf, " ")
                Case "User"
                    ' User messages go to LblPcdMsg instead, and lblPCDMISMessageBox keeps the
                    ' status text.
                    LblPcdMsg.Text = PcdMsgText
                    'Nur für Testzwecke. normal soll der OK-Button gedrückt werden
                    If PcdAutoContinueMsg Then
                        ' An earlier auto-continue timer is stopped and disposed before it is
                        ' replaced, so repeated user messages do not leave several timers polling.
                        ' Because the field is bound with Handles, assigning the new timer
                        ' attaches TimerPcdAutoContinueMsg_Tick to it.
                        If TimerPcdAutoContinueMsg IsNot Nothing Then
                            TimerPcdAutoContinueMsg.Stop()
                            TimerPcdAutoContinueMsg.Dispose()
                        End If
                        TimerPcdAutoContinueMsg = New Timers.Timer With {.Interval = 100}
                        TimerPcdAutoContinueMsg.Start()
                    End If
            End Select
            ' Clearing MsgType stops the next tick from repeating the same branch until a new
            ' message type is set.
            MsgType = ""
            TopMost = APPSetting.APPImmerVorne

        Catch ex As Exception
            ' The timer is stopped again on the error path, marshalled through Invoke when the
            ' call comes from another thread.
            If Me.InvokeRequired Then
                Me.Invoke(Sub() ObjektTimerMsgBoxUpdate.Stop())
            Else
                ObjektTimerMsgBoxUpdate.Stop()
            End If

            WriteError(ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Runs on a thread-pool thread, because the timer is created without a synchronizing object.
    ''' It reads the text of control 1 in the message box. While that text is not empty, it clicks
    ''' through the UI thread and restarts itself to poll again. Once the text is empty, polling
    ''' ends.
    ''' </summary>
    Private Sub TimerPcdAutoContinueMsg_Tick(sender As Object, e As EventArgs) Handles TimerPcdAutoContinueMsg.Elapsed
        Try
            TimerPcdAutoContinueMsg.Stop()

            PcdMsgOkButtonText = GetTextFromControl(pcdMsgBoxHWnd, 1)
            If Not String.IsNullOrEmpty(PcdMsgOkButtonText) Then
                ' Keeps only the digits. For example, "3 OK" becomes "3", and a text with no
                ' digits becomes "". The result is passed as the third argument of the click
                ' handler.
                Dim intValue As String = Regex.Replace(PcdMsgOkButtonText, "[^\d]", "") 'Extrahiert die Zahl welche am Anfang steht
                Me.Invoke(Sub() ButtonPCDMISMessageboxCoordMeasuringMachine_Click(Me, New EventArgs(), intValue))
                TimerPcdAutoContinueMsg.Start()
            End If

        Catch ex As Exception
            ' After an exception the timer is disabled, so a failing message box is not polled
            ' again.
            TimerPcdAutoContinueMsg.Enabled = False
            WriteError(ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Any of these offset or count boxes losing the mouse triggers a save, so typed values are
    ''' stored without a separate save step.
    ''' </summary>
    Private Sub Tbx_StartOffsetZ_MouseLeave(sender As Object, e As EventArgs) _
        Handles tbx_SpannplatzRichtungAnzahlDerVersaetze.MouseLeave,
                tbx_ReihenRichtungAnzahlDerVersaetze.MouseLeave,
                tbx_SpannplatzRichtungOffset.MouseLeave,
                tbx_ReihenRichtungOffset.MouseLeave,
                tbx_StartOffsetZ.MouseLeave,
                tbx_StartOffsetY.MouseLeave,
                tbx_StartOffsetX.MouseLeave
        SaveCurrentPaletValues()
    End Sub

    ''' <summary>
    ''' Saves only while the application is open and no measurement is running.
    ''' AktuelleWerteUebernahme runs first so the stored values are current. In multi-pallet mode no
    ''' .val file is written.
    ''' </summary>
    Private Sub SaveCurrentPaletValues()
        Try
            If APPSetting.APP_Open = True Then
                If APPSetting.WirdGemessen = False Then
                    AktuelleWerteUebernahme()
                    If lbl_AusgewaehltesProgramm.Text.Length > 3 Then
                        If MultiPallet.Use = False Then
                            ' The settings file sits next to the program, with its extension
                            ' replaced. For example, "Part1.prg" becomes "Part1.val".
                            Dim ValFilNam As String = System.IO.Path.ChangeExtension(lbl_AusgewaehltesProgramm.Text, ".val")
                            LetzteEingabenPalettenlaufEinstellungenSpeichern(ValFilNam)
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try
    End Sub


    ''' <summary>
    ''' Saves the selected alignment to the current pallet's settings
    ''' This fixes the issue where alignment setting isn't being saved correctly.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub Cbx_ListeDerExtAusrichtungen_DropDownClosed(sender As Object, e As EventArgs) _
        Handles cbx_ListeDerExtAusrichtungen.DropDownClosed
        ' Closing the drop-down takes the same save path as the offset boxes.
        SaveCurrentPaletValues()
    End Sub

    ''' <summary>
    ''' Saves the selected alignment to the current pallet's settings
    ''' This fixes the issue where alignment setting isn't being saved correctly.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub Cbx_ListeDerExtAusrichtungen_SelectedIndexChanged(sender As Object, e As EventArgs) _
        Handles cbx_ListeDerExtAusrichtungen.SelectedIndexChanged
        Try
            Dim cbSender As ComboBox = DirectCast(sender, ComboBox)

            ' SelectedIndex -1 means nothing is selected. The alignment is stored on the current
            ' pallet object only in multi-pallet mode, and the grid is redrawn to show it.
            If cbSender.SelectedIndex > -1 AndAlso MultiPallet.Use AndAlso MultiPallet.CurPallet IsNot Nothing Then
                MultiPallet.CurPallet.Alignment = CStr(cbSender.SelectedItem)
                DgvMultiPallet.Refresh()
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try
    End Sub
    Private Sub PCD_Events_OnOpenPartProgram(ByVal PartProg As PartProgram)
        Try
            ' Starts a loader only while PcdMsg is Nothing. Once GetPcdMsg succeeds, later program
            ' opens skip it. Because the thread is a background thread, it does not keep the
            ' process alive, and the event handler returns at once.
            If PcdMsg Is Nothing Then
                Dim TheThread As New System.Threading.Thread(AddressOf GetPcdMsg) With
                            {
                                .Name = "ThGetPcdMsg",
                                .IsBackground = True
                            }
                TheThread.Start()
            End If

        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Walks from the active program to its first command and uses that command to evaluate
    ''' GETSETTING expressions for five localized message strings. If any link is missing, the
    ''' method exits and PcdMsg stays Nothing, so the next program open tries again.
    ''' </summary>
    Private Sub GetPcdMsg()
        Try
            PCD.Part = PCD.App?.ActivePartProgram
            If PCD.Part Is Nothing Then Exit Sub
            PCD.Cmds = PCD.Part.Commands
            PCD.Cmd = PCD.Cmds?.Item(1)
            If PCD.Cmd Is Nothing Then Exit Sub
            'Wird durch den Event OnOpenPartProgram während des Programmstartes ausgelöst. Ist PCDMIS noch nicht ganz geladen funktioniert das nicht
            '30.09.2020 Neu wird ein Thread aufgestartet um dies zu lösen 
            Dim ResClass As New ClsPcdMsg With {
                .MsgMoveWrist = PCD.Cmd?.SolveExpression("GETSETTING(""LANGSTR(598)"")").StringValue,
                .MsgLoadProbe = PCD.Cmd?.SolveExpression("GETSETTING(""LANGSTR(635)"")").StringValue,
                .MsgUndefProb = PCD.Cmd?.SolveExpression("GETSETTING(""LANGSTR(636)"")").StringValue,
                .MsgPrgSaveAs = PCD.Cmd?.SolveExpression("GETSETTING(""LANGSTR(5907)"")").StringValue,
                .MsgCollisChk = PCD.Cmd?.SolveExpression("GETSETTING(""LANGSTR(64942)"")").StringValue
            }

            ' PcdMsg is set only after all five strings are filled in, so a partly filled object
            ' is not published.
            PcdMsg = ResClass

        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try
    End Sub

    Private Sub PCD_Events_OnOpenRemotePanelDialog(ByVal PartProg As PartProgram, ByVal DialogId As Integer, ByVal hWnd As Integer, ByVal Message As String, ByVal BtnId1 As Integer, ByVal BtnId2 As Integer, ByVal BtnId3 As Integer, ByVal BtnId4 As Integer, ByVal DefaultBtn As Integer)
        Try
            If IsAfterOnStartEvent = True Then
                ' Only the execute dialog stores its handle and button IDs. BtnId1 to BtnId4 map
                ' to cancel, continue, stop and erase-hit, in that order. Focus is set for every
                ' dialog once the start event has passed.
                If DialogId = IDD_EXECUTE_OPTIONS Then
                    PcdWinExecDlghWnd = hWnd
                    myBtnEraseHit = BtnId4
                    myBtnContinue = BtnId2
                    myBtnStop = BtnId3
                    myBtnCancel = BtnId1
                    PCD.ExWin = PartProg.GetExecutionWindow(0)
                    ' The child window identifications are cached in ExecWinAPI. The progress
                    ' polling and HandleOiExecutionWindow read the progress bar and buttons from
                    ' it.
                    ExecWinAPI = GetAllWindowIdentifications(hWnd)
                End If
                AufPCDProcessFocusSetzen(hWnd)
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try
    End Sub

    Private Sub PCD_Events_OnOpenRemotePanelDialog2(ByVal PartProg As PartProgram, ByVal DialogId As Integer, ByVal hWnd As Integer, ByVal Message As String, ByVal BtnId1 As Integer, ByVal BtnId2 As Integer, ByVal BtnId3 As Integer, ByVal BtnId4 As Integer, ByVal BtnId5 As Integer, ByVal DefaultBtn As Integer)
        Try
            If IsAfterOnStartEvent = True Then
                If DialogId = IDD_EXECUTE_OPTIONS Then
                    ' Fills ExecWinAPI only if the first handler has not already done so. Note
                    ' that the text is read from PcdWinExecDlghWnd, the handle stored by that
                    ' handler, not from this hWnd.
                    If ExecWinAPI Is Nothing Then ExecWinAPI = GetAllWindowIdentifications(hWnd)
                    PCD.ExWin = PartProg.GetExecutionWindow(1)
                    Dim PcdExecText As String = GetTextFromControl(PcdWinExecDlghWnd, 64408)
                    PcdExecText = PcdExecText.Replace(vbNullChar, "")
                    If Not String.IsNullOrEmpty(PcdExecText) Then
                        ' New 100 ms timers are created on each call. Their Elapsed handlers stop
                        ' them on the first tick, so each one acts as a short-delayed task.
                        TimerShowLblTimeRemaining = New Timers.Timer With {.Interval = 100}
                        TimerShowLblTimeRemaining.Start()

                        TimerGrabPcdExecuteWindow = New Timers.Timer With {.Interval = 100}
                        TimerGrabPcdExecuteWindow.Start()

                    End If
                End If
                AufPCDProcessFocusSetzen(hWnd)
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Gets the text from a handle control and reurns it
    ''' </summary>
    ''' <param name="hParent"></param>
    ''' <param name="CtrlID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetTextFromControl(ByVal hParent As Long, ByVal CtrlID As Integer) As String
        Try
            Dim hEdit As Integer
            Dim strBuff As String

            ' GetDlgItem looks up the child control by ID. A result of 0 means no such control
            ' exists, and the method then returns String.Empty.
            hEdit = GetDlgItem(hParent, CtrlID)
            If hEdit > 0 Then
                ' The buffer is one character longer than the text, to leave room for the
                ' terminating null. A length of 1 means the control has no text. Trim does not
                ' remove the null, which is why callers also strip vbNullChar.
                strBuff = Space(GetWindowTextLength(hEdit) + 1)
                If strBuff.Length > 1 Then
                    GetWindowText(hEdit, strBuff, Len(strBuff))
                    Return strBuff.Trim
                End If
            End If

        Catch ex As Exception
        End Try
        Return String.Empty
    End Function

    Private Sub TimerShowLblTimeRemaining_Tick(sender As Object, e As EventArgs) Handles TimerShowLblTimeRemaining.Elapsed

        Dim OnUIThread As Boolean = True

        Try
            ' One-shot: the timer stops itself and then shows the remaining-time label on the UI
            ' thread.
            TimerShowLblTimeRemaining.Stop()
            If Me.InvokeRequired = OnUIThread Then
                ''----------------Thread "access to it from a thread other than the thread it was created on."
                Me.Invoke(Sub() LblTimeRemaining.Visible = True)
            Else
                LblTimeRemaining.Visible = True
            End If


        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try
    End Sub


    Private Sub TimerGrabPcdExecuteWindow_Tick(sender As Object, e As EventArgs) Handles TimerGrabPcdExecuteWindow.Elapsed
        Dim OnUIThread As Boolean = True
        Dim ProcedureName As String = (New StackTrace).GetFrame(0).GetMethod.Name

        Try
            Dim TimerObject = DirectCast(sender, Timer)
            Try

                If Me.InvokeRequired = OnUIThread Then
                    ' BeginInvoke queues the Stop on the UI thread without waiting, so the stop
                    ' takes effect asynchronously.
                    Me.BeginInvoke(Sub() TimerObject?.Stop())
                Else
                    TimerObject?.Stop()
                End If
            Catch ex As Exception
            End Try

            If TimerObject Is Nothing Then Exit Sub
            Select Case PcdWinExecDlghWnd
                ' A stored handle of -1000 resets the progress bar to 0 and does not restart the
                ' timer, which ends the polling.
                Case -1000
                    Me.BeginInvoke(Sub() PP_Fortschritt.Value = 0)
                Case Else
                    Dim PercentComplete As Integer
                    Dim TotalItems As Integer
                    Dim PcdExecText As String = GetTextFromControl(PcdWinExecDlghWnd, 64408)
                    PcdExecText = PcdExecText.Replace(vbNullChar, "")
                    If Not String.IsNullOrEmpty(PcdExecText) Then
                        Dim myIntPos = PcdExecText.IndexOf(":")
                        ' Takes the text after the first colon. For example, "Remaining: 00:05:12"
                        ' gives "00:05:12". With no colon, IndexOf returns -1 and the whole text
                        ' is kept.
                        Dim ExecTime As String = PcdExecText.Substring(myIntPos + 1).Trim

                        Me.BeginInvoke(Sub() LblTimeRemaining.Text = ExecTime)


                        If Me.InvokeRequired = OnUIThread Then
                            Me.BeginInvoke(Sub() TimerObject?.Start())
                        Else
                            TimerObject?.Start()
                        End If

                    End If
                    If Not ExecWinAPI Is Nothing Then
                        'Total components to be run
                        TotalItems = CInt(SendMessage(ExecWinAPI.ProgBar.IhWnd, 1031, 0, 0) / 10)
                        PercentComplete = SendMessage(ExecWinAPI.ProgBar.IhWnd, 1032, 0, 0)
                        PercentComplete = CInt(Val(PercentComplete.ToString.Remove(PercentComplete.ToString.Length - 1)))
                    End If


                    ' Maximum is assigned before Value, so the new value is checked against the
                    ' new range. Zero readings leave the bar unchanged.
                    If TotalItems > 0 AndAlso PercentComplete > 0 Then
                        Me.BeginInvoke(Sub()
                                           PP_Fortschritt.Maximum = TotalItems
                                           PP_Fortschritt.Value = PercentComplete
                                       End Sub)
                    End If


                    ' Restarts the timer when it was not restarted above, for example when the
                    ' time text was empty, so polling continues while the dialog exists.
                    If Not TimerObject?.Enabled Then
                        If Me.InvokeRequired = OnUIThread Then
                            Me.BeginInvoke(Sub() TimerObject?.Start())
                        Else
                            TimerObject?.Start()
                        End If

                    End If
            End Select

        Catch ex As Exception
            ' Only the message is logged here, not the stack trace as in the other handlers, and
            ' it is passed False.
            WriteError(ex.Message, False)
        End Try
    End Sub

    Private Sub HandleOiExecutionWindow()
        Try
            Dim RunWit As Button = Nothing
            ' Each call flips three buttons. Play or PlayGray becomes YES_SET and YES_SET becomes
            ' Play. Stop or StopGrey becomes NOT_SET and back. Cancel or CancelGrey becomes
            ' CANCEL_SET and back. An image that matches none of these is left unchanged. Invoke
            ' on each button marshals the change to the UI thread.
            If ExecWinAPI IsNot Nothing Then
                '================== Play/Stop Button, OK_SET and NOT_SET ========================================                   
                RunWit = butContinue
                If CompareImg(RunWit.BackgroundImage, My.Resources.Play) OrElse
                                                                                         CompareImg(RunWit.BackgroundImage, My.Resources.PlayGray) Then
                    RunWit.Invoke(Sub() RunWit.BackgroundImage = My.Resources.YES_SET)
                ElseIf CompareImg(RunWit.BackgroundImage, My.Resources.YES_SET) Then
                    RunWit.Invoke(Sub() RunWit.BackgroundImage = My.Resources.Play)
                End If
                RunWit = butStop
                If CompareImg(RunWit.BackgroundImage, My.Resources._Stop) OrElse
                                                                                         CompareImg(RunWit.BackgroundImage, My.Resources.StopGrey) Then
                    RunWit.Invoke(Sub() RunWit.BackgroundImage = My.Resources.NOT_SET)
                ElseIf CompareImg(RunWit.BackgroundImage, My.Resources.NOT_SET) Then
                    RunWit.Invoke(Sub() RunWit.BackgroundImage = My.Resources._Stop)
                End If
                '================== Cancel Button, Set and NoSet =================
                RunWit = butCancel
                If CompareImg(RunWit.BackgroundImage, My.Resources.Cancel) OrElse
                                                                                         CompareImg(RunWit.BackgroundImage, My.Resources.CancelGrey) Then
                    RunWit.Invoke(Sub() RunWit.BackgroundImage = My.Resources.CANCEL_SET)
                ElseIf CompareImg(RunWit.BackgroundImage, My.Resources.CANCEL_SET) Then
                    RunWit.Invoke(Sub() RunWit.BackgroundImage = My.Resources.Cancel)
                End If
            End If

        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try

    End Sub
#End Region

#Region " --- B I L D   V E R G L E I C H EN ------"

    ''' <summary>
    ''' Images match only when every position of the two hashes agrees; no similarity threshold is
    ''' applied. Zip stops at the shorter list. For example, two 64-entry hashes that differ in one
    ''' place give 63, which is not 64, so the result is False. An exception is logged and yields
    ''' False.
    ''' </summary>
    Public Function CompareImg(ByVal bmp1 As Bitmap, ByVal bmp2 As Bitmap) As Boolean
        Try
            Dim hash1 As List(Of Boolean) = GetHash(bmp1)
            Dim hash2 As List(Of Boolean) = GetHash(bmp2)
            Dim similarityRes As Integer = hash1.Zip(hash2, Function(i, j) i = j).Count(Function(eq) eq)
            Return similarityRes = hash1.Count

        Catch ex As Exception
            WriteError(ex.StackTrace, False)
        End Try
        Return False
    End Function


#End Region

End Class
