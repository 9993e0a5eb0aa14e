' Handles the interactive controls of the settings dialog: checkboxes that enable their dependent
' labels, buttons and add-on grids, color pickers for the measured-state indicators, a file picker
' for the part program started after scanning, and editing of the add-on lists. The add-on grids
' share one right-click path: UseAddOns_MouseDown records the grid, row and cell in form-level
' state (MyDGV, SelectedRow, point) and builds taskmenu, and ContextMenuAddOnsDGVs_Click reads
' that state and then resets it, so a menu click relies on the mouse-down having run first.
' ShowAddOnsInsideOfDGV fills a grid from a pipe-separated string. Most handlers catch exceptions
' and pass the stack trace to WriteError.
Imports System.IO

Partial Public Class FrmEinstellungen
    Inherits System.Windows.Forms.Form


#Region "Eigenschaften"

#End Region

#Region "Designercode"
#End Region

    ''' <summary>
    ''' Opens the process-list setup form with Show, which is non-modal, so this settings form stays
    ''' usable while it is open.
    ''' </summary>
    Private Sub ButProzessliste_Click(sender As Object, e As EventArgs) Handles butProzessliste.Click
        Try
            FrmListeDerProzesseEinrichten.Show()
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub ChkUseSplittPattern_CheckedChanged(sender As Object, e As EventArgs) Handles ChkUseSplittPattern.CheckedChanged
        ' The button for defining the split pattern is usable only while split patterns are
        ' switched on.
        Me.butTrennmusterDefinieren.Enabled = Me.ChkUseSplittPattern.Checked
    End Sub

    Private Sub ButTrennmusterDefinieren_Click(sender As Object, e As EventArgs) Handles butTrennmusterDefinieren.Click
        Try
            FrmSplitMuster.Show()
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Preloads the dialog with the stored color for this indicator, and AnyColor False plus
    ''' SolidColorOnly True limit it to solid colors. The dialog result is not checked, and this
    ''' handler applies the color only to the panel's BackColor; APPSetting is not updated here.
    ''' </summary>
    Private Sub Anz_AbgeschlossenEinzell_Click(sender As Object, e As EventArgs) Handles anz_AbgeschlossenEinzell.Click
        Try
            With ColorDialog
                .Color = APPSetting.FarbeGemessen_IOEinzell
                .AnyColor = False
                .SolidColorOnly = True
            End With
            Call Me.ColorDialog.ShowDialog()
            Me.anz_AbgeschlossenEinzell.BackColor = ColorDialog.Color
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern as the single-part indicator above, preloaded with the stored
    ''' critical-measurements color.
    ''' </summary>
    Private Sub Anz_AbgeschlossenMasseCritEinzel_Click(sender As Object, e As EventArgs) Handles anz_AbgeschlossenMasseCritEinzel.Click
        Try
            With ColorDialog
                .Color = APPSetting.FarbeGemessen_CritEinzel
                .AnyColor = False
                .SolidColorOnly = True
            End With
            Call Me.ColorDialog.ShowDialog()
            Me.anz_AbgeschlossenMasseCritEinzel.BackColor = ColorDialog.Color
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern again, preloaded with the stored color for the single-part out-of-tolerance
    ''' state.
    ''' </summary>
    Private Sub Anz_AbgeschlossenMasseOOTEinzell_Click(sender As Object, e As EventArgs) Handles anz_AbgeschlossenMasseOOTEinzell.Click
        Try
            With ColorDialog
                .Color = APPSetting.FarbeGemessen_NIOEinzell
                .AnyColor = False
                .SolidColorOnly = True
            End With
            Call Me.ColorDialog.ShowDialog()
            Me.anz_AbgeschlossenMasseOOTEinzell.BackColor = ColorDialog.Color
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub ChkMehrfachlauf_CheckedChanged(sender As Object, e As EventArgs) Handles chkMehrfachlauf.CheckedChanged
        Try
            ' Both repeat-mode radio buttons are available only while multiple runs are enabled.
            Me.rbtImmer.Enabled = chkMehrfachlauf.Checked
            Me.rbtNurEinmal.Enabled = chkMehrfachlauf.Checked
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try

    End Sub

    Private Sub ChkNachEinscannenImmerEinProgrammStarten_Click(sender As Object, e As EventArgs) Handles chkNachEinscannenImmerEinProgrammStartenEinfachlauf.Click
        Try
            ' One click enables or disables the program label and its button together and writes
            ' the choice to APPSetting immediately.
            Me.lblStartProgrammNameEinfachlauf.Enabled = Me.chkNachEinscannenImmerEinProgrammStartenEinfachlauf.Checked
            Me.butProgrammSetzenEinfachlauf.Enabled = Me.chkNachEinscannenImmerEinProgrammStartenEinfachlauf.Checked
            APPSetting.NachEinscannenImmerEinProgrammStartenEinfachlauf = Me.chkNachEinscannenImmerEinProgrammStartenEinfachlauf.Checked
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Besides its own checkbox, this also runs when ChbEnableMultiPallet is clicked. It always
    ''' reads the pallet-run start checkbox, so that other click only reapplies the pallet-run
    ''' checkbox's current state.
    ''' </summary>
    Private Sub ChkNachEinscannenImmerEinProgrammStartenPalettenlauf_Click(sender As Object, e As EventArgs) Handles chkNachEinscannenImmerEinProgrammStartenPalettenlauf.Click, ChbEnableMultiPallet.Click
        Try
            Me.lblStartProgrammNamePalettenlauf.Enabled = Me.chkNachEinscannenImmerEinProgrammStartenPalettenlauf.Checked
            Me.butProgrammSetzenPalettenlauf.Enabled = Me.chkNachEinscannenImmerEinProgrammStartenPalettenlauf.Checked
            APPSetting.NachEinscannenImmerEinProgrammStartenPalettenlauf = Me.chkNachEinscannenImmerEinProgrammStartenPalettenlauf.Checked
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub ButProgrammSetzenPalettenlauf_Click(sender As Object, e As EventArgs) Handles butProgrammSetzenPalettenlauf.Click
        Try
            ' If no program is chosen because the dialog was cancelled or failed, the option is
            ' switched off in the UI and in APPSetting, so it cannot stay enabled with no program
            ' to start. The label keeps its previous text.
            If Not SetDefaultPartProgram(Me.lblStartProgrammNamePalettenlauf) Then
                Me.chkNachEinscannenImmerEinProgrammStartenPalettenlauf.Checked = False
                Me.lblStartProgrammNamePalettenlauf.Enabled = False
                Me.butProgrammSetzenPalettenlauf.Enabled = False
                APPSetting.NachEinscannenImmerEinProgrammStartenPalettenlauf = False
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub ButProgrammSetzenEinfachlauf_Click(sender As Object, e As EventArgs) Handles butProgrammSetzenEinfachlauf.Click
        Try
            ' Same fallback as the pallet-run button, applied to the single-run controls and
            ' setting.
            If Not SetDefaultPartProgram(Me.lblStartProgrammNameEinfachlauf) Then
                Me.chkNachEinscannenImmerEinProgrammStartenEinfachlauf.Checked = False
                Me.lblStartProgrammNameEinfachlauf.Enabled = False
                Me.butProgrammSetzenEinfachlauf.Enabled = False
                APPSetting.NachEinscannenImmerEinProgrammStartenEinfachlauf = False
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when the user confirms a file, after writing its full path into the label.
    ''' The label's text therefore serves both as the stored path and as the dialog's starting
    ''' point.
    ''' </summary>
    Private Function SetDefaultPartProgram(ByRef MyCurAdress As Label) As Boolean
        Try
            Dim result As DialogResult
            Using ofdialog = New OpenFileDialog

                ofdialog.Filter = Lng.SpeichernLadenMenu(3) & " (*.prg)|*.PRG|" & Lng.SpeichernLadenMenu(9) & "|*.*"

                ' "..." or an empty text means no program has been set yet, so the dialog starts
                ' in APPAdresse with nothing preselected. Otherwise a label reading
                ' Progs\Part1.prg opens the dialog in Progs with Part1.prg preselected.
                Select Case MyCurAdress.Text
                    Case Is = "...", ""
                        ofdialog.InitialDirectory = APPAdresse
                        ofdialog.FileName = Nothing
                    Case Else
                        ofdialog.InitialDirectory = Path.GetDirectoryName(MyCurAdress.Text)
                        'Setze den Dateinamen, auf den letzten geladenen zustand
                        ofdialog.FileName = MyCurAdress.Text
                End Select

                ofdialog.Multiselect = False
                ' The settings form is hidden while the file dialog is open and is shown again
                ' afterwards, whatever the result.
                Me.Hide()
                result = ofdialog.ShowDialog
                MyBase.Show()

                If result = DialogResult.OK Then
                    MyCurAdress.Text = ofdialog.FileName
                    Return True
                Else
                    MyCurAdress.Text = MyCurAdress.Text
                End If

            End Using
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        ' Reached on cancel and after a logged exception, so the caller treats both as no program
        ' chosen.
        Return False
    End Function

    Private Sub TbxWaitTimeOnStartPCDMIS_LostFocus(sender As Object, e As EventArgs) Handles tbxWaitTimeOnStartPCDMIS.LostFocus
        Try
            With CType(sender, TextBox)
                ' Val reads the leading number of the text, and any value not above zero becomes
                ' 1. For example, "2.5s" becomes 2.5, while "abc" and "-3" both become 1, so the
                ' field always ends up holding a positive wait time.
                .Text = IIf(Val(.Text) > 0, Val(.Text), 1)
            End With
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub ChkUseAddOnBeforeProgramStart_Click(sender As Object, e As EventArgs) Handles chkUseAddOnBeforeProgramStart.Click
        Try
            ' Each add-on checkbox enables only its own grid. Disabling a grid leaves its rows in
            ' place.
            Me.dgvUseAddOnBeforeProgramStart.Enabled = Me.chkUseAddOnBeforeProgramStart.Checked
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub ChkUseAddOnAfterCreatingFileForSettingsByPalletRun_Click(sender As Object, e As EventArgs) Handles chkUseAddOnAfterCreatingFileForSettingsByPalletRun.Click
        Try
            Me.dgvUseAddOnAfterCreatingFileForSettingsByPalletRun.Enabled = Me.chkUseAddOnAfterCreatingFileForSettingsByPalletRun.Checked
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub


    Private Sub ChkUseAddOnBeforeProgramClose_Click(sender As Object, e As EventArgs) Handles chkUseAddOnBeforeProgramClose.Click
        Try
            Me.dgvUseAddOnBeforeProgramClose.Enabled = Me.chkUseAddOnBeforeProgramClose.Checked
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub ChkUseAddOnIfProgramClosed_Click(sender As Object, e As EventArgs) Handles chkUseAddOnIfProgramClosed.Click
        Try
            Me.dgvUseAddOnIfProgramClosed.Enabled = Me.chkUseAddOnIfProgramClosed.Checked
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub ChkUseAddOnAfterReceivedDataFromBarCodeReader_Click(sender As Object, e As EventArgs) Handles chkUseAddOnAfterReceivedDataFromBarCodeReader.Click
        Try
            Me.dgvUseAddOnAfterReceivedDataFromBarCodeReader.Enabled = Me.chkUseAddOnAfterReceivedDataFromBarCodeReader.Checked
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub


    Private Sub ChkUseAddOnAfterReceivedDataFromBarCodeReaderForTheTextBox_Click(sender As Object, e As EventArgs) Handles chkUseAddOnAfterReceivedDataFromBarCodeReaderForTheTextBox.Click
        Try
            Me.dgvUseAddOnAfterReceivedDataFromBarCodeReaderForTheTextBox.Enabled = Me.chkUseAddOnAfterReceivedDataFromBarCodeReaderForTheTextBox.Checked
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub ChkUseAddOnStartOfOperatorInterface_Click(sender As Object, e As EventArgs) Handles chkUseAddOnStartOfOperatorInterface.Click
        Try
            Me.dgvUseAddOnStartOfOperatorInterface.Enabled = Me.chkUseAddOnStartOfOperatorInterface.Checked
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub


    Private Sub ChkUseAddOnAfterPartProgramWasOpen_Click(sender As Object, e As EventArgs) Handles chkUseAddOnAfterPartProgramWasOpen.Click
        Try
            Me.dgvUseAddOnAfterPartProgramWasOpen.Enabled = Me.chkUseAddOnAfterPartProgramWasOpen.Checked
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub ChkUseAddOnAfterClosingOfPictureForm_Click(sender As Object, e As EventArgs) Handles ChkUseAddOnAfterClosingOfPictureForm.Click
        Try
            Me.DgvUseAddOnAfterClosingOfPictureForm.Enabled = Me.ChkUseAddOnAfterClosingOfPictureForm.Checked
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub RegisterKarten_SelectedIndexChanged(sender As Object, e As EventArgs) Handles tabsEinstellungen.SelectedIndexChanged
        Try
            Dim MyTabControl As TabControl = DirectCast(sender, TabControl)
            ' SetLabelColor receives the tab control and its parent. If that parent is not a
            ' TableLayoutPanel, the cast throws and the error is logged.
            SetLabelColor(MyTabControl, CType(MyTabControl.Parent, TableLayoutPanel))
            ' When the add-ons tab is selected, every grid in GrpUseAddOns is cleared so none
            ' shows a leftover selection.
            If MyTabControl.SelectedTab Is Me.TabAddOns Then
                For Each dgvAddOn As DataGridView In Me.GrpUseAddOns.Controls.OfType(Of DataGridView)
                    dgvAddOn.ClearSelection()
                Next
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub


    ''' <summary>
    ''' The clicked item is identified by its text: ToolStripMenuItem.ToString returns the item's
    ''' Text, which is compared with the localized captions for add, remove and edit. The actions
    ''' use MyDGV, SelectedRow and point as set by UseAddOns_MouseDown.
    ''' </summary>
    Private Sub ContextMenuAddOnsDGVs_Click(sender As Object, e As EventArgs)
        Try
            Select Case sender.ToString
                Case Is = Lng.Einstellungen(85)
                    MyDGV.Rows.Add()
                    ' Every row is headed with its 1-based position, so the third row reads "3".
                    For Each row As DataGridViewRow In MyDGV.Rows
                        row.HeaderCell.Value = (row.Index + 1).ToString
                    Next
                Case Is = Lng.Einstellungen(86)
                    ' Removes the row that was right-clicked and renumbers the remaining headers.
                    ' For example, deleting row 2 of 3 relabels the old row 3 as "2".
                    MyDGV.Rows.RemoveAt(SelectedRow)
                    For Each row As DataGridViewRow In MyDGV.Rows
                        row.HeaderCell.Value = (row.Index + 1).ToString
                    Next
                Case Is = Lng.Einstellungen(87)
                    ' Editing starts only in column 0 and only when the grid allows editing that
                    ' is not purely programmatic. ReadOnly is cleared first because the cell
                    ' mouse-move handler makes the grid read-only over filled cells.
                    If point.X = 0 And MyDGV.EditMode <> DataGridViewEditMode.EditProgrammatically Then
                        MyDGV.ReadOnly = False
                        MyDGV.BeginEdit(True)
                    End If
            End Select
            ' The shared state is reset after every menu action, so a later click cannot act on a
            ' stale grid or row.
            SelectedRow = -1
            MyDGV = Nothing
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub UseAddOns_MouseDown(sender As Object, e As MouseEventArgs) Handles dgvUseAddOnStartOfOperatorInterface.MouseDown, dgvUseAddOnAfterReceivedDataFromBarCodeReader.MouseDown, dgvUseAddOnAfterPartProgramWasOpen.MouseDown, dgvUseAddOnAfterCreatingFileForSettingsByPalletRun.MouseDown, dgvUseAddOnAfterReceivedDataFromBarCodeReaderForTheTextBox.MouseDown,
                                                                                           dgvUseAddOnBeforeProgramStart.MouseDown, dgvUseAddOnIfProgramClosed.MouseDown, dgvUseAddOnBeforeProgramClose.MouseDown, DgvUseAddOnAfterClosingOfPictureForm.MouseDown
        Try
            ' Any mouse button makes this grid the active one and clears the selections in the
            ' other add-on grids.
            MyDGV = CType(sender, DataGridView)
            Call ClearDgvSelection(MyDGV)
            If e.Button = Windows.Forms.MouseButtons.Right Then
                taskmenu.Items.Clear()
                Dim HTI As DataGridView.HitTestInfo
                Dim DGV_AddOns As DataGridViewCell = Nothing
                Dim menuItem As System.Windows.Forms.ToolStripMenuItem
                HTI = MyDGV.HitTest(e.Location.X, e.Location.Y)
                ' The menu is rebuilt on each right-click over a cell. Clicks on headers or empty
                ' space show no menu.
                If HTI.Type = DataGridViewHitTestType.Cell Then
                    MyDGV.ClearSelection()
                    ' The first cell of the clicked row is highlighted, and the row index is kept
                    ' for the remove action.
                    MyDGV.Rows(HTI.RowIndex).Cells(0).Selected = True
                    SelectedRow = HTI.RowIndex

                    menuItem = New ToolStripMenuItem(Lng.Einstellungen(85)) With {
                        .BackColor = Color.FromArgb(19, 46, 53),
                        .ForeColor = Color.White
                    }
                    AddHandler menuItem.Click, AddressOf ContextMenuAddOnsDGVs_Click
                    AddHandler menuItem.MouseEnter, AddressOf Menu_MouseEnter
                    AddHandler menuItem.MouseLeave, AddressOf Menu_MouseLeave
                    taskmenu.Items.Add(menuItem)

                    ' The remove entry is offered only when the grid has more than one row.
                    If MyDGV.Rows.Count > 1 Then
                        menuItem = New ToolStripMenuItem(Lng.Einstellungen(86)) With {
                            .BackColor = Color.FromArgb(19, 46, 53),
                            .ForeColor = Color.White
                        }
                        AddHandler menuItem.Click, AddressOf ContextMenuAddOnsDGVs_Click
                        AddHandler menuItem.MouseEnter, AddressOf Menu_MouseEnter
                        AddHandler menuItem.MouseLeave, AddressOf Menu_MouseLeave
                        taskmenu.Items.Add(menuItem)
                    End If

                    menuItem = New ToolStripMenuItem(Lng.Einstellungen(87)) With {
                        .BackColor = Color.FromArgb(19, 46, 53),
                        .ForeColor = Color.White
                    }
                    AddHandler menuItem.Click, AddressOf ContextMenuAddOnsDGVs_Click
                    AddHandler menuItem.MouseEnter, AddressOf Menu_MouseEnter
                    AddHandler menuItem.MouseLeave, AddressOf Menu_MouseLeave
                    taskmenu.Items.Add(menuItem)
                    ' The clicked cell is made current; CurrentCellAddress.X is its column index.
                    MyDGV.CurrentCell = MyDGV.Rows(HTI.RowIndex).Cells(HTI.ColumnIndex)
                    ' point captures the clicked cell's column and row; the edit action checks its
                    ' column.
                    point = MyDGV.CurrentCellAddress
                    taskmenu.Show(MyDGV, e.Location)

                End If
            End If

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub ClearDgvSelection(dgv As DataGridView)
        Try
            For Each dgvAddOn As DataGridView In Me.GrpUseAddOns.Controls.OfType(Of DataGridView)
                If dgvAddOn IsNot dgv Then
                    dgvAddOn.ClearSelection()
                End If
            Next
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub Menu_MouseEnter(sender As Object, e As EventArgs)
        Dim menuItem As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        ' Hovering and leaving recolor the item's text through AdjustColor, using white and black
        ' as the base colors.
        menuItem.ForeColor = AdjustColor(Color.White, Nothing, Nothing)
    End Sub

    Private Sub Menu_MouseLeave(sender As Object, e As EventArgs)
        Dim menuItem As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        menuItem.ForeColor = AdjustColor(Color.Black, Nothing, Nothing)
    End Sub

    Private Sub UseAddOns_CellMouseMove(sender As Object, e As DataGridViewCellMouseEventArgs) Handles dgvUseAddOnStartOfOperatorInterface.CellMouseMove, dgvUseAddOnAfterReceivedDataFromBarCodeReader.CellMouseMove, dgvUseAddOnAfterPartProgramWasOpen.CellMouseMove, dgvUseAddOnAfterCreatingFileForSettingsByPalletRun.CellMouseMove, dgvUseAddOnAfterReceivedDataFromBarCodeReaderForTheTextBox.CellMouseMove,
                                                                                                  dgvUseAddOnBeforeProgramStart.CellMouseMove, dgvUseAddOnIfProgramClosed.CellMouseMove, dgvUseAddOnBeforeProgramClose.CellMouseMove, DgvUseAddOnAfterClosingOfPictureForm.CellMouseMove
        'Wird benötigt um zu verhindern das beim doppelklick in eine Zelle (Editieren) der Text auswählbar wird
        Try
            ' Header cells, which have index -1, are ignored. Over a cell holding text the whole
            ' grid becomes read-only, and over an empty or unset cell it becomes editable. For
            ' example, "abc" gives ReadOnly True, while "" or Nothing gives False, because VB
            ' treats Nothing as equal to "". sender is used late-bound here.
            If e.ColumnIndex > -1 AndAlso e.RowIndex > -1 Then
                sender.ReadOnly = Not sender.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = ""
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub UseAddOns_LostFocus(sender As Object, e As EventArgs) Handles dgvUseAddOnStartOfOperatorInterface.LostFocus, dgvUseAddOnAfterReceivedDataFromBarCodeReader.LostFocus, dgvUseAddOnAfterPartProgramWasOpen.LostFocus, dgvUseAddOnAfterCreatingFileForSettingsByPalletRun.LostFocus, DgvUseAddOnAfterClosingOfPictureForm.LostFocus,
                                                                                           dgvUseAddOnAfterReceivedDataFromBarCodeReaderForTheTextBox.LostFocus, dgvUseAddOnBeforeProgramStart.LostFocus, dgvUseAddOnIfProgramClosed.LostFocus, dgvUseAddOnBeforeProgramClose.LostFocus
        Try
            ' Losing focus clears the selections in the other add-on grids, not in this one.
            Dim MyDGV As DataGridView = CType(sender, DataGridView)
            Call ClearDgvSelection(MyDGV)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub
    ''' <summary>
    ''' Same effect as the LostFocus handler. It has no Handles clause, so it runs only where it is
    ''' attached with AddHandler.
    ''' </summary>
    Private Sub DGVAddOn_Leave(sender As Object, e As EventArgs)
        Try
            Dim MyDGV As DataGridView = CType(sender, DataGridView)
            Call ClearDgvSelection(MyDGV)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the grid from a pipe-separated add-on string, with one row per non-empty entry and
    ''' a header numbered by position. For example, "A||B|" gives row "A" headed 1 and row "B"
    ''' headed 2. Returns True on success and False after a logged exception.
    ''' </summary>
    Private Function ShowAddOnsInsideOfDGV(dgv As DataGridView, AddOnsString As String, UseAddOn As Boolean)
        Try
            dgv.SuspendLayout()
            dgv.Rows.Clear()
            'Lege die Hintergrundfarbe fest
            dgv.BackgroundColor = Me.BackColor
            Dim AddOns As String() = Split(AddOnsString, "|")       'Lege ein Array fest, dass die QualiAddOnes aufnehmen soll
            For AddOnsIndex = 0 To AddOns.Length - 1
                If String.IsNullOrEmpty(AddOns(AddOnsIndex)) Then
                    Continue For
                End If
                dgv.Rows.Add()                                        'Füge eine neue Zeile hinzu
                ' Header numbers come from the row count after each add, so skipped empty entries
                ' leave no gaps in the numbering.
                dgv.Rows(dgv.Rows.Count - 1).HeaderCell.Value = dgv.Rows.Count.ToString 'Die Kopfzeilen bekommen eine Nummerierung
                dgv.Rows(dgv.Rows.Count - 1).Cells(0).Value = AddOns(AddOnsIndex)
            Next
            ' Column 0 fills the grid's width, and the grid is enabled according to the UseAddOn
            ' flag passed in.
            dgv.Columns(0).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            dgv.Enabled = UseAddOn
            dgv.ClearSelection()
            dgv.ResumeLayout()
            Return True
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        Return False
    End Function

End Class
