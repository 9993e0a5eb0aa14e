Imports PCDLRN
Imports System.Threading.Thread
Imports System.Drawing.Drawing2D
Imports System.Security
Imports Newtonsoft.Json
Imports System.Threading
Imports System.Timers

Partial Public Class FrmHaupt
    Inherits System.Windows.Forms.Form

#Region "Declarations"

    ''' <summary>
    ''' Copies the chosen alignment name into the current pallet only when an item is selected
    ''' (index -1 means none), multi-pallet mode is on and a current pallet exists. The grid is then
    ''' redrawn so the pallet row shows the new alignment at once.
    ''' </summary>
    Private Sub Cbx_ListeDerExtAusrichtungen_SelectedIndexChanged(sender As Object, e As EventArgs) _
        Handles cbx_ListeDerExtAusrichtungen.SelectedIndexChanged
        Try
            Dim cbx As ComboBox = CType(sender, ComboBox)
            If cbx.SelectedIndex > -1 AndAlso MultiPallet.Use AndAlso MultiPallet.CurPallet IsNot Nothing Then
                MultiPallet.CurPallet.Alignment = CType(cbx.SelectedItem, String)
                DgvMultiPallet.Refresh()
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

#End Region

#Region "Events"

    ''' <summary>
    ''' The text colour is worked out again from the back colour on every change. This keeps the
    ''' status text in step with whatever background the status line is given.
    ''' </summary>
    Private Sub StatusText_BackColorChanged(sender As Object, e As EventArgs) _
        Handles StatusText.BackColorChanged
        StatusText.ForeColor = AdjustColor(StatusText.BackColor, Color.Black, Color.White)
    End Sub

    ''' <summary>
    ''' Only hiding is handled here. Showing the barcode box again does not bring the flash menu
    ''' entry back on its own.
    ''' </summary>
    Private Sub TbxBarkodeStart_VisibleChanged(sender As Object, e As EventArgs) _
        Handles tbxBarkodeStart.VisibleChanged
        ' hide Button Flash when the Barcode reader text box is hidden
        If tbxBarkodeStart.Visible = False Then
            MnuFlash.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' The status text is checked again here because the result of ShowPlayButton depends on
    ''' whether the status equals MessauftragWirdAusgefuehrt. Every status change can therefore show
    ''' or hide the pallet-run start button.
    ''' </summary>
    Private Sub StatusText_TextChanged(sender As Object, e As EventArgs) _
        Handles StatusText.TextChanged
        ' show Play button?
        butStartPalletRun.Visible = ShowPlayButton()
    End Sub

    ''' <summary>
    ''' Decides whether the pallet-run start button is shown, from the caption of the selected tab.
    ''' On the Lng.Registerkarten(2) tab, the job list needs at least one row with a program in its
    ''' first row, no run in progress, and the list view selected. On the Lng.Registerkarten(17)
    ''' tab, the button shows when multi-pallet mode has pallets, or when multi-pallet mode is off
    ''' or empty and the selected program label is longer than three characters. In both cases no
    ''' run may be in progress. Before the form is loaded, on any other tab, or after an error, the
    ''' result is False.
    ''' </summary>
    Private Function ShowPlayButton() As Boolean
        Try
            If FormIsLoaded Then
                ' Tabs are matched by their caption text, so these cases depend on the language
                ' table giving the same strings the tabs were labelled with.
                Select Case RegisterKarten.SelectedTab.Text
                    Case Lng.Registerkarten(2)
                        If dgvMessauftragMehrfachlauf.RowCount > 0 AndAlso Not (dgvMessauftragMehrfachlauf.Rows(0).Cells("Programm_Mehrfach").Value = Nothing) AndAlso StatusText.Text <> MessauftragWirdAusgefuehrt Then
                            Return rbt_AnsichtListe.Checked
                        End If
                    Case Lng.Registerkarten(17)
                        If MultiPallet.Use AndAlso MultiPallet.Pallets.Count > 0 Then
                            If StatusText.Text <> MessauftragWirdAusgefuehrt Then
                                Return True
                            End If
                        ElseIf lbl_AusgewaehltesProgramm.Text.Length > 3 AndAlso StatusText.Text <> MessauftragWirdAusgefuehrt Then
                            Return True
                        End If
                End Select
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Runs after each command of the part program, but only once the start event has been seen. It
    ''' counts steps, keeps the last executed command in PCD.Cmd, and reacts to a few command types.
    ''' </summary>
    Private Function ObjectExecuted(PartProg As PartProgram, Cmmd As Command) As Boolean
        Try
            If IsAfterOnStartEvent Then
                StepCounter += 1
                PCD.Cmd = Cmmd
                Select Case Cmmd.Type
                    Case OBTYPE.MAN_DCC_MODE
                        ' Mode field value 1 sets ModeDCC to True, and any other value sets it to
                        ' False.
                        PCD.ModeDCC = Cmmd(ENUM_FIELD_TYPES.MODE_TYPE, 0) = 1
                    Case OBTYPE.GET_PROBE_DATA
                        ' This event can arrive off the UI thread, so the timer is stopped through
                        ' the form's thread.
                        If Me.InvokeRequired Then
                            Me.Invoke(Sub() TimerTasteranzeigeMonitor.Stop())
                        Else
                            TimerTasteranzeigeMonitor.Stop()
                        End If
                    Case OBTYPE.HYPER_LEGACY, OBTYPE.HYPER_FORM, OBTYPE.HYPER_CUSTOM, OBTYPE.HYPER_REPORT
                        ' Puts back the visibility and window state that ObjectAboutToExecute
                        ' saved before a marked report command. Clearing OnHyperOpen lets the next
                        ' marked command save a fresh state.
                        If OnHyperOpen IsNot Nothing Then
                            PCD.App.Visible = OnHyperOpen.PcdIsVisible
                            PCD.ExWin.Visible = OnHyperOpen.PcdIsVisible
                            Dim winState = OnHyperOpen.ThisWinState
                            ' The state is copied into a local first, because OnHyperOpen is
                            ' cleared before the queued BeginInvoke call runs.
                            Me.BeginInvoke(Sub() WindowState = winState)
                            OnHyperOpen = Nothing
                        End If
                End Select
            End If
            Return True
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Runs before each command once the start event has been seen. It checks the numeric command
    ''' type and may react before the command executes.
    ''' </summary>
    Private Function ObjectAboutToExecute(PartProg As PartProgram, Cmmd As Command) As Boolean
        ' Frame 0 is this method, so procName holds its own name for the debug log line.
        Dim procName As String = New StackTrace().GetFrame(0).GetMethod().Name
        Try
            If IsAfterOnStartEvent AndAlso Cmmd IsNot Nothing Then
                Select Case Cmmd?.Type
                    Case 12348, 12350, 12352, 12355
                        If Cmmd?.Marked Then
                            ' Only the first marked command saves the state. If several run before
                            ' ObjectExecuted restores it, the original window state and visibility
                            ' are kept rather than the minimised one.
                            If OnHyperOpen Is Nothing Then
                                OnHyperOpen = New OnHyperReport With {
                                    .ThisWinState = WindowState,
                                    .PcdIsVisible = PCD.App.Visible
                                }
                            End If
                            PCD.App.Visible = True
                            PCD.ExWin.Visible = True
                            ' BeginInvoke queues the minimise on the UI thread without blocking
                            ' the event callback.
                            Me.BeginInvoke(Sub() WindowState = FormWindowState.Minimized)
                        End If
                    Case 60
                        ' Stores the command's REF_ID text as the current tip for later use, and
                        ' logs it only in debug mode.
                        CurTip = Cmmd.GetText(ENUM_FIELD_TYPES.REF_ID, 0)
                        If DebugMode Then
                            WriteLogFile(String.Format("PRC: {0}; Current TIP = {1}", procName, CurTip), "ObjectAboutToExecute")
                        End If
                    Case 191
                        ' An empty CancelTraceName turns this off. Otherwise a trace field whose
                        ' name matches it, ignoring case, cancels the run, for example a setting
                        ' of "abort" matches a field named "ABORT".
                        If Not String.IsNullOrEmpty(APPSetting.CancelTraceName) Then
                            Dim traceField As TRACEFIELD = Cmmd.TraceFieldCommand
                            If traceField?.Name.Equals(APPSetting.CancelTraceName, StringComparison.InvariantCultureIgnoreCase) Then
                                CancelRun()
                            End If
                        End If
                End Select
            End If
            Return True
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' The software's message strings are fetched only once. While PcdMsg is still Nothing, each
    ''' program open starts another background attempt. IsBackground keeps this thread from holding
    ''' the process open on exit.
    ''' </summary>
    Private Sub PCD_Events_OnOpenPartProgram(PartProg As PartProgram) Handles PCD_Events.OnOpenPartProgram
        Try
            If PcdMsg Is Nothing Then
                Dim thGetPcdMsg As New Threading.Thread(AddressOf GetPcdMsg) With {
                        .Name = "ThGetPcdMsg",
                        .IsBackground = True
                    }
                thGetPcdMsg.Start()
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Evaluates GETSETTING expressions through the first command of the active program to read
    ''' message texts in the measuring software's own language. If there is no program or command,
    ''' PcdMsg stays Nothing and the next program open tries again.
    ''' </summary>
    Private Sub GetPcdMsg()
        Try
            PCD.Part = PCD.App?.ActivePartProgram
            If PCD.Part IsNot Nothing Then
                PCD.Cmds = PCD.Part.Commands
                PCD.Cmd = PCD.Cmds?.Item(1)
                If PCD.Cmd IsNot Nothing Then
                    Dim msg As New ClsPcdMsg
                    msg.MsgMoveWrist = PCD.Cmd?.SolveExpression("GETSETTING(""LANGSTR(598)"")").StringValue
                    msg.MsgLoadProbe = PCD.Cmd?.SolveExpression("GETSETTING(""LANGSTR(635)"")").StringValue
                    msg.MsgUndefProb = PCD.Cmd?.SolveExpression("GETSETTING(""LANGSTR(636)"")").StringValue
                    msg.MsgPrgSaveAs = PCD.Cmd?.SolveExpression("GETSETTING(""LANGSTR(5907)"")").StringValue
                    msg.MsgCollisChk = PCD.Cmd?.SolveExpression("GETSETTING(""LANGSTR(64942)"")").StringValue
                    msg.MsgPrbNotCalibrated = PCD.Cmd?.SolveExpression("GETSETTING(""LANGSTR(5725)"")").StringValue
                    msg.MsgPrbNotCalibratedRecently = PCD.Cmd?.SolveExpression("GETSETTING(""LANGSTR(5726)"")").StringValue
                    ' PcdMsg is assigned only after every text has been read, so other code sees
                    ' either Nothing or a filled object, never a partly filled one.
                    PcdMsg = msg
                End If
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

#End Region

#Region "Functions"


    ''' <summary>
    ''' For the execute options dialog, this records its window handle, the four button IDs and the
    ''' execution window, and collects the handles of its child controls into ExecWinAPI for the
    ''' polling timers. Any dialog opened after the start event gets focus.
    ''' </summary>
    Private Sub PCD_Events_OnOpenRemotePanelDialog(PartProg As PartProgram, DialogId As Integer, hWnd As Integer, Message As String, BtnId1 As Integer, BtnId2 As Integer, BtnId3 As Integer, BtnId4 As Integer, DefaultBtn As Integer) Handles PCD_Events.OnOpenRemotePanelDialog
        Try
            If IsAfterOnStartEvent Then
                If DialogId = IDD_EXECUTE_OPTIONS Then
                    PcdWinExecDlghWnd = hWnd
                    myBtnEraseHit = BtnId4
                    myBtnContinue = BtnId2
                    myBtnStop = BtnId3
                    myBtnCancel = BtnId1
                    PCD.ExWin = PartProg.GetExecutionWindow(0)
                    ExecWinAPI = GetAllWindowIdentifications(hWnd)
                End If
                AufPCDProcessFocusSetzen(hWnd)
            End If

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Handles the five-button form of the dialog event. ExecWinAPI is built only if the first
    ''' event has not already done so.
    ''' </summary>
    Private Sub PCD_Events_OnOpenRemotePanelDialog2(PartProg As PartProgram, DialogId As Integer, hWnd As Integer, Message As String, BtnId1 As Integer, BtnId2 As Integer, BtnId3 As Integer, BtnId4 As Integer, BtnId5 As Integer, DefaultBtn As Integer) Handles PCD_Events.OnOpenRemotePanelDialog2
        Try
            If IsAfterOnStartEvent Then
                If DialogId = IDD_EXECUTE_OPTIONS Then
                    If ExecWinAPI Is Nothing Then
                        ExecWinAPI = GetAllWindowIdentifications(hWnd)
                    End If

                    PCD.ExWin = PartProg.GetExecutionWindow(1)

                    Dim myTextFromHandle As String
                    ' The text is read from the dialog handle saved by the first event, not from
                    ' the hWnd parameter. The control is found by its ID inside that dialog.
                    myTextFromHandle = GetTextFromControl(PcdWinExecDlghWnd, 64408).Replace(vbNullChar, "")
                    If Not String.IsNullOrEmpty(myTextFromHandle) Then
                        ' Assigning a new timer to the event-bound field attaches the Handles
                        ' routine to the new instance. Both timers poll every 100 ms and start
                        ' only when the dialog already shows text.
                        TimerShowLblTimeRemaining = New System.Timers.Timer With {
                            .Interval = 100
                        }
                        TimerShowLblTimeRemaining.Start()

                        TimerGrabPcdExecuteWindow = New System.Timers.Timer With {
                            .Interval = 100
                        }
                        TimerGrabPcdExecuteWindow.Start()
                    End If
                End If
                AufPCDProcessFocusSetzen(hWnd)
            End If

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the control's trimmed window text, or an empty string when the control is not found
    ''' (handle 0), has no text, or an error occurs. The buffer is one character longer than the
    ''' text to make room for the terminator, so a length of 1 means the text is empty.
    ''' </summary>
    Private Function GetTextFromControl(hParent As Long, CtrlID As Integer) As String
        Try
            Dim buffer As String
            Dim hCtrl As Integer = GetDlgItem(CInt(hParent), CtrlID)
            If hCtrl > 0 Then
                buffer = Space(CInt(GetWindowTextLength(hCtrl) + 1))
                If buffer.Length > 1 Then
                    GetWindowText(hCtrl, buffer, Len(buffer))
                    Return buffer.Trim()
                End If
            End If
        Catch ex As Exception
        End Try
        Return String.Empty
    End Function


    ''' <summary>
    ''' This is a one-shot timer: the first tick stops it and shows the remaining-time label.
    ''' Timers.Timer ticks arrive on a pool thread, hence the invoke check.
    ''' </summary>
    Private Sub TimerShowLblTimeRemaining_Tick(sender As Object, e As EventArgs) _
        Handles TimerShowLblTimeRemaining.Elapsed
        Try
            'timer anhalten
            TimerShowLblTimeRemaining.Stop()
            ' ist ein invoke erforderlich
            If Me.InvokeRequired Then
                ' ja, also aufrufen
                Me.Invoke(
                    Sub()
                        LblTimeRemaining.Visible = True
                    End Sub)
            Else
                ' nein, also unmittelbar ausführen
                LblTimeRemaining.Visible = True
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Polls the execute dialog. It copies the remaining-time text and the progress bar position
    ''' into the form, stops itself while it works, and starts again so polling goes on about every
    ''' 100 ms.
    ''' </summary>
    Private Sub TimerGrabPcdExecuteWindow_Tick(sender As Object, e As EventArgs) _
        Handles TimerGrabPcdExecuteWindow.Elapsed

        Try
            Dim timer = CType(sender, System.Timers.Timer)

            'timer anhalten
            Try
                If Me.InvokeRequired Then
                    ' ja, also aufrufen
                    Me.BeginInvoke(Sub() timer?.Stop())
                Else
                    ' nein, also unmittelbar ausführen
                    timer?.Stop()
                End If
            Catch ex As Exception

            End Try


            If timer Is Nothing Then Return
            ' A dialog handle of -1000 resets the progress bar instead of reading the dialog.
            If PcdWinExecDlghWnd = -1000 Then
                Me.BeginInvoke(Sub() PP_Fortschritt.Value = 0)
            Else
                Dim progMax As Integer
                Dim progValue As Integer
                'Message aus Process Dialog bekommen
                Dim myText As String = GetTextFromControl(PcdWinExecDlghWnd, 64408)
                myText = myText.Replace(vbNullChar, "")
                If Not String.IsNullOrEmpty(myText) Then
                    ' Everything after the first colon is taken as the value, for example "Time
                    ' remaining: 12" gives "12". With no colon, IndexOf gives -1 and the whole
                    ' text is used.
                    Dim myI As Integer = myText.IndexOf(":")
                    Dim myValue = myText.Substring(myI + 1).Trim()
                    Me.BeginInvoke(Sub()
                                       LblTimeRemaining.Text = LngOI.min_remain & ": " & myValue
                                   End Sub)

                    If Me.InvokeRequired Then
                        ' ja, also aufrufen
                        Me.BeginInvoke(Sub() timer?.Start())
                    Else
                        ' nein, also unmittelbar ausführen
                        timer?.Start()
                    End If
                End If

                If Not ExecWinAPI Is Nothing Then
                    ' PBM_GETRANGE / PBM_GETPOS
                    progMax = CInt(SendMessage(ExecWinAPI.ProgBar.IhWnd, &H407, 0, 0) / 10)
                    progValue = SendMessage(ExecWinAPI.ProgBar.IhWnd, &H408, 0, 0)
                    ' The last digit of the position is dropped, for example 457 becomes 45, which
                    ' keeps it on the same scale as the maximum. A one-digit position becomes an
                    ' empty string, Val returns 0, and the update below is skipped.
                    progValue = CInt(Val(progValue.ToString.Remove(progValue.ToString.Length - 1)))
                End If
                If progMax > 0 AndAlso progValue > 0 Then
                    Me.BeginInvoke(Sub()
                                       Try
                                           PP_Fortschritt.Maximum = progMax
                                           PP_Fortschritt.Value = progValue
                                       Catch
                                       End Try
                                   End Sub)
                End If
                If Not timer?.Enabled Then
                    If Me.InvokeRequired Then
                        Me.BeginInvoke(Sub() timer?.Start())
                    Else
                        timer?.Start()
                    End If
                End If
            End If
        Catch ex As Exception
            WriteError(ex.Message, False, False)
        End Try
    End Sub

    ''' <summary>
    ''' Checks which image each run button shows by comparing it with resource bitmaps through
    ''' CompareImg. Nothing is done unless the execute dialog's controls are known.
    ''' </summary>
    Private Sub HandleOiExecutionWindow()
        Try
            Dim image As Button = Nothing
            If Not ExecWinAPI Is Nothing Then
                image = butContinue
                If CompareImg(CType(image.BackgroundImage, Bitmap), My.Resources.Play) OrElse CompareImg(CType(image.BackgroundImage, Bitmap), My.Resources.PlayGray) Then
                    image.Invoke(Sub()
                                 End Sub)
                ElseIf CompareImg(CType(image.BackgroundImage, Bitmap), My.Resources.YES_SET) Then
                    image.Invoke(Sub()
                                 End Sub)
                End If

                image = butStop
                If CompareImg(CType(image.BackgroundImage, Bitmap), My.Resources._Stop) OrElse CompareImg(CType(image.BackgroundImage, Bitmap), My.Resources.StopGrey) Then
                    image.Invoke(Sub()
                                 End Sub)
                ElseIf CompareImg(CType(image.BackgroundImage, Bitmap), My.Resources.NOT_SET) Then
                    image.Invoke(Sub()
                                 End Sub)
                End If

                image = butCancel
                If CompareImg(CType(image.BackgroundImage, Bitmap), My.Resources.Cancel) OrElse CompareImg(CType(image.BackgroundImage, Bitmap), My.Resources.CancelGrey) Then
                    image.Invoke(Sub()
                                 End Sub)
                ElseIf CompareImg(CType(image.BackgroundImage, Bitmap), My.Resources.CANCEL_SET) Then
                    image.Invoke(Sub()
                                 End Sub)
                End If
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

#Region "Bildvergleich"

    ''' <summary>
    ''' Two bitmaps count as equal when their 16x16 brightness fingerprints match at every position.
    ''' Zip stops at the shorter list, so an empty second fingerprint never matches a full first
    ''' one. An error gives Nothing, which is False here.
    ''' </summary>
    Public Function CompareImg(bmp1 As Bitmap, bmp2 As Bitmap) As Boolean
        Try
            Dim hash1 = GetHash(bmp1)
            Dim hash2 = GetHash(bmp2)
            Return hash1.Zip(hash2, Function(i, j) i = j).Count(Function(eq) eq) = hash1.Count
        Catch ex As Exception
            WriteError(ex.StackTrace, False, False)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Scales the image to 16x16 and marks each pixel as dark when its brightness is below 0.5, row
    ''' by row. This gives 256 flags, so small differences in scaling or colour do not change the
    ''' result.
    ''' </summary>
    Public Function GetHash(ByVal bmpSource As Bitmap) As List(Of Boolean)
        Try
            Dim lResult As New List(Of Boolean)
            Using bmpMin As Bitmap = New Bitmap(bmpSource, New Size(16, 16))
            For j As Integer = 0 To bmpMin.Height - 1
                For i As Integer = 0 To bmpMin.Width - 1
                    lResult.Add(bmpMin.GetPixel(i, j).GetBrightness() < 0.5F)
                Next
            Next
            Return lResult
            End Using
        Catch ex As Exception
            WriteError(ex.StackTrace, False, False)
        End Try
        Return New List(Of Boolean)
    End Function

#End Region

    ''' <summary>
    ''' Copies the enabled state of the software's four dialog buttons onto the form's own buttons.
    ''' Invoke is used because the tick runs on a pool thread.
    ''' </summary>
    Private Sub TimerUpdateExecutionWindow_Tick(sender As Object, e As EventArgs) _
        Handles TimerUpdateExecutionWindow.Elapsed
        Dim timer = CType(sender, System.Timers.Timer)

        Try

            'timer anhalten
            If Me.InvokeRequired Then
                ' ja, also aufrufen
                Me.Invoke(
                    Sub()
                        timer.Stop()
                    End Sub)
            Else
                ' nein, also unmittelbar ausführen
                timer.Stop()
            End If

            If Not ExecWinAPI Is Nothing Then
                If Me.InvokeRequired Then
                    Me.Invoke(Sub()
                                  butEraseHit.Enabled = IsWindowEnabled(CType(ExecWinAPI?.Erase.IhWnd, IntPtr))
                                  butContinue.Enabled = IsWindowEnabled(CType(ExecWinAPI?.Continue.IhWnd, IntPtr))
                                  butStop.Enabled = IsWindowEnabled(CType(ExecWinAPI?.Stop.IhWnd, IntPtr))
                                  butCancel.Enabled = IsWindowEnabled(CType(ExecWinAPI?.Cancel.IhWnd, IntPtr))
                              End Sub)
                Else
                    butEraseHit.Enabled = IsWindowEnabled(CType(ExecWinAPI?.Erase.IhWnd, IntPtr))
                    butContinue.Enabled = IsWindowEnabled(CType(ExecWinAPI?.Continue.IhWnd, IntPtr))
                    butStop.Enabled = IsWindowEnabled(CType(ExecWinAPI?.Stop.IhWnd, IntPtr))
                    butCancel.Enabled = IsWindowEnabled(CType(ExecWinAPI?.Cancel.IhWnd, IntPtr))
                End If
            End If

        Catch ex As Exception
            WriteError(ex.StackTrace, False, False)
        Finally
            ' The timer is restarted in Finally, so one failed read does not end the polling, and
            ' the timer is stopped during the tick so ticks never overlap.
            timer.Start()
        End Try
    End Sub

#End Region

End Class
