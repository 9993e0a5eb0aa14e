Imports System.IO
Imports System.Runtime.InteropServices
Imports Newtonsoft.Json
Imports System.ComponentModel

Imports System.Security
Imports System.Security.Permissions

Imports CsUpdater
Imports System.Drawing.Imaging
Imports Microsoft.Win32
Imports PCDLRN
Imports PCDOIAddOn_OnStartOfOperatorInterface

Partial Public Class FrmEinstellungen
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Asks the user for a part program and writes the chosen path into the given label, returning
    ''' True only when the dialog ends with OK. On cancel or on an exception it returns False and
    ''' the label keeps its text, so callers can use the result to decide whether anything changed.
    ''' </summary>
    Private Function SetDefaultPartProgram(ByRef MyCurAdress As Label) As Boolean
        Try
            Using FileDialog As New OpenFileDialog()
                FileDialog.Filter = Lng.SpeichernLadenMenu(3) & " (*.prg)|*.PRG|" & Lng.SpeichernLadenMenu(9) & "|*.*"
                Select Case MyCurAdress.Text
                    ' A label showing the placeholder "..." or nothing holds no usable path, so
                    ' the dialog opens in APPAdresse with no preselected file; any other text is
                    ' taken as a full path and its folder and name are preselected.
                    Case Is = "...", ""
                        FileDialog.InitialDirectory = APPAdresse
                        FileDialog.FileName = Nothing
                    Case Else
                        FileDialog.InitialDirectory = IO.Path.GetDirectoryName(MyCurAdress.Text)
                        FileDialog.FileName = MyCurAdress.Text
                End Select
                FileDialog.Multiselect = False
                ' The settings form is hidden while the file dialog is open and shown again right
                ' after it returns, whatever the result; an exception before the Show call would
                ' leave the form hidden.
                Me.Hide()
                Dim Result As DialogResult = FileDialog.ShowDialog()
                MyBase.Show()
                Select Case Result
                    Case DialogResult.OK
                        MyCurAdress.Text = FileDialog.FileName
                        Return True
                    Case Else
                        MyCurAdress.Text = MyCurAdress.Text
                End Select
            End Using
        Catch ex As Exception
            ' Every handler in this form follows the same pattern: catch everything, pass the
            ' stack trace to WriteError, and let the method fall through to its default result.
            WriteError(ex.StackTrace, True)
        End Try

        Return False
    End Function
    ''' <summary>
    ''' Normalises the start wait time when the box loses focus, so the stored text is always a
    ''' positive number. Val reads leading digits, so "12" stays 12, while "", "0" or "abc" give 0
    ''' and are replaced by 1.
    ''' </summary>
    Private Sub TbxWaitTimeOnStartPCDMIS_LostFocus(sender As Object, e As EventArgs) Handles tbxWaitTimeOnStartPCDMIS.LostFocus
        Try
            With DirectCast(sender, TextBox)
                .Text = IIf(Val(.Text) > 0, Val(.Text), 1)
            End With
        Catch ex As Exception
            WriteError(ex.StackTrace, True)
        End Try
    End Sub
    ''' <summary>
    ''' Each hook checkbox enables or disables its own method grid, so a disabled hook's list stays
    ''' visible but cannot be edited. Click is raised by the user, not by setting Checked in code,
    ''' which is why SetAllAddOnsSettings sets each grid's Enabled itself.
    ''' </summary>
    Private Sub ChkUseAddOnBeforeProgramStart_Click(sender As Object, e As EventArgs) Handles chkUseAddOnBeforeProgramStart.Click
        Try
            dgvUseAddOnBeforeProgramStart.Enabled = chkUseAddOnBeforeProgramStart.Checked
        Catch ex As Exception
            WriteError(ex.StackTrace, True)
        End Try
    End Sub
    ''' <summary>
    ''' Same checkbox-to-grid pairing for the pallet-run settings file hook.
    ''' </summary>
    Private Sub ChkUseAddOnAfterCreatingFileForSettingsByPalletRun_Click(sender As Object, e As EventArgs) Handles chkUseAddOnAfterCreatingFileForSettingsByPalletRun.Click
        Try
            dgvUseAddOnAfterCreatingFileForSettingsByPalletRun.Enabled = chkUseAddOnAfterCreatingFileForSettingsByPalletRun.Checked
        Catch ex As Exception
            WriteError(ex.StackTrace, True)
        End Try
    End Sub
    Private Sub ChkUseAddOnBeforeProgramClose_Click(sender As Object, e As EventArgs) Handles chkUseAddOnBeforeProgramClose.Click
        Try
            dgvUseAddOnBeforeProgramClose.Enabled = chkUseAddOnBeforeProgramClose.Checked
        Catch ex As Exception
            WriteError(ex.StackTrace, True)
        End Try
    End Sub
    Private Sub ChkUseAddOnIfProgramClosed_Click(sender As Object, e As EventArgs) Handles chkUseAddOnIfProgramClosed.Click
        Try
            dgvUseAddOnIfProgramClosed.Enabled = chkUseAddOnIfProgramClosed.Checked
        Catch ex As Exception
            WriteError(ex.StackTrace, True)
        End Try
    End Sub
    Private Sub ChkUseAddOnAfterReceivedDataFromBarCodeReader_Click(sender As Object, e As EventArgs) Handles chkUseAddOnAfterReceivedDataFromBarCodeReader.Click
        Try
            dgvUseAddOnAfterReceivedDataFromBarCodeReader.Enabled = chkUseAddOnAfterReceivedDataFromBarCodeReader.Checked
        Catch ex As Exception
            WriteError(ex.StackTrace, True)
        End Try
    End Sub

    ''' <summary>
    ''' The barcode hook for the text box has its own checkbox and grid, separate from the general
    ''' barcode hook above.
    ''' </summary>
    Private Sub ChkUseAddOnAfterReceivedDataFromBarCodeReaderForTheTextBox_Click(sender As Object, e As EventArgs) Handles chkUseAddOnAfterReceivedDataFromBarCodeReaderForTheTextBox.Click
        Try
            dgvUseAddOnAfterReceivedDataFromBarCodeReaderForTheTextBox.Enabled = chkUseAddOnAfterReceivedDataFromBarCodeReaderForTheTextBox.Checked
        Catch ex As Exception
            WriteError(ex.StackTrace, True)
        End Try
    End Sub
    Private Sub ChkUseAddOnStartOfOperatorInterface_Click(sender As Object, e As EventArgs) Handles chkUseAddOnStartOfOperatorInterface.Click
        Try
            dgvUseAddOnStartOfOperatorInterface.Enabled = chkUseAddOnStartOfOperatorInterface.Checked
        Catch ex As Exception
            WriteError(ex.StackTrace, True)
        End Try
    End Sub
    Private Sub ChkUseAddOnAfterPartProgramWasOpen_Click(sender As Object, e As EventArgs) Handles chkUseAddOnAfterPartProgramWasOpen.Click
        Try
            dgvUseAddOnAfterPartProgramWasOpen.Enabled = chkUseAddOnAfterPartProgramWasOpen.Checked
        Catch ex As Exception
            WriteError(ex.StackTrace, True)
        End Try
    End Sub
    ''' <summary>
    ''' The picture-form hook's controls use a capitalised prefix, but the pairing works the same
    ''' way.
    ''' </summary>
    Private Sub ChkUseAddOnAfterClosingOfPictureForm_Click(sender As Object, e As EventArgs) Handles ChkUseAddOnAfterClosingOfPictureForm.Click
        Try
            DgvUseAddOnAfterClosingOfPictureForm.Enabled = ChkUseAddOnAfterClosingOfPictureForm.Checked
        Catch ex As Exception
            WriteError(ex.StackTrace, True)
        End Try
    End Sub
    ''' <summary>
    ''' On every tab switch this recolours labels through SetLabelColor, starting from the tab
    ''' control and its parent, and then, when the tab-page check matches, clears the selection in
    ''' every grid inside GrpUseAddOns so no row appears picked.
    ''' </summary>
    Private Sub RegisterKarten_SelectedIndexChanged(sender As Object, e As EventArgs) Handles tabsEinstellungen.SelectedIndexChanged
        Try
            Dim MyTabControl As TabControl = DirectCast(sender, TabControl)
            SetLabelColor(MyTabControl, MyTabControl.Parent, 0)

            If MyTabControl.SelectedTab Is TabAddOns Then
                For Each dgv As DataGridView In GrpUseAddOns.Controls.OfType(Of DataGridView)
                    dgv.ClearSelection()
                Next dgv
            End If

        Catch ex As Exception
            WriteError(ex.StackTrace, True)
        End Try
    End Sub

#Region "Context Menu"
    ''' <summary>
    ''' Runs the context-menu command picked on the grid stored in MyDGV by UseAddOns_MouseDown, and
    ''' so must only be reached through a menu built there. The item is identified by comparing its
    ''' text with the localised menu strings, since ToString on a menu item returns its Text.
    ''' </summary>
    Private Sub ContextMenuAddOnsDGVs_Click(sender As Object, e As EventArgs)
        Try
            Select Case sender.ToString
                Case Is = Lng.Einstellungen(85) ' neue Zeile einfügen
                    ' New rows go to the end, and the row header shows the 1-based position: with
                    ' two rows present, the added row becomes row 3 with header "3".
                    MyDGV.Rows.Add()
                    For Each row As DataGridViewRow In MyDGV.Rows
                        row.HeaderCell.Value = (row.Index + 1).ToString
                    Next row

                Case Is = Lng.Einstellungen(86) ' Zeile Löschen
                    ' SelectedRow was recorded from the hit test when the menu opened, so the row
                    ' deleted is the one right-clicked, not the current cell's row.
                    MyDGV.Rows.RemoveAt(SelectedRow)
                    For Each row As DataGridViewRow In MyDGV.Rows
                        row.HeaderCell.Value = (row.Index + 1).ToString
                    Next row

                Case Is = Lng.Einstellungen(87) 'Zelle Bearbeiten
                    ' Editing starts only when the current cell, captured in point when the menu
                    ' opened, is in the first column and the grid is not limited to programmatic
                    ' editing; ReadOnly is lifted first because the mouse-move handler may have
                    ' set it.
                    If point.X = 0 And MyDGV.EditMode <> DataGridViewEditMode.EditProgrammatically Then
                        MyDGV.ReadOnly = False
                        MyDGV.BeginEdit(True)
                    End If
            End Select
            ' The shared row index and grid reference are reset after every command, so a later
            ' click cannot act on a stale grid or row.
            SelectedRow = -1
            MyDGV = Nothing
        Catch ex As Exception
            WriteError(ex.StackTrace, True)
        End Try
    End Sub
    ''' <summary>
    ''' All add-on grids share this handler. Any mouse button first records the grid in MyDGV and
    ''' clears selection in the other grids; a right click on a cell then rebuilds the context menu
    ''' and opens it at the pointer.
    ''' </summary>
    Private Sub UseAddOns_MouseDown(sender As Object, e As MouseEventArgs) Handles dgvUseAddOnBeforeProgramStart.MouseDown,
        dgvUseAddOnBeforeProgramClose.MouseDown,
        dgvUseAddOnIfProgramClosed.MouseDown,
        dgvUseAddOnAfterReceivedDataFromBarCodeReader.MouseDown,
        dgvUseAddOnAfterReceivedDataFromBarCodeReaderForTheTextBox.MouseDown,
        dgvUseAddOnAfterCreatingFileForSettingsByPalletRun.MouseDown,
        dgvUseAddOnStartOfOperatorInterface.MouseDown,
        dgvUseAddOnAfterPartProgramWasOpen.MouseDown,
        DgvUseAddOnAfterClosingOfPictureForm.MouseDown
        Try
            Dim hti As DataGridView.HitTestInfo = Nothing
            Dim item As ToolStripMenuItem
            MyDGV = sender

            ClearDgvSelection(MyDGV)

            If e.Button = MouseButtons.Right Then
                ' The menu is rebuilt from scratch on each right click, since its items depend on
                ' the grid and on how many rows it has.
                taskmenu.Items.Clear()
                hti = MyDGV.HitTest(e.Location.X, e.Location.Y)

                ' Only clicks on a cell open the menu; clicks on headers or empty grid space show
                ' nothing.
                If hti.Type = DataGridViewHitTestType.Cell Then
                    MyDGV.ClearSelection()
                    ' Selecting the first cell of the clicked row marks which row the Insert,
                    ' Delete and Edit commands refer to.
                    MyDGV.Rows(hti.RowIndex).Cells(0).Selected = True

                    SelectedRow = hti.RowIndex

                    item = New ToolStripMenuItem(Lng.Einstellungen(85))
                    item.BackColor = Color.FromArgb(19, 46, 53)
                    item.ForeColor = Color.White
                    AddHandler item.Click, AddressOf ContextMenuAddOnsDGVs_Click
                    AddHandler item.MouseEnter, AddressOf Menu_MouseEnter
                    AddHandler item.MouseLeave, AddressOf Menu_MouseLeave
                    taskmenu.Items.Add(item)

                    ' Delete is offered only while the grid has more than one row, so the menu can
                    ' never remove the last row.
                    If MyDGV.Rows.Count > 1 Then
                        item = New ToolStripMenuItem(Lng.Einstellungen(86))
                        item.BackColor = Color.FromArgb(19, 46, 53)
                        item.ForeColor = Color.White
                        AddHandler item.Click, AddressOf ContextMenuAddOnsDGVs_Click
                        AddHandler item.MouseEnter, AddressOf Menu_MouseEnter
                        AddHandler item.MouseLeave, AddressOf Menu_MouseLeave
                        taskmenu.Items.Add(item)
                    End If

                    item = New ToolStripMenuItem(Lng.Einstellungen(87))
                    item.BackColor = Color.FromArgb(19, 46, 53)
                    item.ForeColor = Color.White
                    AddHandler item.Click, AddressOf ContextMenuAddOnsDGVs_Click
                    AddHandler item.MouseEnter, AddressOf Menu_MouseEnter
                    AddHandler item.MouseLeave, AddressOf Menu_MouseLeave
                    taskmenu.Items.Add(item)

                    ' The clicked cell is made current, and its column and row are kept in point
                    ' for the Edit command's first-column check.
                    MyDGV.CurrentCell = MyDGV.Rows(hti.RowIndex).Cells(hti.ColumnIndex)
                    point = MyDGV.CurrentCellAddress
                    taskmenu.Show(MyDGV, e.Location)

                End If
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True)
        End Try

    End Sub
    ''' <summary>
    ''' Clears the selection in every grid directly inside GrpUseAddOns except the one passed in, so
    ''' at most one add-on grid shows a selection at a time. Passing Nothing clears them all.
    ''' </summary>
    Private Sub ClearDgvSelection(ByVal dgv As DataGridView)
        Try
            For Each dgv_aktuell As DataGridView In GrpUseAddOns.Controls.OfType(Of DataGridView)
                If dgv_aktuell IsNot dgv Then
                    dgv_aktuell.ClearSelection()
                End If
            Next dgv_aktuell
        Catch ex As Exception
            WriteError(ex.StackTrace, True)
        End Try
    End Sub

    ''' <summary>
    ''' The menu item colours on hover go through AdjustColor, with white while the pointer is over
    ''' the item and black after it leaves.
    ''' </summary>
    Private Sub Menu_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs)
        DirectCast(sender, ToolStripMenuItem).ForeColor = AdjustColor(Color.White)
    End Sub

    Private Sub Menu_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        DirectCast(sender, ToolStripMenuItem).ForeColor = AdjustColor(Color.Black)
    End Sub
#End Region


    ''' <summary>
    ''' While the mouse moves over a grid cell, the grid becomes read-only if that cell holds text
    ''' and editable if it is empty, so empty rows can be filled in directly and filled rows need
    ''' the Edit command.
    ''' </summary>
    Private Sub UseAddOns_CellMouseMove(sender As Object, e As DataGridViewCellMouseEventArgs) Handles dgvUseAddOnBeforeProgramStart.CellMouseMove,
        dgvUseAddOnBeforeProgramClose.CellMouseMove,
        dgvUseAddOnIfProgramClosed.CellMouseMove,
        dgvUseAddOnAfterReceivedDataFromBarCodeReader.CellMouseMove,
        dgvUseAddOnAfterReceivedDataFromBarCodeReaderForTheTextBox.CellMouseMove,
        dgvUseAddOnAfterCreatingFileForSettingsByPalletRun.CellMouseMove,
        dgvUseAddOnStartOfOperatorInterface.CellMouseMove,
        dgvUseAddOnAfterPartProgramWasOpen.CellMouseMove,
        DgvUseAddOnAfterClosingOfPictureForm.CellMouseMove
        Try
            If e.ColumnIndex > -1 Then
                ' The grid is reached late-bound through sender; a cell with no value compares
                ' equal to String.Empty here, so new, unset rows count as empty and stay editable.
                sender.ReadOnly = Not sender.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = String.Empty
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True)
        End Try
    End Sub

    ''' <summary>
    ''' When a grid loses focus, the other grids' selections are cleared; the grid passed in is
    ''' excluded and keeps its own selection.
    ''' </summary>
    Private Sub UseAddOns_LostFocus(sender As Object, e As EventArgs) Handles dgvUseAddOnBeforeProgramStart.LostFocus,
        dgvUseAddOnBeforeProgramClose.LostFocus,
        dgvUseAddOnIfProgramClosed.LostFocus,
        dgvUseAddOnAfterReceivedDataFromBarCodeReader.LostFocus,
        dgvUseAddOnAfterReceivedDataFromBarCodeReaderForTheTextBox.LostFocus,
        dgvUseAddOnAfterCreatingFileForSettingsByPalletRun.LostFocus,
        dgvUseAddOnStartOfOperatorInterface.LostFocus,
        dgvUseAddOnAfterPartProgramWasOpen.LostFocus,
        DgvUseAddOnAfterClosingOfPictureForm.LostFocus
        Try
            Dim dgv As DataGridView = sender
            ClearDgvSelection(dgv)
        Catch ex As Exception
            WriteError(ex.StackTrace, True)
        End Try
    End Sub
    ''' <summary>
    ''' Does the same as the LostFocus handler for the Leave event; it has no Handles clause, so it
    ''' acts only on grids it is attached to elsewhere.
    ''' </summary>
    Private Sub DGVAddOn_Leave(sender As Object, e As EventArgs)
        Try
            Dim dgv As DataGridView = sender
            ClearDgvSelection(dgv)
        Catch ex As Exception
            WriteError(ex.StackTrace, True)
        End Try
    End Sub
    ''' <summary>
    ''' Fills one grid from a pipe-separated list of method names, one row per name, and enables the
    ''' grid according to the hook's Use flag. Empty entries are skipped, so "a||b" yields two rows
    ''' headed "1" and "2", and an empty or Nothing list yields an empty grid. Returns True on
    ''' success and False after a logged exception.
    ''' </summary>
    Private Function ShowAddOnsInsideOfDGV(dgv As DataGridView, AddOnsString As String, UseAddOn As Boolean)
        Try
            ' Layout is suspended while rows are cleared and added, and resumed at the end.
            dgv.SuspendLayout()

            ' Existing rows are removed first, so calling this again replaces the list rather than
            ' appending to it.
            dgv.Rows.Clear()
            dgv.BackgroundColor = Me.BackColor
            Dim TempArray() As String = Split(AddOnsString, "|")
            For i = 0 To TempArray.Length - 1
                If Not String.IsNullOrEmpty(TempArray(i)) Then
                    dgv.Rows.Add()
                    dgv.Rows(dgv.Rows.Count - 1).HeaderCell.Value = dgv.Rows.Count.ToString
                    dgv.Rows(dgv.Rows.Count - 1).Cells(0).Value = TempArray(i)
                End If
            Next
            ' The first column fills the grid's width, so long method names use all the space
            ' available.
            dgv.Columns(0).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            dgv.Enabled = UseAddOn
            dgv.ClearSelection()
            dgv.ResumeLayout()
            Return True
        Catch ex As Exception
            WriteError(ex.StackTrace, True)
        End Try

        Return False
    End Function
    ''' <summary>
    ''' Loads every add-on hook from APPSetting.UseAddOns into the dialog: first each checkbox from
    ''' its Use flag, then each grid from its ListOfUsedMethod together with the same flag. Each
    ''' checkbox, grid and setting must stay matched in both blocks, or a hook would show another
    ''' hook's methods or enabled state.
    ''' </summary>
    Private Function SetAllAddOnsSettings() As Boolean
        Try
            With APPSetting.UseAddOns
                chkUseAddOnStartOfOperatorInterface.Checked = .UseAddOnStartOfOperatorInterface.Use
                chkUseAddOnBeforeProgramStart.Checked = .UseAddOnBeforeProgramStart.Use
                chkUseAddOnBeforeProgramClose.Checked = .UseAddOnBeforeProgramClose.Use
                chkUseAddOnIfProgramClosed.Checked = .UseAddOnIfProgramClosed.Use
                chkUseAddOnAfterReceivedDataFromBarCodeReader.Checked = .UseAddOnAfterReceivedDataFromBarCodeReader.Use
                chkUseAddOnAfterReceivedDataFromBarCodeReaderForTheTextBox.Checked = .UseAddOnAfterReceivedDataFromBarCodeReaderForTextBox.Use
                chkUseAddOnAfterCreatingFileForSettingsByPalletRun.Checked = .UseAddOnAfterCreatingFileForSettingsByPalletRun.Use
                chkUseAddOnAfterPartProgramWasOpen.Checked = .UseAddOnAfterPartProgramWasOpen.Use
                ChkUseAddOnAfterClosingOfPictureForm.Checked = .UseAddOnAfterClosingOfPictureForm.Use

                ShowAddOnsInsideOfDGV(dgvUseAddOnStartOfOperatorInterface, .UseAddOnStartOfOperatorInterface.ListOfUsedMethod, .UseAddOnStartOfOperatorInterface.Use)
                ShowAddOnsInsideOfDGV(dgvUseAddOnBeforeProgramStart, .UseAddOnBeforeProgramStart.ListOfUsedMethod, .UseAddOnBeforeProgramStart.Use)
                ShowAddOnsInsideOfDGV(dgvUseAddOnBeforeProgramClose, .UseAddOnBeforeProgramClose.ListOfUsedMethod, .UseAddOnBeforeProgramClose.Use)
                ShowAddOnsInsideOfDGV(dgvUseAddOnIfProgramClosed, .UseAddOnIfProgramClosed.ListOfUsedMethod, .UseAddOnIfProgramClosed.Use)
                ShowAddOnsInsideOfDGV(dgvUseAddOnAfterReceivedDataFromBarCodeReader, .UseAddOnAfterReceivedDataFromBarCodeReader.ListOfUsedMethod, .UseAddOnAfterReceivedDataFromBarCodeReader.Use)
                ShowAddOnsInsideOfDGV(dgvUseAddOnAfterReceivedDataFromBarCodeReaderForTheTextBox, .UseAddOnAfterReceivedDataFromBarCodeReaderForTextBox.ListOfUsedMethod, .UseAddOnAfterReceivedDataFromBarCodeReaderForTextBox.Use)
                ShowAddOnsInsideOfDGV(dgvUseAddOnAfterCreatingFileForSettingsByPalletRun, .UseAddOnAfterCreatingFileForSettingsByPalletRun.ListOfUsedMethod, .UseAddOnAfterCreatingFileForSettingsByPalletRun.Use)
                ShowAddOnsInsideOfDGV(dgvUseAddOnAfterPartProgramWasOpen, .UseAddOnAfterPartProgramWasOpen.ListOfUsedMethod, .UseAddOnAfterPartProgramWasOpen.Use)
                ShowAddOnsInsideOfDGV(DgvUseAddOnAfterClosingOfPictureForm, .UseAddOnAfterClosingOfPictureForm.ListOfUsedMethod, .UseAddOnAfterClosingOfPictureForm.Use)
            End With
            Return True
        Catch ex As Exception
            WriteError(ex.StackTrace, True)
        End Try

        Return False
    End Function
    ''' <summary>
    ''' Lets the user choose the barcode start file and puts the path in TbBarcodeStartFile;
    ''' APPSetting itself is not changed here. The dialog opens in the folder of the current setting
    ''' with its file name preselected.
    ''' </summary>
    Private Sub ButSetFile_Click(sender As Object, e As EventArgs) Handles butSetFile.Click
        Try
            Using FileDialog As New OpenFileDialog()
                FileDialog.Filter = Lng.SpeichernLadenMenu(6) & " (*.*)|*.*|" & Lng.SpeichernLadenMenu(9) & "|*.*"
                FileDialog.InitialDirectory = IO.Path.GetDirectoryName(APPSetting.BarcodeFileForReading)
                FileDialog.FileName = IO.Path.GetFileName(APPSetting.BarcodeFileForReading)
                Select Case FileDialog.ShowDialog()
                    Case DialogResult.OK
                        TbBarcodeStartFile.Text = FileDialog.FileName
                End Select
            End Using
        Catch ex As Exception
            WriteError(ex.StackTrace, True)
        End Try
    End Sub

    ''' <summary>
    ''' Lets the user choose the external application, writing the chosen path to
    ''' TbAplicationFullName. The starting folder is taken from the saved application path only when
    ''' that path is set.
    ''' </summary>
    Private Sub ButApplikationPfadSetzen_Click(sender As Object, e As EventArgs) Handles butApplikationPfadSetzen.Click
        Try
            Using OpenFileDialog As New OpenFileDialog()
            If Not IsNothing(APPSetting.RunExternalApplication.AplicationFullName) Then OpenFileDialog.InitialDirectory = IO.Path.GetDirectoryName(APPSetting.RunExternalApplication.AplicationFullName)
            Select Case OpenFileDialog.ShowDialog
                Case DialogResult.OK
                    TbAplicationFullName.Text = OpenFileDialog.FileName
            End Select

            End Using
        Catch ex As Exception
            WriteError(ex.StackTrace, True)
        End Try
    End Sub

    ''' <summary>
    ''' Path box and browse button for the external application are usable only while running it is
    ''' enabled.
    ''' </summary>
    Private Sub ChkAplicationRun_Click(sender As Object, e As EventArgs) Handles chkAplicationRun.Click
        Try
            butApplikationPfadSetzen.Enabled = chkAplicationRun.Checked
            TbAplicationFullName.Enabled = chkAplicationRun.Checked
        Catch ex As Exception
            WriteError(ex.StackTrace, True)
        End Try
    End Sub

    ''' <summary>
    ''' The barcode-file options depend on reading from file being on. The last-status checkbox also
    ''' needs manual barcode start to be off, and the handler for that checkbox applies the same
    ''' rule, so the result is the same whichever of the two changes last.
    ''' </summary>
    Private Sub ChkReadBarcodeFromFile_CheckedChanged(sender As Object, e As EventArgs) Handles chkReadBarcodeFromFile.CheckedChanged
        Try
            Dim MyChk As CheckBox = DirectCast(sender, CheckBox)
            butSetFile.Enabled = MyChk.Checked
            TbBarcodeStartFile.Enabled = MyChk.Checked
            chkActivateLastStatus.Enabled = MyChk.Checked AndAlso Not chkStartBarcodeReadingByHand.Checked
            chkStartBarcodeReadingByHand.Enabled = MyChk.Checked
        Catch ex As Exception
            WriteError(ex.StackTrace, True)
        End Try
    End Sub
    ''' <summary>
    ''' Mirrors the rule in ChkReadBarcodeFromFile_CheckedChanged: last status can be chosen only
    ''' when reading from file and not starting by hand.
    ''' </summary>
    Private Sub ChkStartBarcodeReadingByHand_CheckedChanged(sender As Object, e As EventArgs) Handles chkStartBarcodeReadingByHand.CheckedChanged
        Dim MyChk As CheckBox = DirectCast(sender, CheckBox)
        chkActivateLastStatus.Enabled = chkReadBarcodeFromFile.Checked AndAlso Not MyChk.Checked
    End Sub

    ''' <summary>
    ''' Lets only digits, backspace and the dot through; every other key is marked handled and never
    ''' reaches the text box.
    ''' </summary>
    Private Sub TbxWarningLimit_KeyPress(sender As Object, e As KeyPressEventArgs)
        Select Case Asc(e.KeyChar)
            Case Asc("0") To Asc("9"), Asc(vbBack), Asc(".")
            Case Else
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Digits and backspace only, so the counter can hold only whole numbers.
    ''' </summary>
    Private Sub TbxShutDownCounter_KeyPress(sender As Object, e As KeyPressEventArgs)
        Select Case Asc(e.KeyChar)
            Case Asc("0") To Asc("9"), Asc(vbBack)
            Case Else
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Digits and backspace only; together with the LostFocus handler this keeps the wait time a
    ''' whole number of at least 1.
    ''' </summary>
    Private Sub TbxWaitTimeOnStartPCDMIS_KeyPress(sender As Object, e As KeyPressEventArgs)
        Select Case Asc(e.KeyChar)
            Case Asc("0") To Asc("9"), Asc(vbBack)
            Case Else
                e.Handled = True
        End Select
    End Sub

#Region "Tooltip"

    ''' <summary>
    ''' Tooltips are set when the pointer hovers, using localised text from Lng.Context or
    ''' Lng.Einstellungen.
    ''' </summary>
    Private Sub RbRegistry_MouseHover(sender As Object, e As EventArgs) Handles RbRegistry.MouseHover
        Dim Rb As RadioButton = DirectCast(sender, RadioButton)
        SettingsToolTip.SetToolTip(Rb, Lng.Context(25))
    End Sub
    Private Sub RbFile_MouseHover(sender As Object, e As EventArgs) Handles RbFile.MouseHover
        Dim Rb As RadioButton = DirectCast(sender, RadioButton)
        SettingsToolTip.SetToolTip(Rb, Lng.Context(26))
    End Sub
    Private Sub ChSettingsReadOnly_MouseHover(sender As Object, e As EventArgs) Handles ChSettingsReadOnly.MouseHover
        Dim Ch As CheckBox = DirectCast(sender, CheckBox)
        SettingsToolTip.SetToolTip(Ch, Lng.Context(27))
    End Sub
    Private Sub BtDefaultSettingsPath_MouseHover(sender As Object, e As EventArgs) Handles BtDefaultSettingsPath.MouseHover
        Dim Bt As Button = DirectCast(sender, Button)
        SettingsToolTip.SetToolTip(Bt, Lng.Context(28))
    End Sub
    ''' <summary>
    ''' The program labels and path boxes show their own text as a tooltip, so a long path cut off
    ''' in the control can still be read in full.
    ''' </summary>
    Private Sub Label_MouseHover(sender As Object, e As EventArgs) Handles lblStartProgrammNamePalettenlauf.MouseHover,
                                                                                lblStartProgrammNameEinfachlauf.MouseHover
        Dim MyLabel As Label = DirectCast(sender, Label)
        SettingsToolTip.SetToolTip(MyLabel, MyLabel.Text)
    End Sub
    Private Sub Tb_MouseHover(sender As Object, e As EventArgs) Handles TbEinstellungenpfad.MouseHover,
                                                                        TbAplicationFullName.MouseHover,
                                                                        TbBarcodeStartFile.MouseHover,
                                                                        TbTempOrdnerFuerMessablauf.MouseHover,
                                                                        TbListenpfad.MouseHover
        Dim myTb As TextBox = DirectCast(sender, TextBox)
        SettingsToolTip.SetToolTip(myTb, myTb.Text)

    End Sub
    Private Sub BtSetMeasRoutine_MouseHover(sender As Object, e As EventArgs) Handles butProgrammSetzenEinfachlauf.MouseHover, butProgrammSetzenPalettenlauf.MouseHover
        Dim myTb As Button = DirectCast(sender, Button)
        SettingsToolTip.SetToolTip(myTb, Lng.Einstellungen(81))
    End Sub
    Private Sub ChkZuletztVerwendeteVariablenwertFuerJedesProgrammVorschlagen_MouseHover(sender As Object, e As EventArgs) Handles chkZuletztVerwendeteVariablenwertFuerJedesProgrammVorschlagen.MouseHover
        Dim myTb As CheckBox = DirectCast(sender, CheckBox)
        SettingsToolTip.SetToolTip(myTb, Lng.Einstellungen(118))
    End Sub

#End Region

#Region "ToolTipform"
    ''' <summary>
    ''' Widens a combo box's drop-down list to the measured pixel width of its current text. Any
    ''' exception is ignored here and is not logged.
    ''' </summary>
    Private Sub Cbx_MouseHover(ByVal sender As Object, ByVal e As EventArgs)

        Try
            Dim maxlenght As Single = 0.0
            Dim myCbx As ComboBox = DirectCast(sender, ComboBox)
            Using myGraphic As Graphics = myCbx.CreateGraphics
                ' Math.Max against the starting value 0 keeps the width non-negative; the Single
                ' result is converted when it is assigned to DropDownWidth.
                maxlenght = Math.Max(maxlenght, CSng(myGraphic.MeasureString(myCbx.Text, myCbx.Font).Width))
            End Using
            myCbx.DropDownWidth = maxlenght
        Catch ex As Exception

        End Try

    End Sub
#End Region

End Class
