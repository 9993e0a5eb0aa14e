Imports System.ComponentModel
Imports System.IO
Imports PCDMIS_OI.PalletRun
Imports PCDMIS_OI.PalletRun.Multi

Partial Public Class FrmHaupt
    Inherits System.Windows.Forms.Form

#Region "Properties"
#Region "Palletrun Declarations"
    ''' <summary>
    ''' Sets the values of the selected pallet in UI controls.
    ''' </summary>
    ''' <param name="index">Index of the pallet in MultiPallet.Pallets.</param>
    Public Sub SetPalletValues(index As Integer)
        Dim pallet As ClsPallets
        Dim dgv As DataGridView
        Dim imagePath As String
        Dim imagePlace As String

        Try
            ' Layout stays suspended until the Finally block, which also reattaches the pallet
            ' handlers on every path, including an exception.
            RegisterKarten.SuspendLayout()

            ' Event handlers remove pallet selection
            RemovePalletHandlers()

            ' A Nothing pallet list makes Pallets?.Count Nothing, which the condition treats as
            ' False, so the defaults branch runs. The index must be below Pallets.Count; a larger
            ' index throws and is only logged.
            If index > -1 AndAlso MultiPallet.Pallets?.Count > 0 Then
                pallet = MultiPallet.Pallets(index)
                ' Basic pallet information
                lbl_AusgewaehltesProgramm.Text = pallet.Routine

                ' Detached so that setting the alignment from the pallet does not run the
                ' selection-changed logic as if the operator had chosen it.
                RemoveHandler cbx_ListeDerExtAusrichtungen.SelectedIndexChanged, AddressOf Cbx_ListeDerExtAusrichtungen_SelectedIndexChanged
                cbx_ListeDerExtAusrichtungen.Text = pallet.Alignment
                AddHandler cbx_ListeDerExtAusrichtungen.SelectedIndexChanged, AddressOf Cbx_ListeDerExtAusrichtungen_SelectedIndexChanged

                ' Starting position offset values
                tbx_StartOffsetX.Text = pallet.StartOffset.X
                tbx_StartOffsetY.Text = pallet.StartOffset.Y
                tbx_StartOffsetZ.Text = pallet.StartOffset.Z

                ' Set pallet axes directions (X/Y)
                Lbl_SpannplatzRichtung.Text = pallet.Columns.Axis
                Lbl_ReihenRichtung.Text = pallet.Rows.Axis

                ' Set column and row counts
                tbx_SpannplatzRichtungAnzahlDerVersaetze.Text = pallet.Columns.Count
                tbx_ReihenRichtungAnzahlDerVersaetze.Text = pallet.Rows.Count

                ' Set pallet offsets between each column/row
                tbx_SpannplatzRichtungOffset.Text = pallet.Columns.Offset
                tbx_ReihenRichtungOffset.Text = pallet.Rows.Offset

                ' Set total count of all parts on the pallet
                tbx_AnzahlDerTeile.Text = pallet.Place.Count

                ' Reset completed runs count
                tbx_AktuellerLauf.Text = 1

                ' Handle setting values and overriding INI settings for the selected pallet
                AktuelleWerteUebernahme()
                OverridePalletReleaseIni(pallet)

                ' Create and configure pallet assignment grid
                CreateFictureAssignmentDGV(-1, -1)
                ' Fixture place status is refreshed only while no measurement job is running.
                If MessauftragLaeuft = False Then StatusFixturePlaces()
                SizeRowsColsFictureAssignment()
                dgv = dgvFictureAssignment
                If dgv.Visible = False Then
                    ShowPallets()
                End If


                imagePath = Path.Combine(APPSetting.FolderAlleUserEinstellungen, "Files\PalletPictures")
                ' imagePlace is not reset per place. A result other than Green, Yellow or Red
                ' reuses the previous place's image path, or Nothing if no earlier place set one.
                imagePlace = Nothing

                ' Update pallet place display and cell colors
                For Each place In pallet.Place
                    Dim stateFor As String = If(place.Use = True, "FreeForMeasure", "BlockedForMeasure")
                    ' A result image is shown only when no measurement is running and the place
                    ' has a result above None; otherwise the cell shows only the free or blocked
                    ' state.
                    If APPSetting.WirdGemessen = False AndAlso place.Result > ClsPlace.EResult.None Then
                        Select Case place.Result
                            Case ClsPlace.EResult.Green
                                imagePlace = Path.Combine(imagePath, "green.png")
                            Case ClsPlace.EResult.Yellow
                                imagePlace = Path.Combine(imagePath, "yellow.png")
                            Case ClsPlace.EResult.Red
                                imagePlace = Path.Combine(imagePath, "red.png")
                        End Select
                        ' Usable places pass -1; blocked places pass their result value.
                        Dim cellSearch As Integer = If(place.Use = True, -1, place.Result)
                        Dim t = ShowImageFromFile(dgvFictureAssignment, place.Col, place.Row, imagePlace, cellSearch)
                    Else
                        SetPictureInFictureBox(place.Row, place.Col, stateFor) ' If measurement runs only fill if free or blocked
                    End If
                Next

                ' Load pallet image if available
                PbImage.Image = GetImageFromFile(pallet.Image)

            Else
                lbl_AusgewaehltesProgramm.Text = "..."
                ' Needs at least one alignment in the combobox; an empty list throws here and the
                ' remaining defaults are not set.
                cbx_ListeDerExtAusrichtungen.SelectedIndex = 0
                tbx_StartOffsetX.Text = 0
                tbx_StartOffsetY.Text = 0
                tbx_StartOffsetZ.Text = 0
                Lbl_SpannplatzRichtung.Text = "X"
                Lbl_ReihenRichtung.Text = "Y"

                ' Set column and row counts
                tbx_SpannplatzRichtungAnzahlDerVersaetze.Text = 0
                tbx_ReihenRichtungAnzahlDerVersaetze.Text = 0
                ' Set pallet offsets between each column/row
                tbx_SpannplatzRichtungOffset.Text = 0
                tbx_ReihenRichtungOffset.Text = 0
                ' Create and configure pallet assignment grid
                CreateFictureAssignmentDGV(-1, -1)
                PbImage.Image = Nothing
            End If

        Catch ex As Exception
            ' Only the stack trace is logged, not the exception message.
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        Finally
            AddPalletHandlers()
            RegisterKarten.ResumeLayout()
        End Try

    End Sub
#End Region

#Region "DGVMultiPallet Methoden"
    ''' <summary>
    ''' Occurs after the selection of one or more cells in the control changes.
    ''' </summary>
    Private Sub DgvMultiPallet_SelectionChanged(sender As Object, e As EventArgs) Handles DgvMultiPallet.SelectionChanged
        ' currently not used
    End Sub

    ''' <summary>
    ''' Occurs when one or more rows have been added to the control by the user.
    ''' </summary>
    Private Sub DgvMultiPallet_RowsAdded(sender As Object, e As DataGridViewRowsAddedEventArgs) Handles DgvMultiPallet.RowsAdded
        ' Call function to adjust pallet layout and the DataGridView dimensions.
        ChangeTlpAndDgvHeight()
        ' Assumes grid rows and MultiPallet.Pallets share the same order. When several rows are
        ' added at once, the first new row becomes the current pallet.
        MultiPallet.CurPallet = MultiPallet.Pallets(e.RowIndex)
    End Sub

    ''' <summary>
    ''' Occurs after the DataGridView has removed one or more rows.
    ''' </summary>
    Private Sub DgvMultiPallet_RowsRemoved(sender As Object, e As DataGridViewRowsRemovedEventArgs) Handles DgvMultiPallet.RowsRemoved
        Dim dgv As DataGridView = sender
        Try
            ' Call function to adjust pallet layout and the DataGridView dimensions.
            ChangeTlpAndDgvHeight()
            ' Check if there are still rows left in the DataGridView
            ' after the row removal event.
            If dgv.RowCount > 0 Then
                ' If there are rows, check if the current cell is not null
                ' and if the count of pallets in the MultiPallet object is greater than 0
                If dgv.CurrentCell IsNot Nothing AndAlso MultiPallet.Pallets.Count > 0 Then
                    ' Update the current pallet in the MultiPallet object
                    ' based on the row index of the current cell in the DataGridView.
                    MultiPallet.CurPallet = MultiPallet.Pallets(dgv.CurrentCell.RowIndex)
                End If
            Else ' If there are no rows left in the DataGridView:
                ' With the last row gone, name and path are cleared so the empty list is no longer
                ' tied to a file.
                MultiPallet.CurPallet = Nothing
                MultiPallet.Name = Nothing
                MultiPallet.FilePath = Nothing
                ' No more rows, clears the TextBox
                TbMultiPalletName.Text = Nothing
            End If
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Function that will change the height of the DataGridView and the TableLayoutPanel
    ''' holding the DataGridView based on the number of rows in the DataGridView.
    ''' </summary>
    Private Sub ChangeTlpAndDgvHeight()
        ' Without a MultiPallet there is nothing to size against, and the layout is left as is.
        If MultiPallet Is Nothing Then Exit Sub
        Mdl_MultiPalletHelper.TlpMultiPalletHeight(TlpMultiPallet, DgvMultiPallet)
        SizeRowsColsFictureAssignment()
    End Sub

    ''' <summary>
    ''' Occurs when a key is pressed while the control has focus.
    ''' </summary>
    Private Sub DgvMultiPallet_KeyDown(sender As Object, e As KeyEventArgs) Handles DgvMultiPallet.KeyDown
        Try
            Dim dgv As DataGridView = sender
            ' ReadOnly is lifted only for the removal and then restored to its earlier value.
            Dim readOnlyProperty As Boolean = dgv.ReadOnly
            Dim curCell As DataGridViewCell

            If e.KeyCode = Keys.Delete AndAlso dgv.SelectedCells IsNot Nothing Then
                dgv.ReadOnly = False
                ' In the bound grid this also takes the pallet out of the bound list and raises
                ' RowsRemoved before the lines below run.
                dgv.Rows.RemoveAt(dgv.CurrentCell.RowIndex)
                dgv.ReadOnly = readOnlyProperty
                PbSaveMultiPallet.Enabled = dgv.RowCount > 0
                butStartPalletRun.Visible = ShowPlayButton()

                ' Renumber the remaining pallets
                curCell = dgv.CurrentCell
                Dim absRowIndex As Integer = If(curCell IsNot Nothing, dgv.CurrentCell.RowIndex, -1)
                ' Numbers run from 1 with no gap; deleting the second of four pallets leaves the
                ' numbers 1, 2, 3.
                For i As Integer = 0 To MultiPallet.Pallets.Count - 1
                    Dim pallet As ClsPallets = MultiPallet.Pallets(i)
                    pallet.PalletNumber = i + 1
                Next
                MultiPallet.CurPallet = If(MultiPallet.Pallets.Count > 0, MultiPallet.Pallets(absRowIndex), Nothing)
                ' With no rows left the index is -1, which resets the fields to their defaults.
                SetPalletValues(absRowIndex)
            End If
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds the pallet grid from source and selects the name cell of the given row, which must
    ''' be lower than the row count. When UseDefinedOffset is on, every row's StartOffset combo is
    ''' also filled and checked against the defined offsets. A Nothing source does nothing at all.
    ''' </summary>
    Public Sub SetMultiPalletDgvSource(source As BindingList(Of ClsPallets), Optional row As Integer = 0)
        With DgvMultiPallet
            Try
                If source IsNot Nothing Then
                    ' The grid is hidden and its layout suspended while columns are torn down and
                    ' rebuilt; both are undone at the end of the block.
                    .SuspendLayout()
                    .Visible = False
                    ' Removing before adding keeps exactly one DataError subscription however
                    ' often this method runs.
                    RemoveHandler .DataError, AddressOf Dgv_DataError
                    AddHandler .DataError, AddressOf Dgv_DataError

                    .Font = New Drawing.Font("Open Sans", 9.75, FontStyle.Regular)
                    .ColumnHeadersDefaultCellStyle.Font = New Drawing.Font("Open Sans", 10.25, FontStyle.Bold)
                    .DefaultCellStyle.Font = New Drawing.Font("Open Sans", 9.75, FontStyle.Regular)
                    .RowsDefaultCellStyle.Font = New Drawing.Font("Open Sans", 9.75, FontStyle.Regular)
                    .RowTemplate.DefaultCellStyle.Font = New Drawing.Font("Open Sans", 9.75, FontStyle.Regular)


                    ' Name and FilePath are saved before unbinding and written back after it, so
                    ' the values in place before the DataSource is cleared survive the unbinding.
                    Dim name As String = MultiPallet.Name
                    Dim filePath As String = MultiPallet.FilePath
                    .DataSource = Nothing
                    MultiPallet.Name = name
                    MultiPallet.FilePath = filePath
                    .ColumnCount = Nothing
                    .ClearSelection()
                    ' The text box binding is removed here and added again further down, because
                    ' adding a second binding for the same Text property would throw.
                    TbMultiPalletName.DataBindings.Clear()

                    If source.Count > 0 Then
                        .DataSource = New BindingSource(source, Nothing)

                        Dim indexNameSp As Integer = .Columns("PalletName").Index
                        Dim indexAlignSp As Integer = .Columns("Alignment").Index
                        Dim indexOffsetSp As Integer = .Columns("StartOffset").Index
                        Dim indexStartCodeSp As Integer = .Columns("StartCode").Index

                        Dim varCell = .Item(indexNameSp, row)
                        varCell.Selected = True
                        ' The selected row's index is used directly as an index into
                        ' MultiPallet.Pallets, so source and Pallets must hold the pallets in the
                        ' same order.
                        MultiPallet.CurPallet = MultiPallet.Pallets(varCell.RowIndex)
                        DgvRow(dgvMessauftragListenPalettenlauf, "Barcode_Liste")

                        ' Setup blanket(s)
                        For Each column As DataGridViewColumn In .Columns
                            ' Only the start code, the alignment (read-only) and the pallet name
                            ' stay visible; every other generated column, including the plain
                            ' StartOffset column, is hidden.
                            If column.Index = indexStartCodeSp Then
                                column.Visible = True
                                Continue For
                            End If
                            If column.Index = indexAlignSp Then
                                column.Visible = True
                                column.ReadOnly = True
                                Continue For
                            End If
                            column.Visible = column.Index = indexNameSp
                        Next

                        ' ComboBox(e) specific(s)
                        Dim cmbo As New DataGridViewComboBoxColumn With {
                            .DataSource = MultiPallet.DefinedOffset,
                            .DataPropertyName = "ID",
                            .DisplayMember = "ID",
                            .Name = "StartOffset",
                            .FlatStyle = FlatStyle.Standard,
                            .DisplayStyle = DataGridViewComboBoxDisplayStyle.DropDownButton,
                            .DisplayStyleForCurrentCellOnly = True
                        }

                        ' The generated StartOffset column is swapped for the combo column at the
                        ' same position and under the same name, so the indices taken above stay
                        ' valid and the lookup by "StartOffset" in the editing handler still finds
                        ' it.
                        .Columns.RemoveAt(indexOffsetSp)
                        .Columns.Insert(indexOffsetSp, cmbo)
                        .Columns(indexOffsetSp).Visible = MultiPallet.UseDefinedOffset

                        ' Column-Name(s), Width(s) & HeaderText(s)
                        .Columns(indexAlignSp).MinimumWidth = 150
                        .Columns(indexAlignSp).HeaderText = Lng.Menu(37)
                        .Columns(indexAlignSp).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells

                        .Columns(indexNameSp).MinimumWidth = 200
                        .Columns(indexNameSp).HeaderText = Lng.Registerkarten(61)
                        .Columns(indexNameSp).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells

                        .Columns(indexOffsetSp).MinimumWidth = 200
                        .Columns(indexOffsetSp).HeaderText = Lng.Menu(36)

                        .Columns(indexStartCodeSp).MinimumWidth = 200
                        .Columns(indexStartCodeSp).HeaderText = Lng.Registerkarten(8)
                        .Columns(indexStartCodeSp).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill

                        If .Columns(indexOffsetSp).Visible = False AndAlso .Columns(indexStartCodeSp).Visible = False Then
                            .Columns(indexNameSp).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                        End If

                        If (MultiPallet.UseDefinedOffset) Then
                            Dim cache As List(Of String)
                            Dim preSetValue As String
                            ' The pallets' offset IDs are taken once before the loop; poolIds
                            ' holds only the non-blank IDs of the defined offsets.
                            Dim ids As String() = (From x In MultiPallet.Pallets Select x.StartOffset.ID).ToArray()
                            Dim poolIds As String() = (From x In MultiPallet.DefinedOffset Where Not String.IsNullOrWhiteSpace(x.ID) Select x.ID).ToArray()

                            ' cache collects the IDs already given to earlier rows in this pass,
                            ' so an automatic assignment never picks an ID that an earlier row
                            ' already holds.
                            cache = New List(Of String)
                            For index As Integer = 0 To source.Count - 1
                                preSetValue = ids(index)
                                ' CurPallet is moved to each row in turn, so after the loop it
                                ' points to the last pallet, not to the row selected above.
                                MultiPallet.CurPallet = MultiPallet.Pallets(index)
                                Dim cell = CType(.Item(indexOffsetSp, index), DataGridViewComboBoxCell)

                                If cell IsNot Nothing Then
                                    cell.DisplayMember = "ID"
                                    cell.DataSource = MultiPallet.DefinedOffset
                                    cell.FlatStyle = FlatStyle.Flat

                                    Dim checkOffset As Boolean = False

                                    ' With PresetDefinedOffset, a stored ID counts only if a
                                    ' defined offset has the same ID and the same X, Y and Z. For
                                    ' example, a pallet holding ID A with X = 10 against a defined
                                    ' A with X = 12 finds no match, so its cell is cleared and
                                    ' turns red.
                                    If MultiPallet.PresetDefinedOffset Then

                                        If Not String.IsNullOrEmpty(preSetValue) AndAlso poolIds.Contains(preSetValue) Then
                                            Dim valueFound As Cls_StartOffset = MultiPallet.CurPallet.StartOffset
                                            Dim selVal = (From x In MultiPallet.DefinedOffset Where x.ID.Equals(valueFound.ID) AndAlso x.X = valueFound.X AndAlso x.Y = valueFound.Y AndAlso x.Z = valueFound.Z).FirstOrDefault

                                            ' selVal is Nothing when nothing matched;
                                            ' ID.Equals(Nothing) is then False and the remaining
                                            ' comparisons are skipped.
                                            If valueFound.ID.Equals(selVal?.ID) AndAlso
                                               valueFound.X = selVal?.X AndAlso
                                               valueFound.Y = selVal?.Y AndAlso
                                               valueFound.Z = selVal?.Z Then
                                                cell.Value = preSetValue
                                                ' A confirmed preset jumps past the red marking, so
                                                ' the cell keeps its normal colour.
                                                cache.Add(preSetValue) : GoTo CELL_UPDATED
                                            End If
                                            cell.Value = Nothing
                                        Else
                                            ' No usable preset: the first non-blank defined offset
                                            ' not yet in cache is offered. For example, with
                                            ' defined offsets A, B and C, where row 0 kept A, a
                                            ' row 1 whose ID is Nothing receives B.
                                            Dim baseOffset = (From x In MultiPallet.DefinedOffset Where Not String.IsNullOrWhiteSpace(x.ID)).FirstOrDefault(Function(x) Not cache.Contains(x.ID))
                                            If baseOffset IsNot Nothing Then
                                                ' Only an ID that is Nothing is filled in; an empty
                                                ' string or an ID outside the pool keeps its value
                                                ' and the cell falls through to red.
                                                If source(index).StartOffset.ID Is Nothing Then
                                                    source(index).StartOffset.ID = baseOffset.ID
                                                    source(index).StartOffset.X = baseOffset.X
                                                    source(index).StartOffset.Y = baseOffset.Y
                                                    source(index).StartOffset.Z = baseOffset.Z

                                                    cell.Value = baseOffset.ID
                                                    cache.Add(baseOffset.ID)
                                                    ' checkOffset makes ChangeStartOffset show the
                                                    ' defined offset's coordinates instead of the
                                                    ' pallet's own.
                                                    checkOffset = True : GoTo CELL_UPDATED
                                                End If
                                            End If
                                        End If
                                    Else
                                        ' Without PresetDefinedOffset the stored ID is shown as it
                                        ' is, and only membership in the pool is checked, not the
                                        ' coordinates.
                                        cell.Value = preSetValue

                                        If Not String.IsNullOrWhiteSpace(preSetValue) AndAlso poolIds.Contains(preSetValue) Then
                                            cell.Style.BackColor = .BackgroundColor
                                        Else
                                            cell.Style.BackColor = Drawing.Color.Red
                                        End If
                                        GoTo CELL_UPDATED
                                    End If

                                    ' Reached only when the preset branch neither confirmed a
                                    ' stored offset nor assigned a free one.
                                    cell.Style.BackColor = Drawing.Color.Red
CELL_UPDATED:
                                    ChangeStartOffset(MultiPallet.CurPallet, index, checkOffset)
                                End If

                                ' Start Alignment
                                With cbx_ListeDerExtAusrichtungen
                                    ' The handler is detached while SelectedIndex is set from
                                    ' code, so the change is not treated as a user choice; IndexOf
                                    ' returns -1 for an unknown alignment, which clears the
                                    ' selection. Because this runs per row, the box ends up
                                    ' showing the last pallet's alignment.
                                    RemoveHandler .SelectedIndexChanged, AddressOf Cbx_ListeDerExtAusrichtungen_SelectedIndexChanged
                                    .SelectedIndex = .Items.IndexOf(MultiPallet.CurPallet.Alignment)
                                    AddHandler .SelectedIndexChanged, AddressOf Cbx_ListeDerExtAusrichtungen_SelectedIndexChanged
                                End With

                            Next
                        End If
                    Else
                        ' An empty source leaves no current pallet and no name, so the name box
                        ' re-bound below shows an empty name.
                        MultiPallet.CurPallet = Nothing
                        MultiPallet.Name = Nothing
                    End If

                    ' The assignment grid and the save button are offered only when there are
                    ' pallet rows.
                    dgvFictureAssignment.Visible = source.Count > 0
                    TbMultiPalletName.DataBindings.Add("Text", MultiPallet, "Name", True, DataSourceUpdateMode.OnPropertyChanged)
                    PbSaveMultiPallet.Enabled = .RowCount > 0
                    butStartPalletRun.Visible = ShowPlayButton()
                    PbEnabledState(TlpMultiPallet, PbLoadMultiPallet)

                    .Visible = True
                    .ResumeLayout()
                End If
            Catch ex As Exception
                WriteError(ex.StackTrace, True, True)
            End Try
        End With
    End Sub

    ''' <summary>
    ''' Handles DataGridView editing control shown event and adds an event handler for StartOffset change.
    ''' </summary>
    ''' <param name="sender">The DataGridView triggering the event.</param>
    ''' <param name="e">The event arguments.</param>
    Public Sub DgvMultiPallet_EditingControlShowing(sender As Object, e As DataGridViewEditingControlShowingEventArgs) Handles DgvMultiPallet.EditingControlShowing
        Try
            ' Get the DataGridView from the sender
            Dim dgv As DataGridView = sender
            Dim setStartOffset As ClsPallets = MultiPallet.CurPallet
            ' Without a current pallet no handler is attached, so a choice in the combobox is not
            ' written back.
            If setStartOffset Is Nothing Then
                Exit Sub
            End If
            Dim colStartOffset As Integer = dgv.Columns("StartOffset").Index

            ' Check if the current cell is the StartOffset column
            If dgv.CurrentCell.ColumnIndex = colStartOffset Then
                ' Remove any existing event handler to avoid adding multiple handlers
                Dim startOffsetCB As ComboBox = DirectCast(e.Control, ComboBox)
                ' The grid reuses one editing combobox across cells, so handlers attached on each
                ' edit would otherwise pile up.
                If startOffsetCB IsNot Nothing Then
                    RemoveHandler startOffsetCB.SelectionChangeCommitted, AddressOf CbStartOffset_SelectionChangeCommitted
                    ' Add event handler for the StartOffset change
                    AddHandler startOffsetCB.SelectionChangeCommitted, AddressOf CbStartOffset_SelectionChangeCommitted
                End If
            End If
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub CbStartOffset_SelectionChangeCommitted(sender As Object, e As EventArgs)
        Try
            Dim cbx As ComboBox = TryCast(sender, ComboBox)
            If cbx IsNot Nothing Then
                ' Committed choices are applied only when defined offsets are in use and a pallet
                ' is current.
                If MultiPallet.UseDefinedOffset AndAlso Not MultiPallet.CurPallet Is Nothing Then
                    MultiPallet.CurPallet.StartOffset.ID = cbx.Text
                    Dim dgvCell As DataGridViewCell = DgvMultiPallet.CurrentCell
                    If dgvCell IsNot Nothing Then
                        With DgvMultiPallet
                            dgvCell.Value = cbx.Text
                            ' Cast Selected Item as StartOffset
                            Dim selectedOffset As Cls_StartOffset = CType(cbx.SelectedItem, Cls_StartOffset)
                            MultiPallet.CurPallet.StartOffset.X = selectedOffset.X
                            MultiPallet.CurPallet.StartOffset.Y = selectedOffset.Y
                            MultiPallet.CurPallet.StartOffset.Z = selectedOffset.Z

                            ' Set BackColor to Red if ID is null or empty; otherwise, set to gridBackground
                            dgvCell.Style.BackColor = If(String.IsNullOrWhiteSpace(selectedOffset.ID),
                                                               Color.Red, .BackgroundColor)
                            ' Set current cell to the startcode column to fill the start code textbox.
                            Dim colStartCode As Integer = .Columns("StartCode").Index
                            ' Moving the current cell also ends the combobox edit.
                            .CurrentCell = .Item(colStartCode, .CurrentCell.RowIndex)
                        End With
                        ' SelectedIndex indexes the combobox list, which is DefinedOffset in the
                        ' same order, so the boxes show the chosen defined offset. Its ID, X, Y and
                        ' Z were written to the pallet, so APPSetting receives them as well.
                        ChangeStartOffset(MultiPallet.CurPallet, cbx.SelectedIndex, True)
                    End If
                End If
            End If
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Shows a start offset in the text boxes. With useDefined set and index inside DefinedOffset,
    ''' the boxes show DefinedOffset(index); otherwise they show the pallet's own values. APPSetting
    ''' always receives the pallet's own X, Y and Z, so the boxes and APPSetting can differ. An
    ''' index of -1 changes nothing.
    ''' </summary>
    Public Sub ChangeStartOffset(pallet As ClsPallets, index As Integer, useDefined As Boolean)
        Try
            If index > -1 Then
                Dim SO As ClsStartOffset = pallet.StartOffset
                Dim defSO As BindingList(Of Cls_StartOffset) = MultiPallet.DefinedOffset
                tbx_StartOffsetX.Text = If(useDefined AndAlso index < defSO.Count, defSO(index).X, SO.X)
                tbx_StartOffsetY.Text = If(useDefined AndAlso index < defSO.Count, defSO(index).Y, SO.Y)
                tbx_StartOffsetZ.Text = If(useDefined AndAlso index < defSO.Count, defSO(index).Z, SO.Z)
                ' Set the start offset values to the appsetting
                APPSetting.StartOffsetX = SO.X
                APPSetting.StartOffsetY = SO.Y
                APPSetting.StartOffsetZ = SO.Z
            End If
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

#End Region
#End Region
End Class
