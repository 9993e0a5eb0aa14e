Imports System.ComponentModel
Imports System.IO
Imports PCDMIS_OI.PalletRun

Partial Public Class FrmHaupt
    Inherits System.Windows.Forms.Form

#Region "Multi"

    ''' <summary>
    ''' Prepares every pallet for a run and returns True only if the temp folder exists, every val
    ''' copy succeeds, the variables dialog (when shown) ends with OK and at least one pallet
    ''' exists.
    ''' </summary>
    Private Function SetAllMultiPalletVariables() As Boolean
        ' Kept so the Finally block can restore the window after it is minimized, on early returns
        ' and exceptions alike.
        Dim oldWindowsState As FormWindowState = Me.WindowState
        ' Name of this method, handed to GetFileContent.
        Dim methodName As String = New StackTrace().GetFrame(0).GetMethod().Name

        Try
            MultiPallet.TempPath = Mdl_MultiPalletHelper.PalletTempPath
            ' Without a temp folder no copies can be made, so the run is refused before the window
            ' is minimized.
            If MultiPallet.TempPath Is Nothing Then Return False

            ' Records the form's bounds before minimizing so the variables dialog receives the
            ' area the form occupied.
            Dim position As New ClsRectangle With {.Left = Left, .Top = Top, .Width = Width, .Height = Height}

            Me.WindowState = System.Windows.Forms.FormWindowState.Minimized
            For Each pallet As Multi.ClsPallets In MultiPallet.Pallets
                Dim extension As String = Path.GetExtension(pallet.Routine)
                Dim sName As String = Path.GetFileNameWithoutExtension(pallet.Routine)
                ' The pallet number in parentheses keeps the copies apart when several pallets
                ' share a routine, e.g. Routine "C:\Prg\Part.prg" on pallet 2 gives "Part(2).prg"
                ' and "Part(2).val" in the temp folder.
                Dim routinePath = Path.Combine(MultiPallet.TempPath, $"{sName}({pallet.PalletNumber}){extension}")
                Dim pathVal = Path.Combine(MultiPallet.TempPath, $"{sName}({pallet.PalletNumber}).val")

                ' A pallet without a temp val file gets one whose Content is an empty array rather
                ' than Nothing.
                If pallet.TempValFile Is Nothing Then pallet.TempValFile = New Multi.ClsFile With {.Content = {}}
                pallet.TempValFile.Name = pathVal

                ' A failed copy removes this pallet's temp data and aborts the whole preparation;
                ' the loop does not touch pallets it already handled.
                If Not Mdl_MultiPalletHelper.CreateValCopy(pallet) Then
                    Mdl_MultiPalletHelper.RemovePalletTempData(pallet, True)
                    Return False
                Else
                    ' Content is read from disk only while it is still Nothing, so any array
                    ' already present at this point is kept.
                    If pallet.TempValFile.Content Is Nothing Then pallet.TempValFile.Content = GetFileContent(methodName, pallet.TempValFile.Name, Nothing)
                End If
                ' The cfg file is expected beside the routine with the same base name; its
                ' existence decides below whether the pallet goes into the variables dialog.
                pallet.CfgFile = Path.ChangeExtension(pallet.Routine, ".cfg")
            Next

            ' With this setting on, the operator reviews the variables before the run.
            If APPSetting.UebergebenImPalettenlauf Then
                ' Collects pallets that have at least one released place and an existing cfg file;
                ' Exit For adds each pallet at most once.
                Dim newList As New BindingList(Of Multi.ClsPallets)
                For Each pallet As Multi.ClsPallets In MultiPallet.Pallets
                    For Each plc As Multi.ClsPlace In pallet.Place
                        If plc.Use AndAlso System.IO.File.Exists(pallet.CfgFile) Then
                            newList.Add(pallet)
                            Exit For
                        End If
                    Next
                Next

                ' When no pallet qualifies, the dialog is skipped and the result falls through to
                ' the pallet count check.
                If newList.Count > 0 Then
                    Using FormVar As New FrmVariablesMultiPallet(MultiPallet, newList, position)
                        FormVar.ShowDialog()
                        ' Only an OK from the dialog lets the run proceed; any other result returns
                        ' False.
                        Return FormVar.DialogResult = System.Windows.Forms.DialogResult.OK
                    End Using
                End If
            End If
            Return MultiPallet.Pallets.Count > 0
        Catch ex As Exception
            ' After logging, execution reaches the final Return False.
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        Finally
            Me.WindowState = oldWindowsState
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Rewrites the ini file in the all-users folder from the given pallet with sections Settings
    ''' (column and row counts), ReleaseStatus and Position; e.g. two places give keys 1 and 2 under
    ''' ReleaseStatus and Row_1, Col_1, Row_2, Col_2 under Position.
    ''' </summary>
    Private Sub OverridePalletReleaseIni(ByVal pallet As Multi.ClsPallets)
        Try
            Dim filePathPallet As String = IO.Path.Combine(APPSetting.FolderAlleUserEinstellungen, "ForTestReleasedList.ini")
            ' Opening the writer with only a path replaces any previous content, so the file
            ' always describes just the last pallet written.
            Using srSchreiber As New System.IO.StreamWriter(filePathPallet)
                srSchreiber.WriteLine("[Settings]")
                srSchreiber.WriteLine($"ColumnCount={pallet.Columns.Count}")
                srSchreiber.WriteLine($"RowCount={pallet.Rows.Count}")

                srSchreiber.WriteLine("[ReleaseStatus]")
                ' Keys are 1-based positions in Place order, so the third place writes "3=False"
                ' when it is not released.
                For i As Integer = 0 To (pallet.Place.Count - 1)
                    srSchreiber.WriteLine($"{i + 1}={pallet.Place(i).Use}")
                Next

                srSchreiber.WriteLine("[Position]")
                For i As Integer = 0 To (pallet.Place.Count - 1)
                    srSchreiber.WriteLine($"Row_{i + 1}={pallet.Place(i).Row}")
                    srSchreiber.WriteLine($"Col_{i + 1}={pallet.Place(i).Col}")
                Next
            End Using
            Threading.Thread.Sleep(100)
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a fresh menu on every click: only the first context entry when the picture is empty,
    ''' both entries when an image is shown.
    ''' </summary>
    Private Sub PbImage_MouseDown(sender As Object, e As MouseEventArgs) Handles PbImage.MouseDown
        Try
            If Not MultiPallet Is Nothing Then
                Dim pb As PictureBox = sender
                Dim myMenu As New ContextMenuStrip With {.Padding = New Padding(0), .Margin = New Padding(0), .ShowCheckMargin = False, .AutoSize = True}

                If PbImage.Image Is Nothing Then
                    myMenu.Items.Add(New ToolStripMenuItem(Lng.Context(1)))
                Else
                    myMenu.Items.AddRange(New ToolStripItem() {New ToolStripMenuItem(Lng.Context(1)), New ToolStripMenuItem(Lng.Context(2))})
                End If

                Dim itemFont As New Font("Open Sans", 9.75, FontStyle.Regular)
                ' Every item gets the same styling and the shared click handler, which tells the
                ' entries apart by their text.
                For Each item As ToolStripMenuItem In myMenu.Items
                    item.ForeColor = Color.White
                    item.BackColor = Color.FromArgb(19, 46, 53)
                    item.Font = itemFont
                    AddHandler item.Click, AddressOf ImgPalletMenuChoice
                    AddHandler item.MouseEnter, AddressOf Menu_MouseEnter
                    AddHandler item.MouseLeave, AddressOf Menu_MouseLeave
                Next

                AddHandler myMenu.Closed, Sub(s, ev)
                                              BeginInvoke(New MethodInvoker(Sub()
                                                                                myMenu.Dispose()
                                                                                itemFont.Dispose()
                                                                            End Sub))
                                          End Sub

                Dim clientLocation = pb.ClientRectangle.Location
                ' Places the menu 10 pixels right of and 25 pixels below the picture's top-left
                ' corner.
                myMenu.Location = New Point(clientLocation.X + 10, clientLocation.Y + 25)
                myMenu.Show(pb, myMenu.Location)
            End If
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Matches the clicked item's text against Lng.Context, so the texts must be the same ones used
    ''' when the menu was built.
    ''' </summary>
    Private Sub ImgPalletMenuChoice(sender As Object, e As EventArgs)
        Try
            Dim item As ToolStripMenuItem = sender
            If item.Text.Equals(Lng.Context(1)) Then
                Dim dlg As DlgResult = LoadImageByOFD()
                ' The chosen file path is stored on the current pallet and the image is loaded
                ' from that path.
                If dlg.Result = DialogResult.OK Then
                    MultiPallet.CurPallet.Image = dlg.File
                    PbImage.Image = GetImageFromFile(MultiPallet.CurPallet.Image)
                End If
            ElseIf item.Text.Equals(Lng.Context(2)) Then
                ' Clearing sets both the stored path and the displayed image to Nothing.
                MultiPallet.CurPallet.Image = Nothing
                PbImage.Image = Nothing
            End If
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the first row whose cell in column colName holds a text, e.g. the first list row
    ''' with a barcode; Nothing when no row has one or when an error is logged.
    ''' </summary>
    Private Function DgvRow(ByVal dgv As DataGridView, ByVal colName As String) As DataGridViewRow
        Try
            Return dgv.Rows.Cast(Of Object).Select(Function(r) DirectCast(r, DataGridViewRow)).Where(Function(r) Not String.IsNullOrEmpty(r.Cells(colName).Value?.ToString)).FirstOrDefault
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
        Return Nothing
    End Function

    Private Sub DgvMultiPallet_CellMouseDown(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs) Handles DgvMultiPallet.CellMouseDown
        Dim dgv As DataGridView = sender
        Try
            ' Clicking the current pallet's row, i.e. row PalletNumber - 1, does nothing; for
            ' pallet 3 that is row 2.
            If e.RowIndex > -1 AndAlso dgv.RowCount > 0 AndAlso Not e.RowIndex = MultiPallet.CurPallet.PalletNumber - 1 Then
                ' Must run before ChangePallet, because it reads the form and grid that still show
                ' the old pallet.
                SavePreviewValues()
                ChangePallet(dgv, e.RowIndex)
            End If
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub DgvMultiPallet_CellMouseEnter(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles DgvMultiPallet.CellMouseEnter
        Dim dgv As DataGridView = sender
        Try
            ' Tooltips are enabled only while the pointer is over the PalletName or StartCode
            ' column, so other cells show none.
            If e.RowIndex > -1 AndAlso dgv.RowCount > 0 Then
                If MultiPallet.Pallets?.Count > 0 Then
                    If Not MultiPallet.Pallets(0) Is Nothing Then
                        Dim indexPallet As Integer = dgv.Columns("PalletName").Index
                        Dim indexStartCode As Integer = dgv.Columns("StartCode").Index

                        dgv.ShowCellToolTips = If(e.ColumnIndex = indexPallet Or e.ColumnIndex = indexStartCode, True, False)
                    End If
                End If
            End If
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Supplies the routine path for PalletName cells and the scan code for StartCode cells, taking
    ''' the pallet at the row's index in Pallets.
    ''' </summary>
    Private Sub DgvMultiPallet_CellToolTipTextNeeded(ByVal sender As Object, ByVal e As DataGridViewCellToolTipTextNeededEventArgs) Handles DgvMultiPallet.CellToolTipTextNeeded
        Dim dgv As DataGridView = sender
        Try
            If e.RowIndex > -1 AndAlso dgv.RowCount > 0 Then
                If MultiPallet.Pallets?.Count > 0 Then
                    If Not MultiPallet.Pallets(0) Is Nothing Then
                        Dim indexPallet As Integer = dgv.Columns("PalletName").Index
                        Dim indexStartCode As Integer = dgv.Columns("StartCode").Index
                        Dim pallet As Multi.ClsPallets = MultiPallet.Pallets(e.RowIndex)
                        Dim cell = dgv.Item(e.ColumnIndex, e.RowIndex)
                        If e.ColumnIndex = indexPallet Then
                            e.ToolTipText = pallet.Routine
                        ElseIf e.ColumnIndex = indexStartCode Then
                            e.ToolTipText = pallet.ScanCode
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub ChangePallet(ByVal dgv As DataGridView, ByVal index As Integer)
        Try
            ' Layout suspension and hiding run only when called off the UI thread.
            If InvokeRequired Then
                Invoke(Sub()
                           TlpMultiPallet.SuspendLayout()
                           TlpMultiPallet.Visible = False
                       End Sub)
            End If
            ' The grid row index is used directly as the list index.
            MultiPallet.CurPallet = MultiPallet.Pallets(index)
            If Not MultiPallet.CurPallet Is Nothing Then

                Dim indexStartOffset As Integer = dgv.Columns("StartOffset").Index
                Dim indexPallet As Integer = dgv.Columns("PalletName").Index
                Dim cell As DataGridViewCell = dgv(indexPallet, index)

                SetPalletValues(index)

                ' The PalletName cell is selected unless the current cell lies in the StartOffset
                ' column, so an edit there keeps its selection.
                If Not dgv.CurrentCell.ColumnIndex = indexStartOffset Then
                    dgv.SuspendLayout()
                    dgv.ClearSelection()
                    cell.Selected = True
                    dgv.ResumeLayout()
                End If
            End If
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Es werden die vorherigen Werte, die im letzten Formular stehen, zugewiesen.
    ''' </summary>
    Private Sub SavePreviewValues()
        ' Each value is checked with TryParse and then parsed again; empty or unparsable text
        ' stores 0.
        Try
            Dim myDouble As Double
            Dim myInteger As Integer
            Dim curPallet As Multi.ClsPallets = MultiPallet.CurPallet
            If Not curPallet Is Nothing Then
                curPallet.StartOffset.X = If(Double.TryParse(tbx_StartOffsetX.Text, myDouble), Double.Parse(tbx_StartOffsetX.Text), 0)
                curPallet.StartOffset.Y = If(Double.TryParse(tbx_StartOffsetY.Text, myDouble), Double.Parse(tbx_StartOffsetY.Text), 0)
                curPallet.StartOffset.Z = If(Double.TryParse(tbx_StartOffsetZ.Text, myDouble), Double.Parse(tbx_StartOffsetZ.Text), 0)

                ' The axes come from labels, not from text boxes.
                curPallet.Columns.Axis = Lbl_SpannplatzRichtung.Text
                curPallet.Rows.Axis = Lbl_ReihenRichtung.Text

                curPallet.Columns.Count = If(Integer.TryParse(tbx_SpannplatzRichtungAnzahlDerVersaetze.Text, myInteger), Integer.Parse(tbx_SpannplatzRichtungAnzahlDerVersaetze.Text), 0)
                curPallet.Rows.Count = If(Integer.TryParse(tbx_ReihenRichtungAnzahlDerVersaetze.Text, myInteger), Integer.Parse(tbx_ReihenRichtungAnzahlDerVersaetze.Text), 0)

                curPallet.Columns.Offset = If(Double.TryParse(tbx_SpannplatzRichtungOffset.Text, myDouble), Double.Parse(tbx_SpannplatzRichtungOffset.Text), 0)
                curPallet.Rows.Offset = If(Double.TryParse(tbx_ReihenRichtungOffset.Text, myDouble), Double.Parse(tbx_ReihenRichtungOffset.Text), 0)

                ' The grid must still show this pallet, since the Place list is recomputed from it
                ' for index PalletNumber - 1.
                curPallet.Place = Mdl_MultiPalletHelper.CalculatedPlaces(dgvFictureAssignment, MultiPallet.CurPallet.PalletNumber - 1)
            End If
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the pallet at index into every control and the place grid; with index -1 or no pallets
    ''' the controls fall back to defaults. Handlers are removed first and restored in Finally even
    ''' after an error.
    ''' </summary>
    Public Sub SetPalletValues(ByVal index As Integer)
        Try
            RegisterKarten.SuspendLayout()
            RemovePalletHandlers()

            If index > -1 AndAlso MultiPallet.Pallets?.Count > 0 Then
                Dim curPallet As Multi.ClsPallets = MultiPallet.Pallets(index)

                lbl_AusgewaehltesProgramm.Text = curPallet.Routine
                RemoveHandler cbx_ListeDerExtAusrichtungen.SelectedIndexChanged, AddressOf Cbx_ListeDerExtAusrichtungen_SelectedIndexChanged
                cbx_ListeDerExtAusrichtungen.Text = curPallet.Alignment
                AddHandler cbx_ListeDerExtAusrichtungen.SelectedIndexChanged, AddressOf Cbx_ListeDerExtAusrichtungen_SelectedIndexChanged

                ' Numbers are converted implicitly to text here and read back with TryParse in
                ' SavePreviewValues.
                tbx_StartOffsetX.Text = curPallet.StartOffset.X
                tbx_StartOffsetY.Text = curPallet.StartOffset.Y
                tbx_StartOffsetZ.Text = curPallet.StartOffset.Z

                Lbl_SpannplatzRichtung.Text = curPallet.Columns.Axis 'X
                Lbl_ReihenRichtung.Text = curPallet.Rows.Axis      'Y

                tbx_SpannplatzRichtungAnzahlDerVersaetze.Text = curPallet.Columns.Count
                tbx_ReihenRichtungAnzahlDerVersaetze.Text = curPallet.Rows.Count

                tbx_SpannplatzRichtungOffset.Text = curPallet.Columns.Offset
                tbx_ReihenRichtungOffset.Text = curPallet.Rows.Offset

                tbx_AnzahlDerTeile.Text = curPallet.Place.Count
                tbx_AktuellerLauf.Text = 1

                AktuelleWerteUebernahme()
                ' The ini file is rewritten on every pallet load, before the place grid is
                ' rebuilt.
                OverridePalletReleaseIni(curPallet)
                CreateFictureAssignmentDGV(-1, -1)
                ' The status of the fixture places is applied only while no measurement job is
                ' running.
                If MessauftragLaeuft = False Then
                    StatusFixturePlaces()
                End If
                SizeRowsColsFictureAssignment()

                If dgvFictureAssignment.Visible = False Then ShowPallets()

                Dim strImagePath As String = Path.Combine(APPSetting.FolderAlleUserEinstellungen, "Files\PalletPictures")
                Dim strImage As String = Nothing
                ' While not measuring, a place with Result 1, 2 or 3 shows green.png, yellow.png
                ' or red.png and passes -1 when released or its Result when blocked; every other
                ' case shows the released or blocked picture. ShowImageFromFile takes column
                ' first, SetPictureInFictureBox row first.
                For Each plc In curPallet.Place
                    Dim pics As String = If(plc.Use, "FreeForMeasure", "BlockedForMeasure")
                    If APPSetting.WirdGemessen = False Then
                        If plc.Result > 0 Then
                            Select Case plc.Result
                                Case 1
                                    strImage = Path.Combine(strImagePath, "green.png")
                                Case 2
                                    strImage = Path.Combine(strImagePath, "yellow.png")
                                Case 3
                                    strImage = Path.Combine(strImagePath, "red.png")
                            End Select
                            ShowImageFromFile(dgvFictureAssignment, plc.Col, plc.Row, strImage, If(plc.Use, -1, plc.Result))
                        Else
                            SetPictureInFictureBox(plc.Row, plc.Col, pics)
                        End If
                    Else
                        SetPictureInFictureBox(plc.Row, plc.Col, pics)
                    End If
                Next

                PbImage.Image = GetImageFromFile(curPallet.Image)
            Else
                lbl_AusgewaehltesProgramm.Text = "..."
                cbx_ListeDerExtAusrichtungen.SelectedIndex = 0

                ' Default state shown when no pallet can be loaded.
                tbx_StartOffsetX.Text = 0
                tbx_StartOffsetY.Text = 0
                tbx_StartOffsetZ.Text = 0

                Lbl_SpannplatzRichtung.Text = "X"
                Lbl_ReihenRichtung.Text = "Y"

                tbx_SpannplatzRichtungAnzahlDerVersaetze.Text = 0
                tbx_ReihenRichtungAnzahlDerVersaetze.Text = 0

                tbx_SpannplatzRichtungOffset.Text = 0
                tbx_ReihenRichtungOffset.Text = 0
                CreateFictureAssignmentDGV(-1, -1)
                PbImage.Image = Nothing
            End If
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        Finally
            AddPalletHandlers()
            RegisterKarten.ResumeLayout()
        End Try
    End Sub

    Private Sub DgvMultiPallet_SelectionChanged(ByVal sender As Object, ByVal e As EventArgs) Handles DgvMultiPallet.SelectionChanged
    End Sub

    ''' <summary>
    ''' Makes the newly added row's pallet current, which requires Pallets to already hold it at the
    ''' same index.
    ''' </summary>
    Private Sub DgvMultiPallet_RowsAdded(ByVal sender As Object, ByVal e As DataGridViewRowsAddedEventArgs) Handles DgvMultiPallet.RowsAdded
        ChangeTlpAndDgvHeight()
        MultiPallet.CurPallet = MultiPallet.Pallets(e.RowIndex)
    End Sub

    Private Sub DgvMultiPallet_RowsRemoved(ByVal sender As Object, ByVal e As DataGridViewRowsRemovedEventArgs) Handles DgvMultiPallet.RowsRemoved
        Dim dgv As DataGridView = sender
        Try
            ChangeTlpAndDgvHeight()
            ' The current pallet follows the current cell; removing the last row clears the
            ' current pallet, the name, the file path and the name box.
            If dgv.RowCount > 0 Then
                If Not dgv.CurrentCell Is Nothing AndAlso MultiPallet.Pallets.Count > 0 Then
                    MultiPallet.CurPallet = MultiPallet.Pallets(dgv.CurrentCell.RowIndex)
                End If
            ElseIf MultiPallet IsNot Nothing Then
                MultiPallet.CurPallet = Nothing
                MultiPallet.Name = Nothing
                MultiPallet.FilePath = Nothing
                TbMultiPalletName.Text = Nothing
            End If
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub ChangeTlpAndDgvHeight()
        ' Heights are adjusted only once a MultiPallet object exists.
        If Not MultiPallet Is Nothing Then
            Mdl_MultiPalletHelper.TlpMultiPalletHeight(TlpMultiPallet, DgvMultiPallet)
            SizeRowsColsFictureAssignment()
        End If
    End Sub


    ''' <summary>
    ''' Delete removes the current cell's row, making the grid writable only for the removal and
    ''' then restoring its previous ReadOnly state.
    ''' </summary>
    Private Sub DgvMultiPallet_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles DgvMultiPallet.KeyDown
        Try
            Dim dgv As DataGridView = sender
            Dim readOnlyStatus As Boolean = dgv.ReadOnly
            If e.KeyCode = Keys.Delete Then
                If Not dgv.SelectedCells Is Nothing Then
                    dgv.ReadOnly = False
                    dgv.Rows.RemoveAt(dgv.CurrentCell.RowIndex)
                    dgv.ReadOnly = readOnlyStatus

                    ' Saving is possible only while rows remain.
                    PbSaveMultiPallet.Enabled = If(dgv.RowCount > 0, True, False)
                    butStartPalletRun.Visible = ShowPlayButton()
                    Dim pallNr As Integer = If(Not dgv.CurrentCell Is Nothing, dgv.CurrentCell.RowIndex, -1)
                    ' Renumbers the pallets 1 to n so PalletNumber - 1 equals the row index again;
                    ' after deleting the second of three, the former third becomes number 2.
                    For i As Integer = 0 To (MultiPallet.Pallets.Count - 1)
                        MultiPallet.Pallets(i).PalletNumber = i + 1
                    Next
                    If MultiPallet.Pallets.Count > 0 Then
                        MultiPallet.CurPallet = MultiPallet.Pallets(pallNr)
                    Else
                        MultiPallet.CurPallet = Nothing
                    End If
                    ' Loads the pallet at the new current row, or the default state when pallNr is
                    ' -1.
                    SetPalletValues(pallNr)
                End If
            End If
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub
#End Region

End Class
