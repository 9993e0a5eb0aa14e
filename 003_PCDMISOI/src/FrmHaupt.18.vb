Imports System.ComponentModel
Imports System.Windows.Forms

Imports Microsoft.VisualBasic.CompilerServices

Imports PCDMIS_OI.MdlDeclarations
Imports PCDMIS_OI.PalletRun
Imports PCDMIS_OI.PalletRun.Mdl_MultiPalletHelper
Imports PCDMIS_OI.PalletRun.Multi

Partial Public Class FrmHaupt
    Inherits System.Windows.Forms.Form

#Region "MultiPallet"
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
    ''' The grid reuses its editing control between edits, so the commit handler is removed before
    ''' it is added to keep a single subscription. Nothing is wired when there is no current pallet
    ''' or when the edited cell is outside the StartOffset column.
    ''' </summary>
    Public Sub DgvMultiPallet_EditingControlShowing(sender As Object, e As DataGridViewEditingControlShowingEventArgs) Handles DgvMultiPallet.EditingControlShowing

        Try
            Dim dgv = CType(sender, DataGridView)

            If MultiPallet.CurPallet IsNot Nothing Then
                Dim indexOffset = dgv.Columns("StartOffset").Index

                If dgv.CurrentCell.ColumnIndex = indexOffset Then
                    Dim combo As ComboBox = CType(e.Control, ComboBox)

                    If combo IsNot Nothing Then
                        RemoveHandler combo.SelectionChangeCommitted, AddressOf CbStartOffset_SelectionChangeCommitted
                        AddHandler combo.SelectionChangeCommitted, AddressOf CbStartOffset_SelectionChangeCommitted
                    End If
                End If
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Runs only on a user pick in the StartOffset combo. The picked offset's ID, X, Y and Z are
    ''' written into the current pallet's StartOffset.
    ''' </summary>
    Private Sub CbStartOffset_SelectionChangeCommitted(sender As Object, e As EventArgs)

        Try
            Dim cb As ComboBox = TryCast(sender, ComboBox)

            If cb IsNot Nothing AndAlso
       MultiPallet.UseDefinedOffset AndAlso
       MultiPallet.CurPallet IsNot Nothing Then

                MultiPallet.CurPallet.StartOffset.ID = cb.Text
                Dim cell = DgvMultiPallet.CurrentCell

                If cell IsNot Nothing Then
                    With DgvMultiPallet
                        cell.Value = cb.Text
                        ' The selected item is a Cls_StartOffset from DefinedOffset; a blank ID
                        ' marks the cell red.
                        Dim offset As Cls_StartOffset = cb.SelectedItem
                        MultiPallet.CurPallet.StartOffset.X = offset.X
                        MultiPallet.CurPallet.StartOffset.Y = offset.Y
                        MultiPallet.CurPallet.StartOffset.Z = offset.Z

                        cell.Style.BackColor = If(Not String.IsNullOrWhiteSpace(offset.ID), .BackgroundColor, System.Drawing.Color.Red)

                        Dim indexCode = .Columns("StartCode").Index
                        ' Moving the current cell to the StartCode column of the same row ends the
                        ' combo edit.
                        .CurrentCell = .Item(indexCode, .CurrentCell.RowIndex)
                    End With
                    ' The combo's SelectedIndex is a position in DefinedOffset, because that list
                    ' is the combo's data source, so the text boxes show the picked offset's
                    ' coordinates; APPSetting receives them from the pallet.
                    ChangeStartOffset(MultiPallet.CurPallet, cb.SelectedIndex, True)
                End If
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' With useDefined set and index inside DefinedOffset, the text boxes show that defined entry;
    ''' otherwise they show the pallet's own offset. For example, index 2 with two defined offsets
    ''' falls back to the pallet. APPSetting always receives the pallet's own coordinates, whatever
    ''' the text boxes show. An index of -1 changes nothing.
    ''' </summary>
    Public Sub ChangeStartOffset(pallet As ClsPallets, index As Integer, useDefined As Boolean)

        Try
            If index > - 1 Then
                Dim offset = pallet.StartOffset
                Dim values = MultiPallet.DefinedOffset
                tbx_StartOffsetX.Text = If(useDefined AndAlso index < values.Count, values(index).X, offset.X)
                tbx_StartOffsetY.Text = If(useDefined AndAlso index < values.Count, values(index).Y, offset.Y)
                tbx_StartOffsetZ.Text = If(useDefined AndAlso index < values.Count, values(index).Z, offset.Z)
                APPSetting.StartOffsetX = offset.X
                APPSetting.StartOffsetY = offset.Y
                APPSetting.StartOffsetZ = offset.Z
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub


    ''' <summary>
    ''' Only queues the work: it collects the indices of the pallets that have at least one place in
    ''' use and starts TimerMultiPallet, whose Tick handler runs the pallets one at a time.
    ''' </summary>
    Private Sub StartMultiPalletRun()

        Try
            FrmWarten.Show()

            ' Alle Programme schließen wenn offen
            AlleProgrammeGeschlossen()

            ' Bereiche vor Messung sperren
            BereicheVorMessungSperren()

            ' A fresh list replaces any indices still queued from an earlier run.
            Pallets = New List(Of Integer)

            ' Anfahrtreihenfolge abarbeiten --> sofern aufeinander abgestimmt
            For index = 0 To MultiPallet.Pallets.Count - 1
                Dim pallet = MultiPallet.Pallets(index)

                If pallet.Place.Any(Function(x) x.Use) Then
                    Pallets.Add(index)
                Else
                    ' Pallets with no place in use are skipped and their temporary data removed.
                    RemovePalletTempData(pallet, False)
                End If
            Next

            TimerMultiPallet.Enabled = True

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub


    ''' <summary>
    ''' Takes the first queued pallet index each time it fires. The timer turns itself off at once,
    ''' so nothing new starts while a pallet is being prepared or measured.
    ''' </summary>
    Private Sub TimerMultiPallet_Tick(sender As Object, e As EventArgs) Handles TimerMultiPallet.Tick
        Dim senderTimer = CType(sender, Timer)

        Try
            senderTimer.Enabled = False

            ' While WirdGemessen is set the tick does nothing and the timer stays off; the queue
            ' only moves on when other code re-enables TimerMultiPallet, as PrepareMultiPalletRun
            ' does when a preparation fails.
            If Pallets?.Count > 0 AndAlso
               Not APPSetting.WirdGemessen Then

                ' The wait form may have been closed by an earlier pallet, so it is shown again.
                If FrmWarten?.IsHandleCreated = False Then
                    FrmWarten.Show()
                End If

                ChangePallet(DgvMultiPallet, Pallets(0))
                Dim pallet = MultiPallet.Pallets(Pallets(0))

                If IO.File.Exists(pallet.Routine) Then

                    If PrepareMultiPalletRun(pallet) Then
                        RecalculateStartAndScanCodes(pallet)
                    End If
                Else
                    If FrmWarten?.IsHandleCreated Then
                        FrmWarten.Close()
                    End If

                    InfoProgrammNichtGefunden(pallet.Routine)

                    ' Count still includes the current pallet here, so a value above 1 means
                    ' another pallet is waiting; otherwise the areas locked for measuring are
                    ' released.
                    If Pallets.Count > 1 Then
                        senderTimer.Enabled = True
                    Else
                        BereicheNachMessungFreigeben()
                    End If
                End If
                ' The head is removed whatever the outcome; a re-enabled timer cannot fire before
                ' this, because the Windows Forms timer raises Tick on the UI thread only after
                ' this handler returns.
                Pallets.RemoveAt(0)
            End If

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Loads one pallet's settings and files and starts its run. It returns True only when the
    ''' files were copied, the run was prepared and RunMultiPallet was called; every failure or
    ''' exception returns False.
    ''' </summary>
    Private Function PrepareMultiPalletRun(pallet As ClsPallets) As Boolean

        Try
            If InvokeRequired Then
                Invoke(Function() PrepareMultiPalletRun(pallet))
            End If

            Dim x = GesetzteParameterAmMessauftragStartPalettenlauf
            x.StartPlatz = tbx_AktuellerLauf.Text
            x.AnzahlDerTeile = tbx_AnzahlDerTeile.Text

            ' The part count counts only the places in use, while the program count counts all
            ' places; with 6 places of which 4 are used, AnzahlDerTeile is 4 and AnzahlProgramme
            ' is 6.
            AnzahlDerTeile = pallet.Place.Where(Function(y) y.Use).Count
            StartSpannplatz = tbx_AktuellerLauf.Text
            AnzahlProgramme = pallet.Place.Count
            DefinierteAnzahlDerProgramme = AnzahlProgramme
            APPSetting.ProgrammQuelle = lbl_AusgewaehltesProgramm.Text
            MitTasterkombinationGestartet = True
            APPSetting.FirstFicturePlace = True
            PalettenLaufErstesProgramm = True

            ' Setting WirdGemessen keeps TimerMultiPallet ticks idle until it is cleared again.
            APPSetting.WirdGemessen = True
            MessauftragLaeuft = True
            PalletComplited = True
            PPcopie = pallet.Routine
            ProgrammVerzeichnis = pallet.Routine
            CfgDateiLesen(pallet.CfgFile)
            ValDateiLesen(pallet.TempValFile.Name, True)

            ' Werte setzen
            APPSetting.Anzahl_X = tbx_SpannplatzRichtungAnzahlDerVersaetze.Text
            ' The text box values are assigned through implicit conversion, so text that cannot be
            ' converted throws and lands in the Catch.
            APPSetting.Anzahl_Y = tbx_ReihenRichtungAnzahlDerVersaetze.Text
            APPSetting.Offset_X = tbx_SpannplatzRichtungOffset.Text
            APPSetting.Offset_Y = tbx_ReihenRichtungOffset.Text
            APPSetting.AktuellerLaufPalette = tbx_AktuellerLauf.Text
            WerteAnzeigen()
            If CopyMultiPalletFiles(pallet) Then
                ' When preparation fails, the run is wound up and the current pallet's temporary
                ' data removed before moving on.
                If PalettenLaufVorbereiten() Then
                    RunMultiPallet()
                    Return True
                Else
                    ' Palette löschen
                    NachDemLetztenProgrammlaufPalettenlauf()
                    RemovePalletTempData(MultiPallet.CurPallet, False)

                    If FrmWarten?.IsHandleCreated Then
                        FrmWarten.Close()
                    End If

                    ' Pallets still holds the pallet being prepared, because the tick handler
                    ' removes it only after this returns; the timer is restarted with WirdGemessen
                    ' cleared so the next tick can continue.
                    If Pallets?.Count > 0 Then
                        APPSetting.WirdGemessen = False
                        TimerMultiPallet.Enabled = True
                    End If
                End If
            Else
                ' After a failed copy the timer is not restarted, so the pallets still queued are
                ' not started from here.
                If FrmWarten?.IsHandleCreated Then
                    FrmWarten.Close()
                End If
                BereicheNachMessungFreigeben()
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        Return False
    End Function

#End Region

End Class
