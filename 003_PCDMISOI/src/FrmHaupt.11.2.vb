' Part of the main form: it locks and unlocks rows in the measurement-order grids, loads a list
' chosen by barcode, sizes grid rows and columns, starts a pallet program by hand, and drives the
' remote-panel buttons that answer PC-DMIS prompts. The remote-panel methods share the
' PCD_MessageBox and Pcd_InputDialog prompt references and the StopPressed flag.
' Start_PCDMIS_MsgBox_RemotepanelButtons shows only the buttons the pending prompt offers.
' ContinueRun, StopRun and CancelRun either answer that prompt or act on execution window 1, and
' ContinueRun and CancelRun then clear the prompt reference. RemotePanelButtonsDefaultValues puts
' the buttons back to their default captions and images.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Threading
Imports System.Windows.Forms.VisualStyles.VisualStyleElement


Partial Public Class FrmHaupt
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Toggles the lock state of the selected row in the grid of the active tab, using the row's
    ''' text color as the lock marker. It marks that tab's loaded list as changed.
    ''' </summary>
    Private Sub ProgrammSperrenEndsperrenMenu_Click(sender As Object, e As EventArgs) Handles ProgrammSperrenEndsperrenMenu.Click
        Try
            ' Runs only when Freigabe is set or no settings password is configured. `Or` evaluates
            ' both operands.
            If Freigabe = True Or APPSetting.EinstellungenPasswort = "" Then
                Dim Row As Integer = -1
                Dim G As DataGridView = Nothing

                ' Tabs are identified by their caption, compared with the localized names in
                ' Lng.Registerkarten. Any other tab leaves G as Nothing, and nothing is toggled.
                Select Case RegisterKarten.SelectedTab.Text
                    Case Lng.Registerkarten(1)
                        ' " Einzellauf "
                        GeladeneListeGeaendert = True
                        G = dgvMessauftragEinzell
                    Case Lng.Registerkarten(2)
                        ' "Messauftrag Listen"
                        GeladeneListeListeGeaendert = True
                        G = dgvMessauftragListen
                    Case Lng.Registerkarten(17)
                        ' "Palettenlauf Programm"
                        GeladenePalettenlaufProgrammListeGeaendert = True
                        G = dgvMessauftragListenPalettenlauf
                End Select

                ' By this point the tab's changed flag is already set, even if no cell is selected
                ' below.
                If G IsNot Nothing Then
                    With G
                        If .CurrentCell IsNot Nothing Then
                            Row = .CurrentCell.RowIndex
                            If Row > -1 Then
                                ' FarbeFrei or black becomes FarbeGesperrt, and any other color
                                ' becomes FarbeFrei. A row whose style color was never set holds
                                ' Color.Empty, which falls to Case Else, so its first click sets
                                ' FarbeFrei. Color equality also compares names, so a same-valued
                                ' color that differs in name does not match.
                                Select Case .Rows(Row).DefaultCellStyle.ForeColor
                                    Case APPSetting.FarbeFrei,
                                         Color.Black
                                        .Rows(Row).DefaultCellStyle.ForeColor = APPSetting.FarbeGesperrt
                                    Case Else
                                        .Rows(Row).DefaultCellStyle.ForeColor = APPSetting.FarbeFrei
                                End Select
                            End If
                        End If
                    End With
                End If
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Finds the row in dgvMessauftragListen whose Barcode_Liste equals the scanned code and opens
    ''' that list through mdlMehrfacherLauf. It returns False, having already cleared
    ''' ListeBoxWirdResetet, on no code, no match, a missing file or an exception.
    ''' </summary>
    Private Function MitBCListeWurdeGeladen() As Boolean
        Try
            Dim BarCodeListenPfad As String = ""
            Dim ListeAusGewaelht As Integer = -1
            ' Raised for the whole load. Every return path below clears it again.
            ListeBoxWirdResetet = True
            ' MyStartBarcodeString converts the textbox text into the code to search for. An empty
            ' result means the input was not accepted as a barcode.
            Dim code As String = MyStartBarcodeString(tbxBarkodeStart.Text)
            Dim BarCodeStartwithReplace As String = code

            If Not String.IsNullOrEmpty(code) Then
                With dgvMessauftragListen
                    ' Scans from row 0 to RowCount - 2, so the grid's final row is never compared.
                    ' The comparison is late-bound, and the first matching row wins.
                    Dim n As Integer = .RowCount - 2
                    For i As Integer = 0 To n
                        If .Rows(i).Cells("Barcode_Liste").Value = code Then
                            BarCodeListenPfad = .Rows(i).Cells("Pfad_Liste").Value & .Rows(i).Cells("Liste_Liste").Value
                            tbxBarkodeStart.Text = ""
                            ListeAusGewaelht = i
                            Exit For
                        End If
                    Next
                End With
            Else
                ' Here code is empty, so the message always shows the raw textbox text.
                If String.IsNullOrEmpty(BarCodeStartwithReplace) Then BarCodeStartwithReplace = tbxBarkodeStart.Text
                InfoListeFuerBarCodeNichtEingerichtet(BarCodeStartwithReplace)
                tbxBarkodeStart.Text = ""
                ListeBoxWirdResetet = False
                Return False
            End If

            If BarCodeListenPfad = "" Then
                If String.IsNullOrEmpty(BarCodeStartwithReplace) Then BarCodeStartwithReplace = tbxBarkodeStart.Text
                InfoListeFuerBarCodeNichtEingerichtet(BarCodeStartwithReplace)
                tbxBarkodeStart.Text = ""
                ListeBoxWirdResetet = False
                Return False
            End If

            If File.Exists(ListenPfad(ListeAusGewaelht)) Then
                mdlMehrfacherLauf.AblaufDateiOeffnen(ListenPfad(ListeAusGewaelht))

                ' Switches from the list-of-lists view to the view of the opened list.
                rbt_AnsichtListe.Checked = True
                rbt_AnsichtListen.Checked = False
                dgvMessauftragMehrfachlauf.Visible = True
                dgvMessauftragListen.Visible = False
            Else
                ListeBoxWirdResetet = False
                Return False
            End If
            ListeBoxWirdResetet = False
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
            ListeBoxWirdResetet = False
            Return False
        End Try
        ' True means a barcode row matched and its list was opened.
        Return True
    End Function

    ''' <summary>
    ''' Recomputes the stored grid widths only once APPSetting.APP_Open is true, so width changes
    ''' raised while the form is still being built are ignored.
    ''' </summary>
    Private Sub Grt_Messauftrag_ColumnWidthChanged(sender As Object, e As DataGridViewColumnEventArgs) _
        Handles dgvMessauftragMehrfachlauf.ColumnWidthChanged

        Try
            If APPSetting.APP_Open = True Then
                GridBreiteSetzen()
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Fits the rows and columns of the active tab's grid into its client area. Row height is
    ''' (Height − ColumnHeadersHeight) / RowCount − 1, and every column but the last gets (Width −
    ''' RowHeadersWidth) / ColumnCount − 1. The last column fills the rest. The three branches
    ''' differ only in the grid they act on.
    ''' </summary>
    Private Sub SizeMessauftragEinzellaufMessauftragListenPalettenlaufListen()
        Try
            Select Case RegisterKarten.SelectedTab.Text
                Case Lng.Registerkarten(1)
                    ' " Einzellauf "
                    With dgvMessauftragEinzell
                        .SuspendLayout()
                        ' Forces at least one row so the height division has a nonzero divisor.
                        If .RowCount < 1 Then .RowCount = 1

                        ' `/` is floating division, and the result is rounded when stored in an
                        ' Integer. Example: Height 400, header 40, 9 rows gives 360 / 9 − 1 = 39.
                        Dim newHeAW As Integer = (CInt(.Height - .ColumnHeadersHeight) / .RowCount) - 1
                        ' RowTemplate only shapes rows added afterwards, not the rows already
                        ' shown.
                        .RowTemplate.Height = newHeAW


                        ' Example: Width 600, row header 41, 5 columns gives 559 / 5 − 1 = 110.8,
                        ' stored as 111. With no columns the division yields infinity, and the
                        ' Integer conversion throws into the Catch.
                        Dim newWi As Integer = (CInt(.Width - .RowHeadersWidth) / .ColumnCount) - 1

                        For d As Integer = 0 To .ColumnCount - 1
                            Select Case d
                                Case .ColumnCount - 1
                                    ' Fill on the last column absorbs the rounding leftover, so
                                    ' the columns span the full width.
                                    .Columns(d).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                                Case Else
                                    .Columns(d).Width = newWi
                            End Select
                        Next
                        .ResumeLayout()
                    End With
                Case Lng.Registerkarten(2)
                    ' "Messauftrag Listen"
                    With dgvMessauftragListen
                        .SuspendLayout()
                        If .RowCount < 1 Then .RowCount = 1

                        Dim newHeAL As Integer = (CInt(.Height - .ColumnHeadersHeight) / .RowCount) - 1
                        .RowTemplate.Height = newHeAL

                        Dim newWi As Integer = (CInt(.Width - .RowHeadersWidth) / .ColumnCount) - 1

                        For d As Integer = 0 To .ColumnCount - 1
                            Select Case d
                                Case .ColumnCount - 1
                                    .Columns(d).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                                Case Else
                                    .Columns(d).Width = newWi
                            End Select
                        Next
                        .ResumeLayout()
                    End With
                Case Lng.Registerkarten(17)
                    ' "Palettenlauf Programm"
                    With dgvMessauftragListenPalettenlauf
                        .SuspendLayout()
                        If .RowCount < 1 Then .RowCount = 1

                        Dim newHePP As Integer = (CInt(.Height - .ColumnHeadersHeight) / .RowCount) - 1
                        .RowTemplate.Height = newHePP

                        Dim newWi As Integer = (CInt(.Width - .RowHeadersWidth) / .ColumnCount) - 1

                        For d As Integer = 0 To .ColumnCount - 1
                            Select Case d
                                Case .ColumnCount - 1
                                    .Columns(d).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                                Case Else
                                    .Columns(d).Width = newWi
                            End Select
                        Next
                        .ResumeLayout()
                    End With
            End Select
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' The menu entry and any other caller share one entry point for a manual pallet start.
    ''' </summary>
    Private Sub PalettenprogrammStartenMenu_Click(sender As Object, e As EventArgs) Handles PalettenprogrammStartenMenu.Click
        StartPalletManual()
    End Sub

    ''' <summary>
    ''' Starts the selected pallet program by hand, but only on the pallet-run tab and only when
    ''' multi-pallet mode is off. It may first show a confirmation picture, then resets the
    ''' multi-selection and start flags.
    ''' </summary>
    Private Sub StartPalletManual()
        ' Used as the Select Case selector, so each Case below matches when its Boolean expression
        ' is True.
        Const lastState As Boolean = True
        Dim currentMethod As String = (New StackTrace()).GetFrame(0).GetMethod().Name

        Try
            ' Do nothing if Multipallet is activated
            If MultiPallet?.Use Then Exit Sub
            If RegisterKarten.SelectedTab.Text.Equals(Lng.Registerkarten(17)) Then

                If DebugMode Then
                    WriteLogFile($"PRC: {currentMethod}; Pallet is started manualy", NameOf(StartPalletManual))
                End If

                MitTasterkombinationGestartet = lastState

                ' A caption of three characters or fewer is taken as no program selected, and
                ' nothing starts.
                If lbl_AusgewaehltesProgramm.Text.Length > 3 Then
                    ' With barcode start active, the program starts at once. Otherwise, when the
                    ' confirmation setting is True, a start picture already shown or a manually
                    ' loaded program starts without asking, clearing that one-shot flag. Failing
                    ' both, FrmBildanzeige is shown, and only OK starts the program. When the
                    ' setting is False, it starts directly.
                    Select Case APPSetting.StartMitBarCodeActiv
                        Case lastState
                            PalettenprogrammStart()
                        Case Else
                            Select Case APPSetting.BestaetigungBeiPPStartManuellOhneBestaetigungPalettenlauf
                                Case lastState
                                    Select Case StartPictureShowed
                                        Case lastState
                                            StartPictureShowed = False
                                            PalettenprogrammStart()
                                        Case Else
                                            Select Case MRManuelLoaded
                                                Case lastState
                                                    MRManuelLoaded = False
                                                    PalettenprogrammStart()
                                                Case Else
                                                    intX = PPIn

                                                    ' Disposing the default form instance makes
                                                    ' ShowDialog build a fresh instance, which reads the
                                                    ' intX just assigned.
                                                    FrmBildanzeige.Dispose()

                                                    FrmBildanzeige.ShowDialog()
                                                    If FrmBildanzeige.DialogResult = System.Windows.Forms.DialogResult.OK Then
                                                        PalettenprogrammStart()
                                                    End If
                                            End Select
                                    End Select
                                Case Else
                                    PalettenprogrammStart()
                            End Select
                    End Select
                End If

                ' These resets run whether or not a start happened, as long as the pallet tab is
                ' active.
                PressMultiselection.CTRLPresed = False
                PressMultiselection.StartPos = -1
                PressMultiselection.EndPos = -1
                MitTasterkombinationGestartet = False
                PalletComplited = False
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    '-------------------------------------------------------------------------------
    ' Setzt alle Values zurück auf Defaulst Value für erneuten Textausgabe auf die Maschinentasten
    '-------------------------------------------------------------------------------
    Private Sub RemotePanelButtonsDefaultValues()
        Try
            ' When called from a thread other than the UI thread, the same reset runs through
            ' Invoke, which blocks until the UI thread has executed it; both branches perform
            ' identical steps.
            If Me.InvokeRequired Then
                Me.Invoke(Sub()
                              LblPcdMsg.Text = Nothing
                              ' Clearing both prompt references makes
                              ' Start_PCDMIS_MsgBox_RemotepanelButtons fall through to its empty
                              ' Case Else until a new prompt is assigned.
                              PCD_MessageBox = Nothing
                              Pcd_InputDialog = Nothing
                              tbxMeinKommentar.Text = Nothing
                              tbxMeinKommentar.Visible = False
                              butEraseHit.Visible = True
                              butContinue.Visible = True
                              'Default wert für weiter
                              ToolTipFirst.SetToolTip(butContinue, Lng.Registerkarten(40))
                              LblContinue.Text = Lng.Registerkarten(40)
                              EnableEraseAndContinueBtn()
                              butStop.Visible = True
                              butStop.Enabled = True
                              ' Restores the stop image that StopRun replaces with StopGrey.
                              butStop.BackgroundImage = My.Resources._Stop
                              'Default wert für stop
                              ToolTipFirst.SetToolTip(butStop, Lng.Registerkarten(41))
                              LblStop.Text = Lng.Registerkarten(41)
                              butCancel.Visible = True
                              butCancel.Enabled = True
                              ' Restores the plain cancel image that
                              ' Start_PCDMIS_MsgBox_RemotepanelButtons replaces with CANCEL_SET.
                              butCancel.BackgroundImage = My.Resources.Cancel
                          End Sub)
            Else
                LblPcdMsg.Text = Nothing
                PCD_MessageBox = Nothing
                Pcd_InputDialog = Nothing
                tbxMeinKommentar.Text = Nothing
                tbxMeinKommentar.Visible = False
                butEraseHit.Visible = True
                butContinue.Visible = True
                'Default wert für weiter
                ToolTipFirst.SetToolTip(butContinue, Lng.Registerkarten(40))
                LblContinue.Text = Lng.Registerkarten(40)
                EnableEraseAndContinueBtn()
                butStop.Visible = True
                butStop.Enabled = True
                butStop.BackgroundImage = My.Resources._Stop
                'Default wert für stop
                ToolTipFirst.SetToolTip(butStop, Lng.Registerkarten(41))
                LblStop.Text = Lng.Registerkarten(41)
                butCancel.Visible = True
                butCancel.Enabled = True
                butCancel.BackgroundImage = My.Resources.Cancel
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Hides all four buttons and their labels, then shows only those that answer the pending
    ''' prompt. If neither prompt reference is set, everything stays hidden. It returns True even
    ''' after an exception.
    ''' </summary>
    Private Function Start_PCDMIS_MsgBox_RemotepanelButtons() As Boolean
        Try
            butEraseHit.Visible = False
            butContinue.Visible = False
            butStop.Visible = False
            butCancel.Visible = False
            LblEraseHit.Visible = False
            LblContinue.Visible = False
            LblStop.Visible = False
            LblCancel.Visible = False
            Dim lastState As Boolean = True
            ' Select Case True takes the first true Case, so a pending message box wins over a
            ' pending input dialog.
            Select Case lastState
                Case Not IsNothing(PCD_MessageBox)
                    ' OK and YES both map to butContinue. When a box has both, the YES caption set
                    ' next overwrites the OK caption.
                    If PCD_MessageBox.HasButton(PCDLRN.ENUM_BUTTON_TYPE.BUTTON_TYPE_OK) = True Then
                        butContinue.BackgroundImage = My.Resources.YES_SET
                        butContinue.Visible = True
                        butContinue.Enabled = True
                        butContinue.Focus()
                        LblContinue.Text = Lng.Registerkarten(47) 'Ja
                        ToolTipFirst.SetToolTip(butContinue, Lng.Registerkarten(47)) 'Ja
                    End If

                    If PCD_MessageBox.HasButton(PCDLRN.ENUM_BUTTON_TYPE.BUTTON_TYPE_YES) = True Then
                        butContinue.BackgroundImage = My.Resources.YES_SET
                        butContinue.Visible = True
                        butContinue.Enabled = True
                        butContinue.Focus()
                        LblContinue.Text = Lng.Registerkarten(45) 'Ja
                        ToolTipFirst.SetToolTip(butContinue, Lng.Registerkarten(45)) 'Ja
                    End If

                    ' NO and ABORT both map to butStop. With both present, ABORT's image and
                    ' caption overwrite NO's.
                    If PCD_MessageBox.HasButton(PCDLRN.ENUM_BUTTON_TYPE.BUTTON_TYPE_NO) = True Then
                        butStop.BackgroundImage = My.Resources.NOT_SET
                        butStop.Visible = True
                        butStop.Enabled = True
                        LblStop.Text = Lng.Registerkarten(46) 'Nein
                        ToolTipFirst.SetToolTip(butStop, Lng.Registerkarten(46)) 'Nein
                    End If

                    If PCD_MessageBox.HasButton(PCDLRN.ENUM_BUTTON_TYPE.BUTTON_TYPE_ABORT) = True Then
                        butStop.BackgroundImage = My.Resources._Stop
                        butStop.Visible = True
                        butStop.Enabled = True
                        LblStop.Text = Lng.Registerkarten(41) 'Stop
                        ToolTipFirst.SetToolTip(butStop, Lng.Registerkarten(41)) 'Stop
                    End If

                    If PCD_MessageBox.HasButton(PCDLRN.ENUM_BUTTON_TYPE.BUTTON_TYPE_CANCEL) = True Then
                        butCancel.BackgroundImage = My.Resources.CANCEL_SET
                        butCancel.Visible = True
                        butCancel.Enabled = True
                        LblCancel.Text = Lng.Registerkarten(39) 'Abbrechen
                        ToolTipFirst.SetToolTip(LblCancel, Lng.Registerkarten(39)) 'Abbrechen
                    End If

                ' An input dialog always gets continue (confirm) and cancel, and the typed answer
                ' comes from tbxMeinKommentar.
                Case Not IsNothing(Pcd_InputDialog)
                    butContinue.BackgroundImage = My.Resources.YES_SET
                    butCancel.BackgroundImage = My.Resources.CANCEL_SET
                    butContinue.Visible = True
                    butContinue.Enabled = True
                    butContinue.Focus()
                    butCancel.Visible = True
                    butCancel.Enabled = True
                    LblContinue.Text = Lng.Registerkarten(47) 'Ja
                    ToolTipFirst.SetToolTip(butContinue, Lng.Registerkarten(47)) 'Ja
            End Select
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Answers the pending prompt in the confirming direction, or resumes execution when there is
    ''' none. It then clears StopPressed, so a later CancelRun stops execution again before
    ''' cancelling.
    ''' </summary>
    Private Sub ContinueRun()
        Try

            Select Case PCD_MessageBox Is Nothing
                Case True
                    Select Case Pcd_InputDialog Is Nothing
                        Case True
                            'Datei wird gerade eingelesen und muss mit Bestätigung gestartet werden
                            PCD.Part?.GetExecutionWindow(1)?.Continue()
                            Thread.Sleep(100)

                            ' Undoes StopRun's button layout: stop and cancel become active again
                            ' with their normal images.
                            EnableEraseAndContinueBtn()
                            butStop.Enabled = True
                            butStop.BackgroundImage = My.Resources._Stop
                            butCancel.Enabled = True
                            butCancel.BackgroundImage = My.Resources.Cancel
                        Case Else
                            TimerEingabeFeldTimer.Enabled = False
                            tbxMeinKommentar.Visible = False
                            ' The text must be set before OK is pressed. The reference is then
                            ' dropped so the next prompt starts fresh.
                            Pcd_InputDialog.SetInputText(tbxMeinKommentar.Text)
                            Pcd_InputDialog.PressOKButton()
                            Pcd_InputDialog = Nothing
                            tbxMeinKommentar.Text = Nothing
                    End Select
                Case False
                    Const lastState As Boolean = True
                    ' Select Case takes the first match, so OK is pressed in preference to YES,
                    ' and only one button is pressed.
                    Select Case lastState
                        Case PCD_MessageBox.HasButton(PCDLRN.ENUM_BUTTON_TYPE.BUTTON_TYPE_OK)
                            PCD_MessageBox.PressButton(PCDLRN.ENUM_BUTTON_TYPE.BUTTON_TYPE_OK)
                        Case PCD_MessageBox.HasButton(PCDLRN.ENUM_BUTTON_TYPE.BUTTON_TYPE_YES)
                            PCD_MessageBox.PressButton(PCDLRN.ENUM_BUTTON_TYPE.BUTTON_TYPE_YES)
                    End Select

                    PCD_MessageBox = Nothing
            End Select
            StopPressed = False
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Without a pending message box, it halts execution window 1, sets StopPressed and lays the
    ''' buttons out for resume, step back or cancel. With a box, it presses its NO and ABORT
    ''' buttons.
    ''' </summary>
    Private Sub StopRun()
        Try

            Select Case PCD_MessageBox Is Nothing
                Case True
                    ' This branch also runs when only an input dialog is pending, because only
                    ' PCD_MessageBox is tested.
                    PCD.Part?.GetExecutionWindow(1)?.stop()
                    Thread.Sleep(100)
                    StopPressed = True

                    butContinue.Enabled = True
                    butContinue.BackgroundImage = My.Resources.Play
                    butEraseHit.Enabled = True
                    butEraseHit.BackgroundImage = My.Resources.StepBack
                    butStop.Enabled = False
                    butStop.BackgroundImage = My.Resources.StopGrey
                    butCancel.Enabled = True
                    butCancel.BackgroundImage = My.Resources.Cancel
                Case Else
                    ' Both buttons are pressed if the box has both. The PCD_MessageBox reference
                    ' is kept here, unlike in ContinueRun and CancelRun.
                    If PCD_MessageBox.HasButton(PCDLRN.ENUM_BUTTON_TYPE.BUTTON_TYPE_NO) Then PCD_MessageBox.PressButton(PCDLRN.ENUM_BUTTON_TYPE.BUTTON_TYPE_NO)
                    If PCD_MessageBox.HasButton(PCDLRN.ENUM_BUTTON_TYPE.BUTTON_TYPE_ABORT) Then PCD_MessageBox.PressButton(PCDLRN.ENUM_BUTTON_TYPE.BUTTON_TYPE_ABORT)
            End Select
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Cancels the running program or the pending prompt. It then logs "Canceled", marks the
    ''' program as manually aborted, and calls TimerSetzen with TimerProgrammAngehalten and True.
    ''' </summary>
    Private Sub CancelRun()
        Const lastState As Boolean = True
        Dim currentMethod As String = (New StackTrace()).GetFrame(0).GetMethod().Name

        Try
            ' Die Prüfprozedursimulation wird untergrund nicht gestoppt.
            ' desshalb warten
            PartTerminationType = 2
            If DebugMode Then
                WriteLogFile($"PRC: {currentMethod}; PCD_MessageBox = {PCD_MessageBox?.ToString}", NameOf(CancelRun))
            End If

            Select Case PCD_MessageBox Is Nothing
                Case True
                    Select Case Pcd_InputDialog Is Nothing
                        Case True
                            If DebugMode Then WriteLogFile($"PRC: {currentMethod}; PC-DMIS STOP button pressed = {StopPressed}", NameOf(CancelRun))
                            ' If StopRun or a STOP command has not already halted execution, it
                            ' stops first and waits 500 ms before cancelling.
                            If StopPressed = False Then
                                PCD.Part?.GetExecutionWindow(1)?.stop()
                                Threading.Thread.Sleep(500)
                                If DebugMode Then WriteLogFile($"PRC: {currentMethod}; PC-DMIS STOP button pressed after break = {StopPressed}", NameOf(CancelRun))
                            End If

                            PCD.Part?.GetExecutionWindow(1)?.CancelExecution()
                            Threading.Thread.Sleep(100)
                            EnableEraseAndContinueBtn()
                        Case Else
                            TimerEingabeFeldTimer.Enabled = False
                            tbxMeinKommentar.Visible = False
                            Pcd_InputDialog.PressCancelButton()
                            Pcd_InputDialog = Nothing
                            tbxMeinKommentar.Text = Nothing
                    End Select
                Case Else
                    ' BM_CLICK sent with SendDlgItemMessage clicks the control with ID myBtnCancel
                    ' in the execution dialog, before the message box's own CANCEL is pressed.
                    SendDlgItemMessage(PcdWinExecDlghWnd, myBtnCancel, BM_CLICK, 0, 0)

                    If PCD_MessageBox.HasButton(PCDLRN.ENUM_BUTTON_TYPE.BUTTON_TYPE_CANCEL) = lastState Then
                        PCD_MessageBox.PressButton(PCDLRN.ENUM_BUTTON_TYPE.BUTTON_TYPE_CANCEL)
                        If DebugMode Then WriteLogFile($"PRC: {currentMethod}; PC-DMIS Dialog has CANCEL button = True", NameOf(CancelRun))
                    End If

                    ' The box is dropped even when it has no CANCEL button.
                    PCD_MessageBox = Nothing
                    If DebugMode Then WriteLogFile($"PRC: {currentMethod}; PC-DMIS STOP button = {myBtnCancel}", NameOf(CancelRun))
            End Select
            ' Cleared so that the next CancelRun issues its own stop again.
            StopPressed = False
            LogProgrammSchreiben("Canceled")
            ProgrammAbgebrochenManuellGeschlossen = lastState
            TimerSetzen(TimerProgrammAngehalten, lastState)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Sends an erase, play, stop or cancel command to the PC-DMIS execution window. It uses the
    ''' automation object when that reports available, and otherwise clicks dialog control bt
    ''' through a window message.
    ''' </summary>
    Private Sub PassToPcdExDlg(command As String, bt As Integer)
        Const lastState As Boolean = True
        Dim currentMethod As String = (New StackTrace()).GetFrame(0).GetMethod().Name
        Try
            Dim ExWinAvailable As Boolean = True
            ' If querying availability throws, the flag becomes False and the window-message route
            ' is used.
            Try
                ExWinAvailable = PCD.ExWin?.Available
            Catch e As Exception
                ExWinAvailable = False
            End Try

            Select Case lastState
                Case ExWinAvailable
                    ' Matching ignores case. An unknown command sends nothing on this route but is
                    ' still logged.
                    Select Case command.ToUpper
                        Case "ERASE"
                            PCD.ExWin.EraseHit()
                        Case "PLAY"
                            PCD.ExWin.Continue()
                        ' STOP always goes through the dialog click and sets StopPressed, which
                        ' CancelRun reads to skip its extra stop.
                        Case "STOP"
                            ' programm wird gestoppt
                            SendDlgItemMessage(PcdWinExecDlghWnd, bt, BM_CLICK, 0, 0)
                            StopPressed = True
                        Case "CANCEL"
                            PCD.ExWin.CancelExecution()
                    End Select
                    If DebugMode Then
                        WriteLogFile($"PRC: {currentMethod}; Send command to PC-DMIS Execute Window = {command}({bt})", NameOf(PassToPcdExDlg))
                    End If
                Case Else
                    ' On this route bt is clicked whatever the command, and StopPressed is not
                    ' set.
                    SendDlgItemMessage(PcdWinExecDlghWnd, bt, BM_CLICK, 0, 0)
                    If DebugMode Then
                        WriteLogFile($"PRC: {currentMethod}; Send command to PC-DMIS Execute Window = {command}({bt})", NameOf(PassToPcdExDlg))
                    End If
            End Select

        Catch ex As Exception
            ' If an automation call throws, the same dialog click is sent as a fallback, without
            ' logging.
            SendDlgItemMessage(PcdWinExecDlghWnd, bt, BM_CLICK, 0, 0)
        End Try
    End Sub

End Class
