Imports Engine.Symbol
Imports Engine.PuntoCollection
Imports System.Threading
Imports System.IO
Imports System.Drawing.Printing
Imports PCDMIS_OI.PalletRun
Imports System.Drawing.Drawing2D
Imports PCDMIS_OI.MdlFunction
Imports System.Runtime.InteropServices
Imports System.Drawing
Imports System.Xml.Serialization
Imports Newtonsoft.Json
Imports Engine.PartProgram
Imports Engine.Types
Imports System.Reflection
Imports Engine

Partial Public Class FrmHaupt
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the startup sequence once the form exists. It copies files, checks the configured
    ''' folders, reads the user and machine, then restores the window's state, size and position
    ''' from APPSetting before sizing the grid images for the active tab.
    ''' </summary>
    Private Sub Starttimer_Tick(sender As Object, e As EventArgs) Handles TimerStarttimer.Tick
        Try
            ' TimerSetzen is called with False on the start timer before any other startup step
            ' runs.
            TimerSetzen(TimerStarttimer, False)

            CopyAllFiles()

            ' If the folder for the local program copy is missing, the user is told and the option
            ' is switched off in the settings, so later measurements do not depend on that folder.
            If APPSetting.MessungMitLokalerProgrammKopie = True Then
                If Not Directory.Exists(APPSetting.ProgrammDefaultPath) Then
                    InfoPathDoesntExist(APPSetting.ProgrammDefaultPath, Lng.Einstellungen(34))
                    APPSetting.MessungMitLokalerProgrammKopie = False
                End If
            End If

            ' The same check applies to a selectable settings folder. When that folder is missing,
            ' the option falls back to off.
            If APPSetting.APPEinstellungenPfadWaehlbar = True Then
                If Not Directory.Exists(APPSetting.FolderAlleEinstellungen) Then
                    InfoPathDoesntExist(APPSetting.FolderAlleEinstellungen, Lng.Einstellungen(32))
                    APPSetting.APPEinstellungenPfadWaehlbar = False
                End If
            End If

            UserUndRechnerLesen()

            tbx_AnzahlDerTeile.Text = PartsCount()

            TopMost = APPSetting.APPImmerVorne

            Me.Visible = True

            Dim Width As Integer
            Dim Height As Integer

            ' The stored state maps 0 to Normal, 1 to Minimized and 2 to Maximized. Any other
            ' value restores the window to Normal.
            Select Case APPSetting.APP_WindowState
                Case 0 'Restored
                    WindowState = FormWindowState.Normal
                Case 1 'Minimized
                    WindowState = FormWindowState.Minimized
                Case 2 'Maximized
                    WindowState = FormWindowState.Maximized
                Case Else
                    WindowState = FormWindowState.Normal
            End Select

            Refresh()

            If APPSetting.StartMitBarCodeActiv Then tbxBarkodeStart.Focus()

            ' MaxGroesse supplies the upper limits for the restored size. The same two values
            ' later bound the position check.
            Width = MaxGroesse("Breite")
            Height = MaxGroesse("Hoehe")

            ' The stored size is used only if it fits within those limits. For example, a stored
            ' width of 2500 with a limit of 1920 gives a width of 1920. It is not taken below the
            ' window's MinimumSize (a first start stores 500 x 300), which Mono does not enforce.
            If Width < APPSetting.APP_Width Then
                Me.Width = Width
            Else
                Me.Width = Math.Max(APPSetting.APP_Width, MinimumSize.Width)
            End If

            If Height < APPSetting.APP_Height Then
                Me.Height = Height
            Else
                Me.Height = Math.Max(APPSetting.APP_Height, MinimumSize.Height)
            End If

            ' A window stored as minimized is always placed at 0,0.
            Select Case APPSetting.APP_WindowState
                Case 1
                    APPSetting.APP_Left = 0
                    APPSetting.APP_Top = 0
                Case Else
                    'Prüft ob gesicherte Position im derzeitigen sichtbaren Bereich liegt
                    'Wenn nicht dann wird der Hauptbildschirm oben links als Position gewählt
                    If APPSetting.APP_Left < 0 - (Me.Width) + 55 Or APPSetting.APP_Left > Width Then
                        APPSetting.APP_Left = 0
                    End If
                    ' The top must lie between 0 and the height limit; otherwise it resets to 0,
                    ' so the title bar cannot end up off screen.
                    If APPSetting.APP_Top < 0 Or APPSetting.APP_Top > Height Then
                        APPSetting.APP_Top = 0
                    End If
            End Select

            Me.Left = APPSetting.APP_Left
            Me.Top = APPSetting.APP_Top

            APPSetting.APP_Open = True

            ' The tab is found by comparing its caption with the localized tab titles, so only
            ' those three tabs get their image size computed here.
            Select Case RegisterKarten.SelectedTab.Text
                Case Lng.Registerkarten(1)
                    BildGroesseBerechnen(dgvMessauftragEinzell)
                Case Lng.Registerkarten(2)
                    BildGroesseBerechnen(dgvMessauftragListen)
                Case Lng.Registerkarten(17)
                    BildGroesseBerechnen(dgvMessauftragListenPalettenlauf)
            End Select

            GridBreiteHoeheSetzen()

            Me.Show()

            WindowState = APPSetting.APP_WindowState

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Toggles one clamping place between free and blocked. It reads the current status, swaps the
    ''' cell picture, and saves the new status to the ini file, to SaveFixtureReleaseStatusToVal
    ''' and, in a multi-pallet run, to the selected pallet.
    ''' </summary>
    Private Function MarkUnMarkCell(Row As Integer, Col As Integer) As Boolean
        Dim ReleaseStatus As Boolean
        Dim CurPictureFile As String
        ' The method's own name serves as the message box caption.
        Dim rndName As String = New StackTrace().GetFrame(0).GetMethod().Name

        Try
            ' A True result means the place is currently released. The picture chosen below
            ' therefore shows the state after the toggle, which is then stored.
            ReleaseStatus = MyMeasurePlace(Row, Col)

            If ReleaseStatus = True Then
                CurPictureFile = "BlockedForMeasure"
            Else
                CurPictureFile = "FreeForMeasure"
            End If

            ReleaseStatus = Not ReleaseStatus

            SetPictureInFictureBox(Row, Col, CurPictureFile)
            ' The ini key is curPlace, which the call to MyMeasurePlace above is relied on to have
            ' set for this cell.
            IniWrite("ReleaseStatus", curPlace, ReleaseStatus, APPSetting.FolderAlleUserEinstellungen & "ForTestReleasedList.ini")

            SaveFixtureReleaseStatusToVal(curPlace, ReleaseStatus)

            'Für den MultiPalettenlauf
            'Für jede Platz nummer den Status ändern.
            If MultiPallet?.Use = True Then
                ' The pallet is taken from the current row of the multi-pallet grid, and the place
                ' is indexed from 0. For example, place 5 updates Place(4).
                MultiPallet.CurPallet = MultiPallet.Pallets(DgvMultiPallet.CurrentCell.RowIndex)
                If MultiPallet.CurPallet IsNot Nothing Then
                    MultiPallet.CurPallet.Place(curPlace - 1).Use = ReleaseStatus
                End If
            End If

            Return ReleaseStatus

        Catch exuna As UnauthorizedAccessException
            ' The error dialog is owned by a new TopMost form so it is not hidden behind this
            ' window when APPImmerVorne is set.
            Using frm_Msg = New Form With {
                .TopMost = True
            }
                MessageBox.Show(frm_Msg, exuna.Message, rndName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Using

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        ' This is reached only after a caught exception, so the caller then gets True whatever the
        ' stored status is.
        Return True
    End Function

    Private Sub RegisterKarten_KeyDown(sender As Object, e As KeyEventArgs) Handles RegisterKarten.KeyDown
        Try


            ' Range selection starts only on the pallet tab (Registerkarten(17)) with the fixture
            ' grid visible. Checking that Ctrl is not yet flagged ignores the key's auto-repeat
            ' and keeps a range already started.
            If RegisterKarten.SelectedTab.Text.Equals(Lng.Registerkarten(17)) And Not PressMultiselection.CTRLPresed And dgvFictureAssignment.Visible Then
                Select Case e.KeyCode

                    Case Keys.ControlKey
                        PressMultiselection.CTRLPresed = True
                        PressMultiselection.StartPos = -1
                        PressMultiselection.EndPos = -1

                End Select
            End If

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub RegisterKarten_KeyUp(sender As Object, e As KeyEventArgs) Handles RegisterKarten.KeyUp
        Try

            ' Releasing Ctrl ends range mode and drops any half-picked range, so a later plain
            ' click toggles a single place again.
            If RegisterKarten.SelectedTab.Text.Equals(Lng.Registerkarten(17)) And PressMultiselection.CTRLPresed And dgvFictureAssignment.Visible Then
                Select Case e.KeyCode

                    Case Keys.ControlKey
                        PressMultiselection.CTRLPresed = False
                        PressMultiselection.StartPos = -1
                        PressMultiselection.EndPos = -1

                End Select
            End If

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub DgvFictureAssignment_CellMouseMove(sender As Object, e As DataGridViewCellMouseEventArgs) Handles dgvFictureAssignment.CellMouseMove
        Try
            ' The place number under the mouse is shown in the window title only when
            ' ShowClampingNumber is False. Header cells, which have index -1, are ignored.
            If APPSetting.ShowClampingNumber = False Then 'show on top of the page
                Dim Hit As DataGridView.HitTestInfo = Nothing
                Dim Zelle As DataGridViewCell = Nothing
                Dim MyDgv As DataGridView = CType(sender, DataGridView)

                If e.RowIndex > -1 And e.ColumnIndex > -1 Then
                    MyDgv.SuspendLayout()
                    Dim myMessplatzNr = MyMeasurePlaceNumber(e.RowIndex, e.ColumnIndex).ToString
                    Me.Text = NewTitle("                    **********     " & myMessplatzNr & "     **********                    ")
                    MyDgv.ResumeLayout()
                End If
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub DgvFictureAssignment_CellMouseLeave(sender As Object, e As DataGridViewCellEventArgs) Handles dgvFictureAssignment.CellMouseLeave
        Try
            ' Leaving a cell clears ProgrammVerzeichnis and resets the title, which removes the
            ' number shown by CellMouseMove.
            If APPSetting.ShowClampingNumber = False Then
                Dim DGV As DataGridView = CType(sender, DataGridView)
                If e.RowIndex > -1 And e.ColumnIndex > -1 Then
                    DGV.SuspendLayout()
                    ProgrammVerzeichnis = ""
                    Text = NewTitle("")
                    DGV.ResumeLayout()
                End If
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Normalizes a numeric text box: every comma becomes a point and every minus sign is dropped.
    ''' For example, "-1,5" becomes "1.5", with the caret placed at the end.
    ''' </summary>
    Private Sub TextDurchsuchen(tb As TextBox)
        Try
            If tb.InvokeRequired Then
                tb.Invoke(Sub() TextDurchsuchen(tb))
                Exit Sub
            End If

            Dim A As String = ""
            Dim S As Integer = tb.Text.Length

            ' Mid counts from 1, so the loop runs from 1 to the text length inclusive.
            For i As Integer = 1 To S Step 1
                If Mid(tb.Text, i, 1) = "," Then
                    A = A & "."
                    Continue For
                End If
                If Mid(tb.Text, i, 1) = "-" Then
                    Continue For
                End If

                A = A & Mid(tb.Text, i, 1)
            Next
            tb.Text = A
            If tb.TextLength > 0 Then tb.SelectionStart = A.Length
            tb.Focus()
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub


    Private Sub DgvFictureAssignment_VisibleChanged(sender As Object, e As EventArgs) Handles dgvFictureAssignment.VisibleChanged
        ' The select-all and deselect-all pictures work only while the fixture grid is visible,
        ' because ChangeCheckedClampings acts on that grid.
        PbSelectAllPlaces.Enabled = dgvFictureAssignment.Visible
        PbDeselectAllPlaces.Enabled = dgvFictureAssignment.Visible
    End Sub

    Private Sub ChkAllPlaces_CheckedChanged(sender As Object, e As EventArgs) Handles ChkAllPlaces.CheckedChanged
        Dim chk As CheckBox = CType(sender, CheckBox)
        ChangeCheckedClampings(chk.Checked)
    End Sub

    Private Sub PbSelectAllPlaces_MouseDown(sender As Object, e As MouseEventArgs) Handles PbSelectAllPlaces.MouseDown

        ' The CheckedChanged handler is detached while the box is ticked. Otherwise
        ' ChangeCheckedClampings would run twice, once from the event and once from the explicit
        ' call. The explicit call also runs when the box was already ticked and no event would
        ' fire.
        If e.Button = MouseButtons.Left Then
            RemoveHandler ChkAllPlaces.CheckedChanged, AddressOf ChkAllPlaces_CheckedChanged
            ChkAllPlaces.Checked = True
            AddHandler ChkAllPlaces.CheckedChanged, AddressOf ChkAllPlaces_CheckedChanged
            ChangeCheckedClampings(True)
        End If
    End Sub

    Private Sub PbDeselectAllPlaces_MouseDown(sender As Object, e As MouseEventArgs) Handles PbDeselectAllPlaces.MouseDown

        ' This mirrors select-all with False: the handler is detached, so all places are blocked
        ' exactly once.
        If e.Button = MouseButtons.Left Then
            RemoveHandler ChkAllPlaces.CheckedChanged, AddressOf ChkAllPlaces_CheckedChanged
            ChkAllPlaces.Checked = False
            AddHandler ChkAllPlaces.CheckedChanged, AddressOf ChkAllPlaces_CheckedChanged
            ChangeCheckedClampings(False)
        End If
    End Sub

    ''' <summary>
    ''' Marks every place on the fixture grid as free (True) or blocked (False). It resets the
    ''' current run to 1, refreshes the part count and writes each place's status to the ini file
    ''' and to the current pallet.
    ''' </summary>
    Private Sub ChangeCheckedClampings(setChecked As Boolean)
        ' Place numbers run row by row from 1. With 3 columns, row 1 column 2 (both counted from
        ' 0) is place 1*3+2+1 = 6.
        Dim runNum As Integer = 1
        Dim rndName As String = New StackTrace().GetFrame(0).GetMethod().Name
        Try
            With dgvFictureAssignment
                If .RowCount > 0 Then
                    tbx_AktuellerLauf.Text = 1
                    tbx_AnzahlDerTeile.Text = PartsCount()

                    Dim forTestReleasedFile As String = IO.Path.Combine(APPSetting.FolderAlleUserEinstellungen, "ForTestReleasedList.ini")
                    ' The release list ini is created first if it does not exist, so the per-place
                    ' writes below go into a prepared file.
                    If Not File.Exists(forTestReleasedFile) Then
                        WriteForTestReleasedIni()
                    End If
                    Dim pictureKey As String = If(setChecked, "FreeForMeasure", "BlockedForMeasure")
                    .SuspendLayout()
                    For i As Integer = 0 To .RowCount - 1
                        For j As Integer = 0 To .ColumnCount - 1
                            SetPictureInFictureBox(i, j, pictureKey)
                            IniWrite("ReleaseStatus", runNum, setChecked, forTestReleasedFile)
                            ' The pallet's Place list is used only when it has entries. It is
                            ' indexed from 0, hence runNum - 1.
                            If MultiPallet?.Use AndAlso MultiPallet.CurPallet IsNot Nothing AndAlso MultiPallet.CurPallet.Place.Count > 0 Then
                                MultiPallet.CurPallet.Place(runNum - 1).Use = setChecked
                            End If
                            runNum += 1
                        Next
                    Next
                    ' With saving of place status enabled, the save check box is set to
                    ' Indeterminate after a bulk change.
                    If SavePlaceStatus Then ChSavePlaceStatus.CheckState = CheckState.Indeterminate
                    .ResumeLayout()
                End If
            End With
        Catch exuna As UnauthorizedAccessException
            Using frmMsg As New Form With {.TopMost = True}
                MessageBox.Show(frmMsg, exuna.Message, rndName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Using
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Handles clicks on the fixture grid. A Ctrl click picks the ends of a range and toggles every
    ''' place in it. Without Ctrl, a click outside the run's place range marks the cell NotEnabled,
    ''' a right click on the start place opens the approach menu, and a left click toggles one
    ''' place.
    ''' </summary>
    Private Sub DgvFictureAssignment_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles dgvFictureAssignment.CellMouseClick
        Try
            Dim DGV As DataGridView = CType(sender, DataGridView)
            Dim htinfo As DataGridView.HitTestInfo = Nothing


            DGV.SuspendLayout()
            ' e.Location is relative to the clicked cell, so the row header width and the widths
            ' of the earlier columns are added to get grid coordinates. For example, a header of
            ' 40, columns of 100 and X = 10 in column 2 give 10 + 40 + 200 = 250.
            Dim Xpos As Integer = e.Location.X + DGV.RowHeadersWidth
            Dim Ypos As Integer

            For i As Integer = 0 To e.ColumnIndex - 1
                Xpos = Xpos + DGV.Columns(i).Width
            Next

            Ypos = e.Location.Y + DGV.ColumnHeadersHeight
            For i As Integer = 0 To e.RowIndex - 1
                Ypos = Ypos + DGV.Rows(i).Height
            Next

            htinfo = DGV.HitTest(Xpos, Ypos)

            If htinfo.Type = DataGridViewHitTestType.Cell AndAlso e.RowIndex > -1 And e.ColumnIndex > -1 Then 'Objekt ist in jeder Zelle möglich >= 0 And -1
                Select Case PressMultiselection.CTRLPresed
                    Case True
                        Select Case True
                            ' The first Ctrl click only stores the start place. The second click
                            ' stores the end and applies the range.
                            Case PressMultiselection.StartPos = -1 And PressMultiselection.EndPos = -1
                                PressMultiselection.StartPos = MyMeasurePlaceNumber(e.RowIndex, e.ColumnIndex)

                            Case Not PressMultiselection.StartPos = -1
                                PressMultiselection.EndPos = MyMeasurePlaceNumber(e.RowIndex, e.ColumnIndex)

                                Dim Startnummer As Integer
                                Dim Endnummer As Integer

                                ' The ends are ordered so the loop always counts upward. For
                                ' example, a start of 7 and an end of 3 toggle places 3 to 7, five
                                ' places in all.
                                If PressMultiselection.StartPos > PressMultiselection.EndPos Then
                                    Startnummer = PressMultiselection.EndPos
                                    Endnummer = PressMultiselection.StartPos
                                Else
                                    Startnummer = PressMultiselection.StartPos
                                    Endnummer = PressMultiselection.EndPos
                                End If

                                ' Each place in the range is toggled, not set, so places already
                                ' blocked become free and the reverse.
                                For i As Integer = Startnummer To Endnummer
                                    With MeasurePlace(i)
                                        MarkUnMarkCell(.Row, .Col)
                                    End With
                                Next

                                ' Both ends are reset, so the next Ctrl click starts a new range
                                ' while Ctrl is still held.
                                PressMultiselection.StartPos = -1
                                PressMultiselection.EndPos = -1
                        End Select

                    Case False
                        MyMeasurePlace(e.RowIndex, e.ColumnIndex) 'Holt die akutelle Platznummer in curPlace
                        Dim MeasPlace As Integer = curPlace
                        Dim startPlace As Integer
                        Dim partCount As Integer
                        ' If either text box does not hold a whole number, the click is ignored.
                        If Int32.TryParse(tbx_AktuellerLauf.Text, startPlace) = False Then DGV.ResumeLayout() : Exit Sub
                        If Int32.TryParse(tbx_AnzahlDerTeile.Text, partCount) = False Then DGV.ResumeLayout() : Exit Sub
                        ' Valid places run from the start place to start + count - 1. With a start
                        ' of 1 and 12 parts, places 1 to 12 are accepted and place 13 gets the
                        ' NotEnabled picture.
                        If MeasPlace < startPlace Or MeasPlace > startPlace + partCount - 1 Then
                            If Debugger.IsAttached Then Debugger.Break()
                            SetPictureInFictureBox(e.RowIndex, e.ColumnIndex, "NotEnabled")
                        Else
                            Select Case e.Button
                                Case MouseButtons.Right
                                    'Hier kommt jetzt das Kontext-Menü an Zuge
                                    taskmenu.Items.Clear()
                                    DGV.ClearSelection()
                                    Dim MenuItem As New ToolStripMenuItem()
                                    Dim AusgewaehlteSpalte As Integer
                                    Dim AusgewaehlteZeile As Integer
                                    'Wird auf Platz 1 nach Fest- oder Einrammelpunkt Klick aufgerufuen.
                                    If MyMeasurePlaceNumber(htinfo.RowIndex, htinfo.ColumnIndex) = APPSetting.StartPlatz Then
                                        If String.IsNullOrEmpty(cbx_ListeDerExtAusrichtungen.Text) Then
                                            'Wenn Vorgang für Platz 1 nicht durchgeführt wurde.
                                            If LearnHitsManualyOnFirstPlace = False Then
                                                MenuItem = New ToolStripMenuItem(Lng.Menu(45))
                                                AddHandler MenuItem.Click, AddressOf ContextPalletRun_Click
                                                taskmenu.Items.Add(MenuItem)
                                                taskmenu.Items(taskmenu.Items.Count - 1).ForeColor = Color.FromArgb(76, 157, 47)
                                                taskmenu.Items(taskmenu.Items.Count - 1).Font = New Font("Open Sans", 30, FontStyle.Bold)
                                            Else
                                                MenuItem = New ToolStripMenuItem(Lng.Menu(46))
                                                AddHandler MenuItem.Click, AddressOf ContextPalletRun_Click
                                                taskmenu.Items.Add(MenuItem)
                                                taskmenu.Items(taskmenu.Items.Count - 1).ForeColor = Color.FromArgb(224, 0, 37)
                                                taskmenu.Items(taskmenu.Items.Count - 1).Font = New Font("Open Sans", 30, FontStyle.Bold)
                                            End If
                                        End If
                                        ' The menu position is built from the widths of the
                                        ' earlier columns and the heights of the earlier rows,
                                        ' plus the click offset within the cell.
                                        AusgewaehlteSpalte = 0
                                        For i As Integer = 0 To htinfo.ColumnIndex - 1
                                            AusgewaehlteSpalte = AusgewaehlteSpalte + DGV.Columns(i).Width
                                        Next
                                        AusgewaehlteSpalte += e.Location.X
                                        AusgewaehlteZeile = 0
                                        For i As Integer = 0 To htinfo.RowIndex - 1
                                            AusgewaehlteZeile = AusgewaehlteZeile + DGV.Rows(i).Height
                                        Next
                                        AusgewaehlteZeile += e.Location.Y
                                        taskmenu.Show(DGV, AusgewaehlteSpalte, AusgewaehlteZeile)
                                    End If

                                Case MouseButtons.Left
                                    If PressMultiselection.CTRLPresed = False Then MarkUnMarkCell(e.RowIndex, e.ColumnIndex)

                                Case Else

                            End Select
                        End If
                End Select

                ' When clamp numbers are shown, the number is drawn again in the clicked cell
                ' after its picture may have changed.
                If APPSetting.ShowClampingNumber Then WriteClampNum(DGV, e.RowIndex, e.ColumnIndex, False, Nothing)
            End If
            DGV.ResumeLayout()
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the approach mode for the first place from the menu entry that was clicked. A
    ''' ToolStripMenuItem's ToString returns its text, which is compared with the localized entries.
    ''' </summary>
    Private Sub ContextPalletRun_Click(sender As Object, e As EventArgs)
        Try
            Dim senderType As String = sender.GetType().ToString()

            Select Case sender.ToString
                Case Lng.Menu(45) 'Einrammelpunkt manuell anfahren.
                    ' Switching to manual also resets the start offsets in X, Y and Z to 0.
                    LearnHitsManualyOnFirstPlace = True
                    tbx_StartOffsetX.Text = 0
                    tbx_StartOffsetY.Text = 0
                    tbx_StartOffsetZ.Text = 0
                Case Lng.Menu(46) 'Einrammelpunkt auto anfahren.
                    LearnHitsManualyOnFirstPlace = False
            End Select


        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the window title from the run type, the loaded list and the visible view. An empty
    ''' list name always gives the bare title from NewTitle("").
    ''' </summary>
    Public Sub SchowTitle()
        Try
            ' The admin status is read again on every title update.
            AppAsAdmin = IsAdmin()
            Dim BlankString As String = "          "
            Select Case APPSetting.Lauftyp
                ' In a Visual Basic Select Case on a string, Nothing also matches an empty string,
                ' so an unset or empty run type gives the bare title.
                Case Nothing
                    Text = NewTitle("")

                Case "Einfachlauf", "Mehrfachlauf"
                    ' A known program folder takes priority in the title. Only without one is the
                    ' loaded list name shown, after the Menu(42) label.
                    If ProgrammVerzeichnis = "" Then

                        Select Case APPSetting.Lauftyp
                            Case "Einfachlauf"
                                If APPSetting.GeladeneListe.Einzellauf = "" Then Text = NewTitle("") : Exit Sub
                                Text = NewTitle(BlankString & Lng.Menu(42) & ": " & APPSetting.GeladeneListe.Einzellauf)

                            Case "Mehrfachlauf"
                                Select Case True
                                    Case rbt_AnsichtListe.Checked
                                        ' In the list view of a multiple run, a single row shows
                                        ' ProgrammVerzeichnis instead of the order name.
                                        Select Case dgvMessauftragMehrfachlauf.Rows.Count
                                            Case 1
                                                Text = NewTitle(BlankString & ProgrammVerzeichnis)

                                            Case Else
                                                If APPSetting.GeladeneListe.Mehrfachlauf.Messauftrag = "" Then Text = NewTitle("") : Exit Sub
                                                Text = NewTitle(BlankString & Lng.Menu(42) & ": " & APPSetting.GeladeneListe.Mehrfachlauf.Messauftrag)
                                        End Select


                                    Case rbt_AnsichtListen.Checked
                                        If APPSetting.GeladeneListe.Mehrfachlauf.Liste = "" Then Text = NewTitle("") : Exit Sub
                                        Text = NewTitle(BlankString & Lng.Menu(42) & ": " & APPSetting.GeladeneListe.Mehrfachlauf.Liste)
                                End Select

                        End Select


                    Else
                        Text = NewTitle(BlankString & ProgrammVerzeichnis)
                    End If

                Case "Palettenlauf"
                    Select Case APPSetting.AktuellerLaufPalette
                        ' Pallet run numbers -1 and 0 show only the program folder.
                        Case -1, 0
                            Text = NewTitle(BlankString & ProgrammVerzeichnis)

                        Case Else

                            ' The first true case wins: the listing view, then multi-pallet, then
                            ' a visible list grid. Otherwise the title shows the folder followed
                            ' by the current pallet run number.
                            Select Case True
                                Case rbtAuflistungPalettenlauf.Checked
                                    If APPSetting.GeladeneListe.Palettenlauf = "" Then Text = NewTitle("") : Exit Sub
                                    Text = NewTitle(BlankString & Lng.Menu(42) & ": " & APPSetting.GeladeneListe.Palettenlauf)

                                Case RbMultiPallet.Checked
                                    Text = NewTitle("")

                                Case dgvMessauftragListenPalettenlauf.Visible
                                    Text = NewTitle(ProgrammVerzeichnis)

                                Case Else
                                    If APPSetting.GeladeneListe.Palettenlauf = "" Then Text = NewTitle("") : Exit Sub
                                    Text = NewTitle(BlankString & ProgrammVerzeichnis & BlankString & APPSetting.AktuellerLaufPalette)
                            End Select
                    End Select
            End Select

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

End Class
