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
    ''' Runs only on a user pick in the StartOffset combo. Only the ID is written into the current
    ''' pallet's StartOffset; its X, Y and Z are left unchanged.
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

                        cell.Style.BackColor = If(Not String.IsNullOrWhiteSpace(offset.ID), .BackgroundColor, System.Drawing.Color.Red)

                        Dim indexCode = .Columns("StartCode").Index
                        ' Moving the current cell to the StartCode column of the same row ends the
                        ' combo edit.
                        .CurrentCell = .Item(indexCode, .CurrentCell.RowIndex)
                    End With
                    ' The combo's SelectedIndex is a position in DefinedOffset, because that list
                    ' is the combo's data source, so the text boxes show the picked offset's
                    ' coordinates.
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
