' Manages the grid of clamping places on the main form and the start of a measurement run. The
' "select all" and "deselect all" controls write a release state for each place into
' ForTestReleasedList.ini and, when a multi-pallet is in use, into the current pallet's places.
' Cell clicks open a context menu on the start place, mark or unmark single cells, or, while CTRL
' is held, mark a range between two clicked places using PressMultiselection. ProgrammStart sets
' the window title through SchowTitle and prepares the tabs, then starts TimerEventsStarter. That
' timer's first tick connects the PCD events and starts the monitoring timers. The pallet
' dimension text boxes check their input and rebuild the grid or update the ini file.
Imports System
Imports System.Diagnostics
Imports System.Diagnostics.CodeAnalysis
Imports System.IO
Imports System.Threading
Imports PCDLRN
Imports System.IO.File
Imports System.Reflection
Imports System.Threading.Thread
Imports System.Drawing
Imports System.Security.AccessControl

Partial Public Class FrmHaupt
  Inherits Form

#Region "Alle Auswählen UND deselektieren"

  ''' <summary>
  ''' The select-all and deselect-all picture buttons are enabled only while the grid is visible, so
  ''' they cannot change places the user cannot see.
  ''' </summary>
  Private Sub DgvFictureAssignment_VisibleChanged(sender As Object, e As EventArgs) Handles dgvFictureAssignment.VisibleChanged
    PbSelectAllPlaces.Enabled = dgvFictureAssignment.Visible
    PbDeselectAllPlaces.Enabled = dgvFictureAssignment.Visible
  End Sub
  ''' <summary>
  ''' Toggling the checkbox applies its new state to every place in the grid.
  ''' </summary>
  Private Sub ChkAllPlaces_CheckedChanged(sender As Object, e As EventArgs) Handles ChkAllPlaces.CheckedChanged
    Dim chk As CheckBox = DirectCast(sender, CheckBox)
    ChangeCheckedClampings(chk.Checked)
  End Sub
  ''' <summary>
  ''' Only a left click acts; other mouse buttons are ignored.
  ''' </summary>
  Private Sub PbSelectAllPlaces_MouseDown(sender As Object, e As MouseEventArgs) Handles PbSelectAllPlaces.MouseDown
    ' select all places
    If e.Button = MouseButtons.Left Then
      ' The handler is detached while Checked is set so the checkbox event does not run
      ' ChangeCheckedClampings as well; it is then called exactly once below.
      RemoveHandler ChkAllPlaces.CheckedChanged, AddressOf ChkAllPlaces_CheckedChanged
      ChkAllPlaces.Checked = True
      AddHandler ChkAllPlaces.CheckedChanged, AddressOf ChkAllPlaces_CheckedChanged
      ChangeCheckedClampings(True)
    End If
  End Sub
  Private Sub PbDeselectAllPlaces_MouseDown(sender As Object, e As MouseEventArgs) Handles PbDeselectAllPlaces.MouseDown
    ' deselect all places
    If e.Button = MouseButtons.Left Then
      RemoveHandler ChkAllPlaces.CheckedChanged, AddressOf ChkAllPlaces_CheckedChanged
      ChkAllPlaces.Checked = False
      AddHandler ChkAllPlaces.CheckedChanged, AddressOf ChkAllPlaces_CheckedChanged
      ChangeCheckedClampings(False)
    End If
  End Sub
  ''' <summary>
  ''' Numbers the places from 1, going row by row and then column by column. For 2 rows by 3
  ''' columns, cell (1,0) becomes place 4. For each place it sets the picture, writes the
  ''' ReleaseStatus key and mirrors the state into the multi-pallet place. The run counter is reset
  ''' to 1 first. An empty grid leaves everything unchanged.
  ''' </summary>
  Private Sub ChangeCheckedClampings(setChecked As Boolean)
    Dim curREG_Nummer As Integer = 1
    ' The name of this method, used as the caption of the error message box.
    Dim subName As String = New StackTrace().GetFrame(0).GetMethod().Name
    Try
      With dgvFictureAssignment
        If .RowCount > 0 Then
          tbx_AktuellerLauf.Text = 1
          tbx_AnzahlDerTeile.Text = PartsCount
          Dim forTmp As String = Path.Combine(APPSetting.FolderAlleUserEinstellungen, "ForTestReleasedList.ini")
          ' The ini file is created first when missing, so the IniWrite calls below always have a
          ' file to write to.
          If Not Exists(forTmp) Then WriteForTestReleasedIni()
          Dim PicPath As String = If(setChecked, "FreeForMeasure", "BlockedForMeasure")
          ' Layout is suspended so the grid does not relayout after every single cell change.
          .SuspendLayout()
          For Row = 0 To .RowCount - 1
            For Col = 0 To .ColumnCount - 1
              SetPictureInFictureBox(Row, Col, PicPath)
              IniWrite("ReleaseStatus", curREG_Nummer, setChecked, forTmp)
              ' When MultiPallet is Nothing, the null-conditional yields Nothing, which If treats
              ' as False, so this step is skipped.
              If MultiPallet?.Use Then
                If MultiPallet.CurPallet IsNot Nothing AndAlso MultiPallet.CurPallet.Place.Count > 0 Then
                  ' Place indices are zero-based, hence curREG_Nummer - 1. An index beyond
                  ' Place.Count raises an exception that the general Catch below logs.
                  MultiPallet.CurPallet.Place(curREG_Nummer - 1).Use = setChecked
                End If
              End If
              curREG_Nummer += 1
            Next
          Next
          .ResumeLayout()
        End If
      End With
    Catch ex As UnauthorizedAccessException
      ' A temporary TopMost owner form makes the access error appear above other windows; Using
      ' disposes that form after the dialog closes.
      Using owner As New Form() With {.TopMost = True}
        MessageBox.Show(owner, ex.Message, subName, MessageBoxButtons.OK, MessageBoxIcon.Error)
      End Using
    Catch ex As Exception
      ' Any other error is only logged with its stack trace.
      WriteError(ex.StackTrace, True, False)
    End Try
  End Sub

#End Region

#Region "Context Menü im FictureAssignment"
  ''' <summary>
  ''' Handles a click on a grid cell. Without CTRL it opens the start-place menu on a right click or
  ''' marks the cell on a left click. With CTRL it collects a range of places and marks every place
  ''' in it.
  ''' </summary>
  Private Sub DgvFictureAssignment_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles dgvFictureAssignment.CellMouseClick
    Dim result As Boolean = True
    Try
      Dim dgv = CType(sender, DataGridView)
      Dim hti As DataGridView.HitTestInfo = Nothing
      Dim cel As DataGridViewCell = Nothing

      dgv.SuspendLayout()
      ' e.Location is relative to the clicked cell, so the header size and the sizes of the
      ' preceding columns and rows are added. Example: row header 40, columns 100 wide, click at
      ' X=10 in column 2 gives x = 10 + 40 + 200 = 250.
      Dim x As Integer = e.Location.X + dgv.RowHeadersWidth
      For col = 0 To e.ColumnIndex - 1
        x += dgv.Columns(col).Width
      Next
      Dim y As Integer = e.Location.Y + dgv.ColumnHeadersHeight
      For row = 0 To e.RowIndex - 1
        y += dgv.Rows(row).Height
      Next
      hti = dgv.HitTest(x, y)
      ' Clicks on headers or on empty grid area do nothing.
      If hti.Type = DataGridViewHitTestType.Cell Then
        If e.RowIndex > -1 And e.ColumnIndex > -1 Then
          If Not PressMultiselection.CTRLPresed Then
            Dim IsFreePlace As Boolean = MyMeasurePlace(e.RowIndex, e.ColumnIndex)   ' muss Datengrid-Row und Column an Variante Multi-und Einfachlauf Übericht geben
            ' Only places inside the current run window may be changed. With run 3 and 4 parts,
            ' places 3 to 6 pass; place 7 gets the NotEnabled picture. Non-numeric text in the two
            ' boxes makes CInt throw, which is caught below.
            Select Case curPlace
              Case Is < CInt(tbx_AktuellerLauf.Text), Is > CInt(tbx_AktuellerLauf.Text) + CInt(tbx_AnzahlDerTeile.Text) - 1
                ' Pauses only when a debugger is attached; a normal run continues straight to the
                ' next line.
                If Debugger.IsAttached Then Debugger.Break()
                SetPictureInFictureBox(e.RowIndex, e.ColumnIndex, "NotEnabled")
              Case Else
                Select Case e.Button
                  ' The menu is built only on the start place, and it receives an item only when
                  ' no external alignment is selected in the combo box.
                  Case MouseButtons.Right  '--------- Rechtsmaus emnü
                    Me.taskmenu.Items.Clear()
                    dgv.ClearSelection()
                    Dim newItem As New ToolStripMenuItem
                    If MyMeasurePlaceNumber(hti.RowIndex, hti.ColumnIndex) = APPSetting.StartPlatz Then
                      If String.IsNullOrEmpty(cbx_ListeDerExtAusrichtungen.Text) Then
                        ' Item 45, drawn in green, is offered while manual learning is off. Item
                        ' 46, drawn in red, is offered while it is on. ContextPalletRun_Click
                        ' tells them apart by their text.
                        If Not LearnHitsManualyOnFirstPlace Then
                          newItem = New ToolStripMenuItem(Lng.Menu(45))
                          AddHandler newItem.Click, AddressOf ContextPalletRun_Click
                          Me.taskmenu.Items.Add(newItem)
                          Me.taskmenu.Items(Me.taskmenu.Items.Count - 1).ForeColor = Color.FromArgb(76, 157, 47)
                          Me.taskmenu.Items(Me.taskmenu.Items.Count - 1).Font = New Font("Open Sans", 30, FontStyle.Bold)
                        Else
                          If LearnHitsManualyOnFirstPlace = result Then
                            newItem = New ToolStripMenuItem(Lng.Menu(46))
                            AddHandler newItem.Click, AddressOf ContextPalletRun_Click
                            Me.taskmenu.Items.Add(newItem)
                            Me.taskmenu.Items(Me.taskmenu.Items.Count - 1).ForeColor = Color.FromArgb(224, 0, 37)
                            Me.taskmenu.Items(Me.taskmenu.Items.Count - 1).Font = New Font("Open Sans", 30, FontStyle.Bold)
                          End If
                        End If
                      End If
                      ' taskmenu.Show expects coordinates relative to dgv, so the widths and
                      ' heights of the preceding columns and rows are added to the click offset.
                      Dim x_ As Integer = 0
                      For col = 0 To hti.ColumnIndex - 1
                        x_ += dgv.Columns(col).Width
                      Next
                      x_ = x_ + e.Location.X
                      Dim y_ As Integer = 0
                      For row = 0 To hti.RowIndex - 1
                        y_ += dgv.Rows(row).Height
                      Next
                      y_ = y_ + e.Location.Y
                      taskmenu.Show(dgv, x_, y_)
                    End If
                  Case MouseButtons.Left
                    If Not PressMultiselection.CTRLPresed Then
                      ' The return value of MarkUnMarkCell is not used here.
                      Dim isOnOFf As Boolean = MarkUnMarkCell(e.RowIndex, e.ColumnIndex)
                    End If
                End Select
            End Select
          Else
            ' The first CTRL click stores the start place number. The second stores the end and
            ' marks every place between the two, inclusive and in either order, then resets both
            ' to -1. Example: start 7, end 3 marks places 3, 4, 5, 6 and 7.
            If PressMultiselection.CTRLPresed = True Then
              Select Case PressMultiselection.StartPos = -1 And PressMultiselection.EndPos = -1
                Case True
                  PressMultiselection.StartPos = MyMeasurePlaceNumber(e.RowIndex, e.ColumnIndex)
                Case Else
                  ' This branch acts only when a start is stored; if only EndPos were set, the
                  ' click would change nothing.
                  Select Case Not (PressMultiselection.StartPos = -1)
                    Case True
                      Dim MarkLineMin As Integer
                      Dim MarkLineMax As Integer
                      PressMultiselection.EndPos = MyMeasurePlaceNumber(e.RowIndex, e.ColumnIndex)
                      If PressMultiselection.StartPos > PressMultiselection.EndPos Then
                        MarkLineMin = PressMultiselection.EndPos
                        MarkLineMax = PressMultiselection.StartPos
                      Else
                        MarkLineMin = PressMultiselection.StartPos
                        MarkLineMax = PressMultiselection.EndPos
                      End If
                      Dim isOnOFf As Boolean = False
                      For i As Integer = MarkLineMin To MarkLineMax
                        ' Converts the place number back to its grid row and column for
                        ' MarkUnMarkCell.
                        Dim newRowColPos = MeasurePlace(i)
                        isOnOFf = MarkUnMarkCell(newRowColPos.Row, newRowColPos.Col)
                      Next
                      PressMultiselection.StartPos = -1
                      PressMultiselection.EndPos = -1
                  End Select
              End Select
            End If
          End If
          ' The clamp number is drawn again on the clicked cell after its picture may have
          ' changed.
          If APPSetting.ShowClampingNumber Then
            WriteClampNum(dgv, e.RowIndex, e.ColumnIndex, False, Nothing)
          End If
        End If
      End If
      dgv.ResumeLayout()
    Catch ex As Exception
      WriteError(ex.StackTrace, True, False)
    End Try
  End Sub
 
  ''' <summary>
  ''' Identifies the chosen menu entry by comparing its text with the localized menu strings, so
  ''' items 45 and 46 need different texts. Choosing item 45 switches manual learning on and resets
  ''' the X, Y and Z start offsets to 0.
  ''' </summary>
  Private Sub ContextPalletRun_Click(sender As Object, e As EventArgs)
    Try
      Dim picBoxName As String = sender.GetType.ToString
      Dim newCurItem As String = sender.ToString
      Select Case newCurItem
        Case Lng.Menu(45)
          LearnHitsManualyOnFirstPlace = True
          tbx_StartOffsetX.Text = 0
          tbx_StartOffsetY.Text = 0
          tbx_StartOffsetZ.Text = 0
        Case Lng.Menu(46)
          LearnHitsManualyOnFirstPlace = False
      End Select
    Catch ex As Exception
      WriteError(ex.StackTrace, True, False)
    End Try
  End Sub

#End Region

#Region "Start Programm"
  ''' <summary>
  ''' Builds the window title through NewTitle, depending on the run type and the current view. The
  ''' added text is either the program directory or the loaded list name prefixed by Lng.Menu(42),
  ''' separated by ten spaces. When the matching name is empty, NewTitle gets an empty string.
  ''' </summary>
  Public Sub SchowTitle()

    Try
      ' The beta flag is cleared every time the title is built.
      APPSetting.IsBETAVersion = False
      AppAsAdmin = IsAdmin()
      Dim tmpSpace As String = "          "
      Select Case APPSetting.Lauftyp
        ' In VB string comparison Nothing equals "", so an empty run type also takes this branch.
        Case Is = Nothing
          Text = NewTitle("")
        Case "Einfachlauf", "Mehrfachlauf"
          ' A program directory, when set, overrides the list names for single and multi runs.
          Select Case ProgrammVerzeichnis = ""
            Case True

              Select Case APPSetting.Lauftyp
                Case "Einfachlauf"
                  Select Case APPSetting.GeladeneListe.Einzellauf = ""
                    Case True
                      Text = NewTitle("")
                    Case Else
                      Text = NewTitle(tmpSpace + Lng.Menu(42) + ": " + APPSetting.GeladeneListe.Einzellauf)
                  End Select
                Case "Mehrfachlauf"
                  ' Select Case True takes the first checked radio button; if neither view button
                  ' is checked, the title stays unchanged.
                  Select Case True
                    Case rbt_AnsichtListe.Checked
                      ' When the multi-run grid has exactly one row, the program directory is
                      ' shown instead of the order name.
                      Select Case dgvMessauftragMehrfachlauf.Rows.Count = 1
                        Case True
                          Text = NewTitle(tmpSpace + ProgrammVerzeichnis)
                        Case Else
                          Select Case APPSetting.GeladeneListe.Mehrfachlauf.Messauftrag = ""
                            Case True
                              Text = NewTitle("")
                            Case Else
                              Text = NewTitle(tmpSpace + Lng.Menu(42) + ": " + APPSetting.GeladeneListe.Mehrfachlauf.Messauftrag)
                          End Select
                      End Select
                    Case rbt_AnsichtListen.Checked
                      Select Case APPSetting.GeladeneListe.Mehrfachlauf.Liste = ""
                        Case True
                          Text = NewTitle("")
                        Case Else
                          Text = NewTitle(tmpSpace + Lng.Menu(42) + ": " + APPSetting.GeladeneListe.Mehrfachlauf.Liste)
                      End Select
                  End Select
              End Select
            Case Else
              Text = NewTitle(tmpSpace + ProgrammVerzeichnis)
          End Select
        Case "Palettenlauf"
          Select Case APPSetting.AktuellerLaufPalette
            Case 0, -1 ' This Case must been first
              Text = NewTitle(tmpSpace + ProgrammVerzeichnis)
            Case Else
              ' A pallet run past run 0 or -1 shows the pallet list name when the list view is
              ' chosen.
              Select Case rbtAuflistungPalettenlauf.Checked
                Case True
                  Select Case APPSetting.GeladeneListe.Palettenlauf = ""
                    Case True
                      Text = NewTitle("")
                    Case Else
                      Text = NewTitle(tmpSpace + Lng.Menu(42) + ": " + APPSetting.GeladeneListe.Palettenlauf)
                  End Select
                Case Else
                  If RbMultiPallet.Checked Then
                    Text = NewTitle("")
                  Else
                    ' With the order grid hidden, the title shows the directory and the pallet run
                    ' number, for example the directory, ten spaces, then 3. With the grid visible
                    ' it shows the bare directory.
                    Select Case dgvMessauftragListenPalettenlauf.Visible
                      Case False
                        Select Case APPSetting.GeladeneListe.Palettenlauf = ""
                          Case True
                            Text = NewTitle("")
                          Case Else
                            Text = NewTitle(tmpSpace + ProgrammVerzeichnis + tmpSpace + CStr(APPSetting.AktuellerLaufPalette))
                        End Select
                      Case True
                        Text = NewTitle(ProgrammVerzeichnis)
                    End Select
                  End If
              End Select
          End Select
      End Select
    Catch ex As Exception
      WriteError(ex.StackTrace, True, False)
    End Try
  End Sub

  ''' <summary>
  ''' Prepares the form for a started part program. It applies the minimized state to the PCD
  ''' application, waits the configured start time, refreshes the title and per run type stores the
  ''' window state and opens tab 3 for the remote panel. It then optionally minimizes this form and
  ''' starts TimerEventsStarter, which performs the remaining setup.
  ''' </summary>
  Public Sub ProgrammStart()
    Try
      CloseForm(FrmContext)
      ObjektTimerMsgBoxUpdate = AddressOf TimerMsgBoxUpdate
      If FensterStatus = "Minimiert" Then ' The calling of "programmstart" is normally after prgrammload occure. What time is "FensterStatus = "Minimiert""
        PCD.App.Minimize()
      End If
      ' Clearing the flag means the PCD application is minimized only once per setting of
      ' "Minimiert".
      FensterStatus = "" ' reset
      ' Sleep blocks the calling thread for the configured time; when that is the UI thread, the
      ' form processes no messages meanwhile.
      Sleep(APPSetting.Zeit_ProgrammStart) ' wait until PCDMIS is working
      SchowTitle()
      StepCounter = 0 ' reset on Transactionlog
      Select Case APPSetting.Lauftyp
        Case "Einfachlauf"
          ' Or evaluates both operands; the window state is stored when barcode start is off or
          ' its display time is 0.
          If (APPSetting.AnzeigeDauerBarcodeStart = 0 Or APPSetting.StartMitBarCodeActiv = False) Then
            APPSetting.curAPP_WindowState = CInt(Me.WindowState)
          End If
          If APPSetting.NachProgrammStartRemotePanelAktivierenEinfachlauf = True Then
            LblRemote.Visible = True
            RegisterKarten.SelectTab(3)
          End If
        Case "Mehrfachlauf"
          ' The window state is stored only on the first run: AktuellerLauf 0 for a multi run,
          ' pallet run 1 for a pallet run.
          If AktuellerLauf = 0 Then
            APPSetting.curAPP_WindowState = CInt(Me.WindowState)
          End If
          If APPSetting.NachProgrammStartRemotePanelAktivierenMehrfachlauf = True Then
            LblRemote.Visible = True
            RegisterKarten.SelectTab(3)
          End If
        Case "Palettenlauf"
          If APPSetting.AktuellerLaufPalette = 1 Then
            APPSetting.curAPP_WindowState = CInt(Me.WindowState)
          End If
          If APPSetting.NachProgrammStartRemotePanelAktivierenPalettenlauf = True Then
            ' Only the pallet run branch marshals to the UI thread before touching the controls.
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
      If APPSetting.APP_Minimieren = True Then
        ' The form is minimized only when AktuellerLauf is 0 or the pallet run counter is 1.
        If AktuellerLauf = 0 Or APPSetting.AktuellerLaufPalette = 1 Then
          Me.WindowState = FormWindowState.Minimized
        End If
      End If
      LogProgrammSchreiben(ProgrammVerzeichnis)
      IsAfterOnStartEvent = False
      ' The timer is started through Invoke when this method runs off the UI thread.
      If Me.InvokeRequired Then
        Me.Invoke(New Action(Sub()
                               TimerEventsStarter.Start()
                             End Sub))
      Else
        TimerEventsStarter.Start()
      End If
      APPSetting.RemotePanelEnabled = True
    Catch ex As Exception
      WriteError(ex.StackTrace, True, False)
    End Try
  End Sub

  ''' <summary>
  ''' Runs once per start, since the timer is stopped at once. The result is Undefined without a
  ''' warning limit and Good otherwise. Through the null-conditionals the PCD events and the active
  ''' machine become Nothing when no application or part program is present. Finally the machine
  ''' event timer and the two monitor timers are started.
  ''' </summary>
  Private Sub TimerEventsStarter_Tick(sender As Object, e As EventArgs) Handles TimerEventsStarter.Tick
    Try
      If Me.InvokeRequired Then
        Me.Invoke(New Action(Sub()
                               TimerEventsStarter_Tick(sender, e)
                             End Sub))
      End If
      TimerEventsStarter.Stop()
      WarnGrenzeLocal = APPSetting.WarnGrenze
      Select Case String.IsNullOrEmpty(WarnGrenzeLocal)
        Case True
          APPSetting.Result = EnumResult.Undefined
        Case Else
          APPSetting.Result = EnumResult.Good
      End Select
      PCD_Events = PCD.App?.ApplicationEvents
      EnableExecuteButtons(True)
      Pcd_EventsMaschine = PCD.App?.ActivePartProgram?.ActiveMachine
      ' A new System.Timers.Timer with a 100 ms interval is created each time this tick runs.
      TimerActivateMachineEvents = New System.Timers.Timer
      With TimerActivateMachineEvents
        .Interval = 100
        .Start()
      End With
      If Me.InvokeRequired = True Then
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

#End Region 'Start Programm

  ''' <summary>
  ''' Both pallet dimension boxes are handled by the same routine, which tells them apart by
  ''' reference.
  ''' </summary>
  Private Sub Tbx_SpannplatzRichtungAnzahlDerVersaetze_TextChanged(sender As Object, e As EventArgs) Handles tbx_SpannplatzRichtungAnzahlDerVersaetze.TextChanged
    Dim tbx As TextBox = DirectCast(sender, TextBox)
    ChangePalletPlaces(tbx)
  End Sub

  Private Sub Tbx_ReihenRichtungAnzahlDerVersaetze_TextChanged(sender As Object, e As EventArgs) Handles tbx_ReihenRichtungAnzahlDerVersaetze.TextChanged
    Dim tbx As TextBox = DirectCast(sender, TextBox)
    ChangePalletPlaces(tbx)
  End Sub
  ''' <summary>
  ''' Checks a pallet dimension count and applies it. When WennPrueffungAus is set and run variables
  ''' exist, the flag is consumed and this one change is skipped. Non-integer text becomes 1.
  ''' Setting tb.Text raises TextChanged again, so the method runs again with the corrected value.
  ''' </summary>
  Private Sub ChangePalletPlaces(tb As TextBox)
    Dim paramName = CStr("ColumnCount")
    Try
      If Not IsNothing(LaufvariablenPalettenlauf) Then
        If LaufvariablenPalettenlauf.Length > 0 Then
          If WennPrueffungAus = True Then
            WennPrueffungAus = False
            Exit Sub
          End If
        End If
      End If
      Dim curString = tb.Text
      Dim isNum As Integer = 0
      If Integer.TryParse(curString, isNum) = False Then
        tb.Text = 1
        Exit Sub
      End If
      TextDurchsuchen(tb)
      ' CLng rounds before the integer division; if the text differed from that whole number, for
      ' example 2.6 becoming 3, the corrected text reruns this method.
      If CLng(tb.Text) \ 1 <> CDbl(tb.Text) Then
        tb.Text = CLng(tb.Text) \ 1
        Exit Sub
      End If
      If lbl_AusgewaehltesProgramm.Text.Length > 3 Then
        ' Counts below 1 are raised to 1 only while a program is selected, that is, while its
        ' label is longer than three characters.
        If CInt(tb.Text) < 1 Then
          tb.Text = CStr(1)
        End If
        If tb Is tbx_SpannplatzRichtungAnzahlDerVersaetze Then
          ' The offset boxes are shown only when there is more than one position in that
          ' direction.
          tbx_SpannplatzRichtungOffset.Visible = CInt(tb.Text) > 1
        ElseIf tb Is tbx_ReihenRichtungAnzahlDerVersaetze Then
          tbx_ReihenRichtungOffset.Visible = CInt(tb.Text) > 1
        End If
      End If
      ' Creates an empty two-dimensional array, so the Length > 0 guard above stays false until
      ' the run variables are filled again.
      LaufvariablenPalettenlauf = New String(-1, -1) {}
      If APPSetting.APP_Open = True Then
        tbx_AnzahlDerTeile.Text = PartsCount()
        tbx_AktuellerLauf.Text = 1
        APPSetting.SpannplatzRichtungAnzahlDerVersaetze = CInt(tbx_SpannplatzRichtungAnzahlDerVersaetze.Text)
        APPSetting.ReihenRichtungAnzahlDerVersaetze = CInt(tbx_ReihenRichtungAnzahlDerVersaetze.Text)
        ' The clamping-place count is stored as ColumnCount and the row count as RowCount; only
        ' the row box always takes focus, since the clamping box skips it while barcode start is
        ' active.
        If tb Is tbx_SpannplatzRichtungAnzahlDerVersaetze Then
          paramName = CStr("ColumnCount")
          If APPSetting.StartMitBarCodeActiv = False Then
            tb.Focus()
          End If
        ElseIf tb Is tbx_ReihenRichtungAnzahlDerVersaetze Then
          paramName = CStr("RowCount")
          tb.Focus()
        End If
        Dim forTmp As String = Path.Combine(APPSetting.FolderAlleUserEinstellungen, "ForTestReleasedList.ini")
        With dgvFictureAssignment
          ' A visible grid or an active multi-pallet causes a full rebuild: Rows come from the
          ' clamping-place count and Cols from the row count. The grid is hidden during the
          ' rebuild.
          If .Visible Or MultiPallet.Use Then
            .Visible = False
            Dim Rows = Integer.Parse(tbx_SpannplatzRichtungAnzahlDerVersaetze.Text)
            Dim Cols = Integer.Parse(tbx_ReihenRichtungAnzahlDerVersaetze.Text)
            CreateFictureAssignmentDGV(Rows, Cols)
            ' The old release list is deleted because its place numbers belong to the previous
            ' grid size.
            If Exists(forTmp) Then Delete(forTmp)
            SetSettings("New")
            SizeRowsColsFictureAssignment()
            .Visible = True
          Else
            ' Otherwise only the changed count is written to the Settings section, and only when
            ' the ini file already exists.
            If File.Exists(forTmp) Then
              IniWrite("Settings", paramName, tb.Text, forTmp)
            End If
          End If
        End With
      End If
    Catch ex As Exception
      WriteError(ex.StackTrace, True, False)
    End Try
  End Sub

  ''' <summary>
  ''' Non-numeric offsets become 1, which reruns this handler. Valid text is passed to
  ''' TextDurchsuchen and the box is focused again.
  ''' </summary>
  Private Sub Tbx_SpannplatzRichtungOffset_TextChanged(sender As Object, e As EventArgs) Handles tbx_SpannplatzRichtungOffset.TextChanged
    Try
      Dim tbSender As TextBox = DirectCast(sender, TextBox)
      Dim dval As Double
      If Not Double.TryParse(tbSender.Text, dval) Then
        tbSender.Text = CStr(1)
      Else
        TextDurchsuchen(tbSender)
        tbSender.Focus()
      End If
    Catch ex As Exception
      WriteError(ex.StackTrace, True, False)
    End Try
  End Sub

End Class
