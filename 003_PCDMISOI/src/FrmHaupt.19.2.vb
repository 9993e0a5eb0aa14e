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
    ''' Assigns the datasource <paramref name="source"/>, sets the target cell
    ''' and adjusts the appearance of  DataGridView DgvMultiPallet.
    ''' </summary>
    ''' <param name="source">A <see cref="BindingList(Of ClsPallets)"/> representing the datasource</param>
    ''' <param name="row">target row as <see cref="Integer"/>. Defaults to <c>0</c>.</param>
    ''' <remarks>
    ''' Once the Datasource is added to DgvMultiPallet,
    ''' this sets the target cell to <c>row = &lt;index>, column = 0</c>.
    ''' </remarks>
    Public Sub SetMultiPalletDgvSource(ByVal source As BindingList(Of ClsPallets), Optional row As Integer = 0)
        Dim dgv As DataGridView = DgvMultiPallet
        Try
            If source Is Nothing Then Exit Sub
            dgv.SuspendLayout()
            dgv.Visible = False

            ' Set error handler and font style for the DGV
            RemoveHandler dgv.DataError, AddressOf MdlDGV.Dgv_DataError
            AddHandler dgv.DataError, AddressOf MdlDGV.Dgv_DataError

            dgv.Font = New Drawing.Font("Open Sans", 9.75, FontStyle.Regular)
            dgv.ColumnHeadersDefaultCellStyle.Font = New Drawing.Font("Open Sans", 10.25, FontStyle.Bold)
            dgv.DefaultCellStyle.Font = New Drawing.Font("Open Sans", 9.75, FontStyle.Regular)
            dgv.RowsDefaultCellStyle.Font = New Drawing.Font("Open Sans", 9.75, FontStyle.Regular)
            dgv.RowTemplate.DefaultCellStyle.Font = New Drawing.Font("Open Sans", 9.75, FontStyle.Regular)

            ' Resetting the datasource clears name and path, so keep them
            Dim multiPalletName As String = MultiPallet.Name
            Dim multiPalletPath As String = MultiPallet.FilePath
            dgv.DataSource = Nothing

            ' Restore name and path
            MultiPallet.Name = multiPalletName
            MultiPallet.FilePath = multiPalletPath
            ' Dropping all columns lets the new data source generate fresh columns, including a
            ' plain StartOffset column that is swapped for the combobox below.
            dgv.ColumnCount = 0
            dgv.ClearSelection()

            ' Cleared here and re-added below so the name box never carries two bindings.
            TbMultiPalletName.DataBindings.Clear()
            If source.Count > 0 Then
                ' set the datasource to the DGV
                dgv.DataSource = New BindingSource(source, Nothing)

                Dim pallet As ClsPallets = source(source.Count - 1)
                ' Get column indexes
                Dim colPalletName As Integer = dgv.Columns("PalletName").Index
                Dim colAlignment As Integer = dgv.Columns("Alignment").Index
                Dim colStartOffset As Integer = dgv.Columns("StartOffset").Index
                Dim colStartCode As Integer = dgv.Columns("StartCode").Index

                ' Set current cell to the requested row
                Dim curCell = dgv(colPalletName, row)
                curCell.Selected = True
                ' Indexes MultiPallet.Pallets by grid row, so source and Pallets must hold the
                ' same pallets in the same order.
                MultiPallet.CurPallet = MultiPallet.Pallets(curCell.RowIndex)

                Dim dtRow As DataGridViewRow = DgvRow(dgvMessauftragListenPalettenlauf, "Barcode_Liste")
                ' Set column visibility and read-only properties
                For Each dtColumn As DataGridViewColumn In dgv.Columns
                    If dtColumn.Index = colStartCode Then
                        dtColumn.Visible = True
                    ElseIf dtColumn.Index = colAlignment Then
                        dtColumn.Visible = True
                        dtColumn.ReadOnly = True
                    Else ' show only the pallet name column
                        dtColumn.Visible = dtColumn.Index = colPalletName
                    End If
                Next


                ' Configure StartOffset column as a DataGridViewComboBoxColumn with values from DefinedOffset
                Dim cmbStartOffset As New DataGridViewComboBoxColumn With {
                    .DataSource = MultiPallet.DefinedOffset,
                    .DataPropertyName = "ID", ' to fill the combobox
                    .DisplayMember = "ID",
                    .Name = "StartOffset",
                    .FlatStyle = FlatStyle.Standard,
                    .DisplayStyle = DataGridViewComboBoxDisplayStyle.DropDownButton,
                    .DisplayStyleForCurrentCellOnly = True
                    }
                ' Inserted at the same index so colStartOffset and the other column indexes stay
                ' valid. The name "StartOffset" keeps the lookup in EditingControlShowing working.
                dgv.Columns.RemoveAt(colStartOffset)
                dgv.Columns.Insert(colStartOffset, cmbStartOffset)
                dgv.Columns(colStartOffset).Visible = MultiPallet.UseDefinedOffset

                ' Configure columns properties
                ' Alignment column
                dgv.Columns(colAlignment).MinimumWidth = 150
                dgv.Columns(colAlignment).HeaderText = Lng.Menu(37)
                dgv.Columns(colAlignment).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
                ' PalletName column
                dgv.Columns(colPalletName).MinimumWidth = 200
                dgv.Columns(colPalletName).HeaderText = Lng.Registerkarten(61)
                dgv.Columns(colPalletName).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
                ' StartOffset column
                dgv.Columns(colStartOffset).MinimumWidth = 200
                dgv.Columns(colStartOffset).HeaderText = Lng.Menu(36)
                ' StartCode column
                dgv.Columns(colStartCode).MinimumWidth = 200
                dgv.Columns(colStartCode).HeaderText = Lng.Registerkarten(8)
                dgv.Columns(colStartCode).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill

                If Not dgv.Columns(colStartOffset).Visible AndAlso
                    Not dgv.Columns(colStartCode).Visible Then
                    dgv.Columns(colPalletName).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                End If

                If MultiPallet.UseDefinedOffset Then
                    ' Select the correct combobox values for the datasource
                    Dim cmbsStartOffset() As String = MultiPallet.Pallets.Select(Function(x) x.StartOffset.ID).ToArray
                    ' Blank IDs are left out, so a pallet with a blank ID counts as unknown.
                    Dim listOfOffsets As String() = MultiPallet.DefinedOffset _
                        .Where(Function(x) Not String.IsNullOrWhiteSpace(x.ID)) _
                        .Select(Function(x) x.ID) _
                        .ToArray

                    ' IDs already assigned to earlier rows, in row order; the fallback below
                    ' searches them.
                    Dim listOfApplied As New List(Of String)
                    For i As Integer = 0 To source.Count - 1
                        Dim curStartOffsetID As String = cmbsStartOffset(i)
                        ' CurPallet is moved to each row in turn because ChangeStartOffset and the
                        ' alignment combobox below read it. After the loop it points at the last
                        ' pallet, not the row selected above. The start offset boxes and
                        ' APPSetting then hold the last row's values.
                        MultiPallet.CurPallet = MultiPallet.Pallets(i)
                        Dim cellStartOffset As DataGridViewComboBoxCell = dgv(colStartOffset, i)
                        If cellStartOffset IsNot Nothing Then

                            cellStartOffset.DisplayMember = "ID"
                            cellStartOffset.DataSource = MultiPallet.DefinedOffset
                            ' Change combo box style
                            cellStartOffset.FlatStyle = FlatStyle.Flat
                            ' Trigger change event to override INI
                            Dim noInstar As Boolean = False
                            If MultiPallet.PresetDefinedOffset Then ' preset offset True
                                If Not String.IsNullOrEmpty(curStartOffsetID) AndAlso listOfOffsets.Contains(curStartOffsetID) Then
                                    Dim originStartOffset As ClsStartOffset = MultiPallet.CurPallet.StartOffset
                                    Dim definedOffset As Cls_StartOffset = MultiPallet.DefinedOffset.
                                        FirstOrDefault(Function(so) originStartOffset.ID.Equals(so?.ID)) ' Defined Offset

                                    ' The ID is kept only when X, Y and Z in the pallet still
                                    ' equal the defined offset with the same ID. For example,
                                    ' defined "P1" = (10, 0, 5) and a pallet holding "P1" = (10,
                                    ' 0, 6) clears the cell and marks it red.
                                    If originStartOffset.ID.Equals(definedOffset?.ID) AndAlso
                                        originStartOffset.X = definedOffset?.X AndAlso
                                        originStartOffset.Y = definedOffset?.Y AndAlso
                                        originStartOffset.Z = definedOffset?.Z Then
                                        ' defined offset ID is found in list and not changed from CSV file
                                        cellStartOffset.Value = curStartOffsetID
                                        listOfApplied.Add(curStartOffsetID)
                                    Else
                                        cellStartOffset.Value = Nothing
                                        cellStartOffset.Style.BackColor = Drawing.Color.Red
                                    End If
                                Else
                                    ' Fallback for a pallet without a valid ID: takes the first
                                    ' non-blank defined offset whose ID contains any ID already
                                    ' applied to an earlier row. This is a substring test, not
                                    ' equality. With applied {"A1"} and defined offsets in the
                                    ' order "A10", "A1", the result is "A10". While nothing has
                                    ' been applied yet, no offset is found and the cell turns red.
                                    Dim cellOffset As Cls_StartOffset = MultiPallet.DefinedOffset.
                                                            Where(Function(x) Not String.IsNullOrWhiteSpace(x.ID)).
                                                            FirstOrDefault(Function(x) listOfApplied.FirstOrDefault(
                                                            Function(y) x.ID.Contains(y)) IsNot Nothing)

                                    ' Take over an applied defined offset when the pallet has none
                                    If cellOffset IsNot Nothing AndAlso
                                        source(i).StartOffset.ID Is Nothing Then
                                        source(i).StartOffset.ID = cellOffset.ID
                                        source(i).StartOffset.X = cellOffset.X
                                        source(i).StartOffset.Y = cellOffset.Y
                                        source(i).StartOffset.Z = cellOffset.Z
                                        cellStartOffset.Value = cellOffset.ID
                                        listOfApplied.Add(cellOffset.ID)
                                        ' Makes ChangeStartOffset show DefinedOffset(i) for this
                                        ' row instead of the pallet's own values.
                                        noInstar = True
                                    Else
                                        cellStartOffset.Style.BackColor = Drawing.Color.Red
                                    End If
                                End If
                            Else
                                ' Without preset, the stored ID is shown as is and marked red when
                                ' it is blank or not among the defined offsets.
                                cellStartOffset.Value = curStartOffsetID
                                If String.IsNullOrWhiteSpace(curStartOffsetID) OrElse
                                     Not listOfOffsets.Contains(curStartOffsetID) Then
                                    cellStartOffset.Style.BackColor = Drawing.Color.Red
                                Else
                                    cellStartOffset.Style.BackColor = dgv.BackgroundColor
                                End If
                            End If
                            ChangeStartOffset(MultiPallet.CurPallet, i, noInstar) ' changes UI If Not the value is Nothing from ini
                        End If
                        ' Set the selected alignment combobox index
                        Dim cbbAlithment As ComboBox = cbx_ListeDerExtAusrichtungen
                        ' Detached while syncing so the programmatic change does not run the
                        ' handler. An alignment not in the list gives IndexOf -1 and clears the
                        ' selection.
                        RemoveHandler cbbAlithment.SelectedIndexChanged, AddressOf Cbx_ListeDerExtAusrichtungen_SelectedIndexChanged
                        cbbAlithment.SelectedIndex = cbbAlithment.Items.IndexOf(MultiPallet.CurPallet.Alignment)
                        AddHandler cbbAlithment.SelectedIndexChanged, AddressOf Cbx_ListeDerExtAusrichtungen_SelectedIndexChanged
                    Next
                End If
            Else
                ' FilePath is kept here, unlike when the last row is deleted.
                MultiPallet.CurPallet = Nothing
                MultiPallet.Name = Nothing
            End If

            ' The assignment grid is shown only when there are pallets.
            dgvFictureAssignment.Visible = source.Count > 0
            ' Bind the multi pallet name
            With TbMultiPalletName
                ' OnPropertyChanged writes every change in the box straight to MultiPallet.Name.
                .DataBindings.Add("Text", MultiPallet, "Name", True, DataSourceUpdateMode.OnPropertyChanged)
            End With
            PbSaveMultiPallet.Enabled = dgv.RowCount > 0
            butStartPalletRun.Visible = ShowPlayButton()
            PbEnabledState(TlpMultiPallet, PbLoadMultiPallet)


            dgv.Visible = True
            dgv.ResumeLayout()

        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, True)
        End Try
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

                            ' Set BackColor to Red if ID is null or empty; otherwise, set to gridBackground
                            dgvCell.Style.BackColor = If(String.IsNullOrWhiteSpace(selectedOffset.ID),
                                                               Color.Red, .BackgroundColor)
                            ' Set current cell to the startcode column to fill the start code textbox.
                            Dim colStartCode As Integer = .Columns("StartCode").Index
                            ' Moving the current cell also ends the combobox edit.
                            .CurrentCell = .Item(colStartCode, .CurrentCell.RowIndex)
                        End With
                        ' SelectedIndex indexes the combobox list, which is DefinedOffset in the
                        ' same order, so the boxes show the chosen defined offset. Only the ID was
                        ' written to the pallet; its X, Y and Z stay as they were.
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
