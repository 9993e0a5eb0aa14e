Imports System.ComponentModel
Imports System.Globalization
Imports System.IO
Imports System.Text
Imports System.Threading
Imports PCDMIS_OI.PalletRun
Imports PCDMIS_OI.PalletRun.Multi
Imports PCDMIS_OI.PalletRun.Mdl_MultiPalletHelper
Imports PCDMIS_OI.Utils

''' <summary>
''' Collects, for each pallet of a multi-pallet run, the variable values per clamping place and the
''' checked areas, then writes them to each pallet's value file. The pallet combo box drives
''' everything: on each selection change the grid of the previous pallet is copied into userValues,
''' and LoadPallet rebuilds both grids, from the cached userValues entry or, on the first visit or a
''' default load, from the pallet's config file plus its temp value file or .default file.
''' userValues, possiblePallets and the combo box share one index space. Grid edits, context menus
''' and key handling all act on DgvVariables through the shared fields curCell, oldCell, dgVarCell
''' and firstVisibleColumn. BtnLoadDefault's enabled state records whether values differ from what
''' was loaded. On the last pallet the Next button saves the grid, writes every pallet's file and
''' closes with OK, while Set Default writes one pallet's file and copies it beside the routine as
''' .default.
''' </summary>
Partial Public Class FrmVariablesMultiPallet
    ''' <summary>
    ''' Runs only the designer setup. The Load handler reads possiblePallets and rect, which only
    ''' the overload below assigns.
    ''' </summary>
    Sub New()
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()
        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
    End Sub

    ''' <summary>
    ''' possiblePt fixes how many pallets there are and the order of userValues and CbPallets;
    ''' rectangle gives the bounds applied in ResizeForm when the form loads.
    ''' </summary>
    Sub New(ByRef mp As PalletRun.Multi, possiblePt As BindingList(Of ClsPallets), rectangle As ClsRectangle)
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()
        Me.mp = mp
        rect = rectangle
        possiblePallets = possiblePt
        ' Runs right after InitializeComponent so that the designer row sizes (40, 40, 48 %, 35,
        ' 25 %, 27 %) are captured before ResizeTlpRows or the image toggle change them;
        ' ResizeTlpRows restores rows from this list.
        TlpRowsHeight(Me.TlpConfigurePallet)
    End Sub

    Private mp As PalletRun.Multi
    Private rect As ClsRectangle
    Private possiblePallets As BindingList(Of ClsPallets)
    ''' <summary>
    ''' The pallet now shown in the grids. It is Nothing until the first selection, so the first
    ''' SelectedIndexChanged has no earlier pallet to save.
    ''' </summary>
    Private selectedPallet As ClsPallets
    ''' <summary>
    ''' One entry per possiblePallets index. An entry whose Variables or Areas list is empty counts
    ''' as not yet loaded, which makes GetVariables and GetAreas build it from the config file.
    ''' </summary>
    Private userValues As BindingList(Of ClsUserValues)
    Private imgMaximized As Boolean
    ''' <summary>
    ''' Grid column of the first clamping place in use. Column 0 holds the variable names, so place
    ''' i sits in column i + 1. A value of 0 means none was found, and several handlers raise it to
    ''' 1 before use.
    ''' </summary>
    Private firstVisibleColumn As Integer
    ''' <summary>
    ''' Original column widths and row heights of TlpConfigurePallet, kept only while the image is
    ''' maximized; Nothing otherwise.
    ''' </summary>
    Private tlpGrid As TlpHelper
    ''' <summary>
    ''' Position and formatted text of a place cell taken before an edit; CheckCanLoadDefault
    ''' compares the cell against it. Col = -1 marks that nothing has been captured yet.
    ''' </summary>
    Private dgVarCell As DgvCell
    ''' <summary>
    ''' The cell that the context menus, count-up and keyboard navigation act on. MouseDown, KeyDown
    ''' and SelectionChanged set it.
    ''' </summary>
    Private curCell As DataGridViewCell
    ''' <summary>
    ''' Last cell the grid left, or the cell where Enter was pressed; KeyUp compares its row to
    ''' decide on the jump to the next place column.
    ''' </summary>
    Private oldCell As DataGridViewCell
    ''' <summary>
    ''' Designer row sizes of TlpConfigurePallet by row index; percent rows keep their percent
    ''' number, e.g. 48.
    ''' </summary>
    Private tlpRows As List(Of Integer)
    Private tTip As ToolTip

    ''' <summary>
    ''' Snapshot of a grid cell's row, column and text, used to detect whether an edit changed the
    ''' value.
    ''' </summary>
    Public Class DgvCell
        Public Property Row As Integer
        Public Property Col As Integer
        Public Property Value As String
    End Class

#Region "Form"
    ''' <summary>
    ''' The order matters. Labeling creates tTip, and userValues is built before CbPallets gets its
    ''' data source, because binding and setting SelectedIndex can raise SelectedIndexChanged, which
    ''' reads both while loading the first pallet.
    ''' </summary>
    Private Sub FrmVariablesMultiPallet_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            ResizeForm()
            Labeling()
            dgVarCell = New DgvCell
            dgVarCell.Col = -1
            dgVarCell.Row = -1
            userValues = New BindingList(Of ClsUserValues)()
            For i = 0 To possiblePallets.Count - 1
                ' Empty lists, not Nothing, so that the Count checks in GetVariables and GetAreas
                ' treat each pallet as not yet loaded.
                userValues.Add(New ClsUserValues With {.Variables = New BindingList(Of ClsVariable), .Areas = New BindingList(Of ClsArea)})
            Next

            ' Setting defaults is allowed only when Freigabe is true; loading defaults is not
            ' gated here.
            BtnSetDefault.Enabled = Freigabe
            With CbPallets
                .DisplayMember = "PalletName"
                .DataSource = New BindingSource(possiblePallets, Nothing)
                If .Items.Count > 0 Then
                    ' The box is sized to the longest routine file name without extension, taken
                    ' as the last item after sorting by length, plus the box height for the drop
                    ' arrow. For example, a 140 px text in a 30 px high box gives a width of 170
                    ' px.
                    Dim textSize As Size = TextRenderer.MeasureText(possiblePallets.Select(Function(x) Path.GetFileNameWithoutExtension(x.Routine)).OrderBy(Function(x) x.Length).Last, .Font)
                    .Size = New Size(textSize.Width + .Size.Height, .Size.Height)
                    ' Selecting index 0 loads the first pallet through
                    ' CbPallets_SelectedIndexChanged.
                    .SelectedIndex = 0
                End If
            End With

            Dim tlp = Tlp1
            Dim iNext = tlp.GetColumn(BtNext)
            Dim iCancel = tlp.GetColumn(BtCancel)
            ' Next and Cancel columns are sized to their localized texts: text width + 10 + four
            ' times the left margin. For example, a 60 px text with a margin of 3 gives 60 + 10 +
            ' 12 = 82 px.
            Dim sizeNext = TextRenderer.MeasureText(Lng.PalettenlaufWerteDerVariablen(2), BtNext.Font)
            Dim sizeCancel = TextRenderer.MeasureText(Lng.PalettenlaufWerteDerVariablen(3), BtCancel.Font)
            tlp.ColumnStyles(iNext).Width = sizeNext.Width + 10 + BtNext.Margin.Left * 4
            tlp.ColumnStyles(iCancel).Width = sizeCancel.Width + 10 + BtCancel.Margin.Left * 4
            mdlFunktionenBerechnungen.DoubleBuffered(tlp, True)
            mdlFunktionenBerechnungen.DoubleBuffered(Me.TlpConfigurePallet, True)
            ' Both grids get the same fonts. The font is set on every style level so that no level
            ' keeps the designer font and rows do not mix sizes.
            For Each dgv In {DgvVariables, DgvAreas}
                DgvFormat(dgv)
                Dim cellFont = New Font("Open Sans", 9.75!, FontStyle.Regular)
                dgv.Font = cellFont
                dgv.DefaultCellStyle.Font = cellFont
                dgv.RowsDefaultCellStyle.Font = cellFont
                dgv.RowHeadersDefaultCellStyle.Font = cellFont
                dgv.RowTemplate.DefaultCellStyle.Font = cellFont
                dgv.AlternatingRowsDefaultCellStyle.Font = cellFont
                dgv.ColumnHeadersDefaultCellStyle.Font = New Font("Open Sans", 11.25!, FontStyle.Bold)
                dgv.DefaultCellStyle.Padding = New Padding(3, 0, 3, 0)
                mdlFunktionenBerechnungen.DoubleBuffered(dgv, True)
            Next

            Dim lb = Me.LbDefaultLoaded
            Dim bSet = Me.BtnSetDefault
            Dim bLoad = Me.BtnLoadDefault

            ' Places the two buttons right to left in front of the "default loaded" label. Each X
            ' is the right-hand neighbour's X minus the button width, twice the left margin and
            ' twice the border. For example, label X 939, width 111, margin 4 and border 1 give
            ' 939 − 111 − 8 − 2 = 818.
            bLoad.Location = New Point(lb.Location.X - bLoad.Size.Width - bLoad.Margin.Left * 2 - bLoad.FlatAppearance.BorderSize * 2, bLoad.Location.Y)
            bSet.Location = New Point(bLoad.Location.X - bSet.Size.Width - bSet.Margin.Left * 2 - bSet.FlatAppearance.BorderSize * 2, bSet.Location.Y)

            ' Switching TopMost on and then off brings the dialog to the front without leaving it
            ' above other windows afterwards.
            Me.TopMost = True
            Thread.Sleep(10)
            Me.TopMost = False
        Catch ex As Exception
            ' Errors are logged with their stack trace and the dialog still opens, possibly
            ' without a loaded pallet.
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Negative left or top values are clamped to 0 so the dialog starts on screen; width and
    ''' height are taken from the rectangle as they are.
    ''' </summary>
    Private Sub ResizeForm()
        Me.Left = If(rect.Left < 0, 0, rect.Left)
        Me.Top = If(rect.Top < 0, 0, rect.Top)
        Me.Width = rect.Width
        Me.Height = rect.Height
    End Sub

    Private Sub Labeling()
        Try
            BtBack.Text = " << "
            ' With a single pallet, Next is the finish button from the start and shows the text of
            ' index 2 instead of the arrows; CbPallets_SelectedIndexChanged later sets the same
            ' rule per pallet.
            BtNext.Text = If(possiblePallets.Count > 1, " >> ", Lng.PalettenlaufWerteDerVariablen(2))
            BtCancel.Text = Lng.PalettenlaufWerteDerVariablen(3)
            LbAreas.Text = Lng.PalettenlaufWerteDerVariablen(9)
            LbVariables.Text = Lng.PalettenlaufWerteDerVariablen(10)
            BtnSetDefault.Text = Lng.PalettenlaufWerteDerVariablen(18)
            BtnLoadDefault.Text = Lng.PalettenlaufWerteDerVariablen(19)
            LbDefaultLoaded.Text = Lng.PalettenlaufWerteDerVariablen(20)
            LbPalletAssignmentChanged.Text = Lng.PalettenlaufWerteDerVariablen(21)
            ' tTip must exist before the first pallet is selected, because
            ' CbPallets_SelectedIndexChanged sets tooltips on it.
            tTip = New ToolTip()
            tTip.ShowAlways = True
            tTip.InitialDelay = 500
            tTip.SetToolTip(BtBack, Lng.PalettenlaufWerteDerVariablen(22))
            tTip.SetToolTip(BtNext, If(possiblePallets.Count > 1, Lng.PalettenlaufWerteDerVariablen(23), Lng.PalettenlaufWerteDerVariablen(2)))
            tTip.SetToolTip(BtCancel, Lng.PalettenlaufWerteDerVariablen(24))
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub TlpRowsHeight(tlp As TableLayoutPanel)
        tlpRows = New List(Of Integer)
        ' RowStyle.Height is a Single and is narrowed to Integer here, so a fractional size would
        ' be rounded.
        For i = 0 To tlp.RowCount - 1
            tlpRows.Add(tlp.RowStyles(i).Height)
        Next
    End Sub

    ''' <summary>
    ''' Lets only digits, comma, period and backspace into the count-up offset box; every other key,
    ''' including the minus sign, is swallowed, so no negative offset can be typed.
    ''' </summary>
    Public Sub TbOffset_KeyPress(sender As Object, e As KeyPressEventArgs)
        If e.KeyChar <> vbBack Then
            Select Case Asc(e.KeyChar)
                Case 8, 44, 46
                Case 48 To 57
                Case Else
                    e.Handled = True
            End Select
        End If
    End Sub

    Private Sub TbOffset_TextChanged(sender As Object, e As EventArgs)
        Try
            Dim valOffset = DirectCast(sender, ToolStripTextBox).Text
            ' A comma is turned into a period before parsing, so "2,5" is parsed as "2.5".
            Dim valOffsetTemp = valOffset.Replace(","c, "."c)
            Dim myNumber As Double

            If Double.TryParse(valOffsetTemp, NumberStyles.Float, CultureInfo.InvariantCulture, myNumber) Then
                Dim zw As Double = myNumber
                ' Only positive numbers replace the stored offset; zero, empty or unparseable text
                ' leaves the previous setting in place.
                If zw > 0 Then
                    APPSetting.OffsetWertZumHochzaehlen = zw
                End If
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub ComboBoxEinstellungen_Click(sender As Object, e As EventArgs)
        Try
            Dim cbv = DirectCast(sender, ToolStripComboBox)
            ' Stores the tab direction as the list index: 0 is the first item added (text 16) and
            ' 1 the second (text 15). DgvVariables_KeyDown branches on these two values.
            APPSetting.TabRichtungVariablenPalettenlauf = cbv.SelectedIndex
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Handles the right-click menu items by comparing each item's caption with the localized
    ''' texts, so captions and Lng strings must match exactly. bChanged collects whether any cell
    ''' really changed and drives BtnLoadDefault at the end.
    ''' </summary>
    Private Sub ContextMenuEinstellungen_Click(sender As Object, e As EventArgs)
        Try
            Dim bChanged = False
            Dim mnuItem = DirectCast(sender, ToolStripMenuItem)
            Dim cell As DataGridViewCell = Nothing
            With DgvVariables
                ' Count-up: every visible place column to the right of curCell gets the last
                ' visible value to its left plus the offset. For example, curCell in column 1
                ' holds 10, the offset is 0.5 and columns 2 and 3 are visible: column 2 becomes
                ' 10.5, then column 3 becomes 10.5 + 0.5 = 11.
                If mnuItem.Text = Lng.PalettenlaufWerteDerVariablen(12) Then 'hochzählen
                    Dim val = CStr(curCell.Value)
                    For i = curCell.ColumnIndex + 1 To .Columns.Count - 1
                        If .Item(i, curCell.RowIndex).Visible Then
                            Dim result = CDbl(GetLastValue(curCell.ColumnIndex, i)) + CDbl(APPSetting.OffsetWertZumHochzaehlen)
                            cell = .Item(i, curCell.RowIndex)
                            If cell IsNot Nothing Then
                                If Not cell.Value?.ToString().Equals(result.ToString()) Then
                                    bChanged = True
                                End If
                                cell.Value = result
                            End If
                        End If
                    Next
                ElseIf LetzteSpalte > 0 Then
                    If mnuItem.Text.Equals(Lng.PalettenlaufWerteDerVariablen(7)) Then ' Spaltenauswahl
                        ' The column selection form is shown modeless and works on DgvVariables
                        ' directly.
                        Dim sp As New FrmSpaltenauswahl(DgvVariables)
                        sp.Show()
                    ElseIf mnuItem.Text.Equals(Lng.PalettenlaufWerteDerVariablen(8)) Then 'Restliche Zeile Füllen
                        ' Takes each row's text from the last clicked column and writes it into
                        ' every visible place column of that row, for all rows.
                        Dim rows = DgvVariables.Rows.OfType(Of DataGridViewRow).Select(Function(x) x.Cells(LetzteSpalte).FormattedValue.ToString).ToList
                        For i = 1 To DgvVariables.ColumnCount - 1
                            If DgvVariables.Columns(i).Visible Then
                                For j = 0 To DgvVariables.RowCount - 1
                                    cell = DgvVariables.Item(i, j)
                                    If cell IsNot Nothing Then
                                        If Not cell.FormattedValue.Equals(rows(j)) Then
                                            bChanged = True
                                        End If
                                        cell.Value = rows(j)
                                    End If
                                Next
                            End If
                        Next

                    ElseIf mnuItem.Text.Equals(Lng.PalettenlaufWerteDerVariablen(17)) Then 'Restliche Spalte Füllen
                        ' Copies curCell's value into every visible place column of the same row.
                        Dim currentCellValue = CStr(DgvVariables(curCell.ColumnIndex, curCell.RowIndex).Value)
                        For i = 1 To DgvVariables.ColumnCount - 1
                            If DgvVariables.Columns(i).Visible Then
                                cell = DgvVariables.Item(i, curCell.RowIndex)
                                If cell IsNot Nothing Then
                                    If Not cell.Value?.ToString().Equals(currentCellValue) Then
                                        bChanged = True
                                    End If
                                    cell.Value = currentCellValue
                                End If
                            End If
                        Next
                    End If
                End If
            End With
            ' Enabled when a cell actually changed. The button's EnabledChanged handler then
            ' updates the "default loaded" label.
            If bChanged Then BtnLoadDefault.Enabled = True
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Handles a preselection menu item. The caption of text 13 clears the cell, and any other
    ''' caption becomes the cell value. Picking on the first visible place column also copies the
    ''' value along the row when the variable is flagged ForAll.
    ''' </summary>
    Private Sub ContextMenuDGV_Click(sender As Object, e As EventArgs)
        Try
            Dim mnuItem = DirectCast(sender, ToolStripMenuItem)
            With DgvVariables
                curCell.Value = If(mnuItem.Text.Equals(Lng.PalettenlaufWerteDerVariablen(13)), "", mnuItem.Text)
                .CurrentCell = curCell
                ' firstVisibleColumn is 0 when no place is in use or no pallet has loaded yet; 1
                ' is then taken as the first place column.
                If firstVisibleColumn <= 0 Then firstVisibleColumn = 1
                If curCell.ColumnIndex = firstVisibleColumn Then
                    SetForAll(DgvVariables, .CurrentCell.RowIndex, .CurrentCell.ColumnIndex)
                End If
            End With
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub Menu_MouseMove(sender As Object, e As EventArgs)
        Dim mnuItem = DirectCast(sender, ToolStripMenuItem)
        ' Hovered menu items are drawn bold with the adjusted light colour, and Menu_MouseLeave
        ' reverses this.
        mnuItem.ForeColor = AdjustColor(Color.White, Nothing, Nothing)
        mnuItem.Font = New Font(mnuItem.Font, FontStyle.Bold)
    End Sub

    Private Sub Menu_MouseLeave(sender As Object, e As EventArgs)
        Dim mnuItem = DirectCast(sender, ToolStripMenuItem)
        mnuItem.ForeColor = AdjustColor(Color.Black, Nothing, Nothing)
        mnuItem.Font = New Font(mnuItem.Font, FontStyle.Regular)
    End Sub
#End Region

#Region "Bild"
    ''' <summary>
    ''' Uses the pallet's own image file when it exists and otherwise the file found from the
    ''' routine. It returns Nothing when neither exists or reading fails, and LoadPallet then
    ''' collapses the image row.
    ''' </summary>
    Private Function PalletImage(pallet As ClsPallets) As Image
        Dim imgPallet As Image = Nothing
        Try

            Dim imgPath = If(File.Exists(pallet.Image), pallet.Image, ImageFileRoutineBased(pallet.Routine))
            If imgPath IsNot Nothing AndAlso File.Exists(imgPath) Then
                Using fs = New FileStream(imgPath, FileMode.Open, FileAccess.Read)
                    ' The decoded image is copied into a new Bitmap so it stays usable after the
                    ' stream is closed at End Using.
                    Using src = Image.FromStream(fs)
                        imgPallet = New Bitmap(src)
                    End Using
                End Using
            End If

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try

        Return imgPallet
    End Function

    ''' <summary>
    ''' Each click toggles between the image filling the whole panel and the normal layout. The
    ''' first click stores every column width and row height in tlpGrid and sets all other rows and
    ''' columns to 0. The next click restores the stored sizes and clears tlpGrid. The combo box is
    ''' hidden while the image is maximized.
    ''' </summary>
    Private Sub PbPalletImage_Click(sender As Object, e As EventArgs) Handles PbPalletImage.Click
        Dim tlp As TableLayoutPanel = Me.TlpConfigurePallet
        Dim pb = DirectCast(sender, PictureBox)
        Try
            Dim cellPos = tlp.GetCellPosition(pb)
            ' The picture is hidden and the layout suspended while sizes change, and both are
            ' restored in Finally even if an error occurs.
            pb.Visible = False
            tlp.SuspendLayout()
            If tlpGrid Is Nothing Then
                tlpGrid = New TlpHelper With {
                    .Row = New List(Of TlpCells)(),
                    .Col = New List(Of TlpCells)()
                }
                For i As Integer = 0 To tlp.ColumnCount - 1
                    Dim c As New TlpCells With {
                        .Index = i,
                        .Original = CInt(tlp.ColumnStyles(i).Width)
                    }
                    c.Show = c.Original > 0
                    tlpGrid.Col.Add(c)
                Next
                For i As Integer = 0 To tlp.RowCount - 1
                    Dim c As New TlpCells With {
                        .Index = i,
                        .Original = CInt(tlp.RowStyles(i).Height)
                    }
                    c.Show = c.Original > 0
                    tlpGrid.Row.Add(c)
                Next
            End If

            If Not imgMaximized Then
                For i As Integer = 0 To tlp.ColumnCount - 1
                    If i <> cellPos.Column Then
                        tlp.ColumnStyles(i).Width = 0
                    End If
                Next
                For i As Integer = 0 To tlp.RowCount - 1
                    If i <> cellPos.Row Then
                        tlp.RowStyles(i).Height = 0
                    End If
                Next
            Else
                For i As Integer = 0 To tlpGrid.Col.Count - 1
                    tlp.ColumnStyles(i).Width = tlpGrid.Col(i).Original
                Next
                For i As Integer = 0 To tlpGrid.Row.Count - 1
                    tlp.RowStyles(i).Height = tlpGrid.Row(i).Original
                Next
                ' Clearing the snapshot makes the next maximize capture the sizes current at that
                ' moment, including changes made by ResizeTlpRows in between.
                tlpGrid = Nothing
            End If
            imgMaximized = Not imgMaximized
            CbPallets.Visible = Not imgMaximized
        Catch ex As Exception
            WriteError(ex.Message, False, False)
        Finally
            tlp.ResumeLayout()
            pb.Visible = True
        End Try
    End Sub

    ''' <summary>
    ''' Rows whose column-0 control is in the exclude list get height 0. Percent rows are then
    ''' re-split: 100 when a grid and the image are both excluded, 50 when one of the three is
    ''' excluded, and otherwise their designer value. Absolute rows always return to their designer
    ''' size. For example, with only the image excluded, rows 2 and 4 become 50, row 5 becomes 0 and
    ''' rows 0, 1 and 3 stay at 40, 40 and 35.
    ''' </summary>
    Private Sub ResizeTlpRows(exclude As Control())
        Dim tlp = Me.TlpConfigurePallet

        Dim varExcluded = exclude.Contains(DgvVariables)
        Dim areasExcluded = exclude.Contains(DgvAreas)
        Dim pictureExcluded = exclude.Contains(PbPalletImage)

        Try
            tlp.SuspendLayout()
            With tlp.RowStyles
                For i = 0 To tlp.RowCount - 1
                    Dim ctl = tlp.GetControlFromPosition(0, i)
                    ' The exclusion check comes first, so an excluded percent row gets 0 and not
                    ' 50 or 100.
                    If ctl IsNot Nothing AndAlso exclude.Contains(ctl) Then
                        Dim pos = tlp.GetCellPosition(ctl)
                        tlp.RowStyles(pos.Row).Height = 0
                    Else
                        If .Item(i).SizeType = SizeType.Percent Then
                            ' For example, with no areas and no image (LbAreas, DgvAreas and
                            ' PbPalletImage excluded), rows 3 to 5 become 0 and the variable
                            ' grid's row 2 gets 100.
                            If areasExcluded AndAlso pictureExcluded <> False Then
                                tlp.RowStyles(i).Height = 100
                            ElseIf varExcluded AndAlso pictureExcluded <> False Then
                                tlp.RowStyles(i).Height = 100
                            ElseIf varExcluded Then
                                tlp.RowStyles(i).Height = 50
                            ElseIf areasExcluded Then
                                tlp.RowStyles(i).Height = 50
                            ElseIf pictureExcluded Then
                                tlp.RowStyles(i).Height = 50
                            Else
                                tlp.RowStyles(i).Height = tlpRows(i)
                            End If
                        Else
                            tlp.RowStyles(i).Height = tlpRows(i)
                        End If
                    End If
                Next
            End With

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        Finally
            tlp.ResumeLayout()
        End Try
    End Sub
#End Region

#Region "Allgemeine Methoden"
    ''' <summary>
    ''' Height for a grid's row: column header plus all rows, capped at the form height divided by 3
    ''' when an image is shown and by 2.5 otherwise, plus a horizontal scroll bar, the top and
    ''' bottom margins and 3 px. For example, a 30 px header, 10 rows of 22 px, a form 661 px high
    ''' with an image, a 17 px scroll bar and 3 px margins give min(250, 220) + 17 + 3 + 3 + 3 =
    ''' 246.
    ''' </summary>
    Private Function TlpRowHeight(dgv As DataGridView) As Integer
        Try

            Dim colHeight = dgv.ColumnHeadersHeight
            Dim rowHeight = dgv.RowCount * dgv.RowTemplate.Height
            Dim scrollHeight = SystemInformation.HorizontalScrollBarHeight
            Dim divider = If(PbPalletImage.Image IsNot Nothing, 3, 2.5)
            Dim totalHeight As Integer = colHeight + rowHeight

            If totalHeight > CInt(Me.Height / divider) Then
                totalHeight = CInt(Me.Height / divider)
            End If

            Return totalHeight + scrollHeight + dgv.Margin.Top + dgv.Margin.Bottom + 3
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Function

    ''' <summary>
    ''' Walks backwards from the column just before endCol to startCol in curCell's row and returns
    ''' the first visible cell's value as text, or Nothing when none of them is visible. Count-up
    ''' uses it so each new value builds on the nearest visible value to its left.
    ''' </summary>
    Private Function GetLastValue(startCol As Integer, endCol As Integer) As String
        Try
            For i = endCol - 1 To startCol Step -1
                If DgvVariables.Rows(curCell.RowIndex).Cells(i).Visible Then
                    Return CStr(DgvVariables.Rows(curCell.RowIndex).Cells(i).Value)
                End If
            Next
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Copies the grid text back into userValues(index). Grid column j maps to Values(j − 1)
    ''' because column 0 holds the names, and hidden columns are skipped, so their stored values
    ''' stay as they were. The grids must still show the pallet at this index, with rows in the same
    ''' order as the cached lists.
    ''' </summary>
    Private Sub SaveCurPalletValues(index As Integer)
        Try
            With DgvVariables
                For i = 0 To .RowCount - 1
                    For j = 1 To .ColumnCount - 1
                        If .Columns(j).Visible Then
                            userValues(index).Variables(i).Values(j - 1).Value = CStr(.Item(j, i).FormattedValue)
                        End If
                    Next
                Next
            End With
            With DgvAreas
                For i = 0 To .RowCount - 1
                    ' Column 1 of the areas grid is the check column; its value is read as
                    ' Boolean.
                    userValues(index).Areas(i).Checked = CBool(.Item(1, i).Value)
                Next
            End With
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' When the variable in iRow is flagged ForAll, the value in iCol is copied to every visible
    ''' column after firstVisibleColumn in that row. EditedFormattedValue is used so a value still
    ''' in the editor is included. iCol 0, the name column, never triggers it.
    ''' </summary>
    Private Sub SetForAll(dgv As DataGridView, iRow As Integer, iCol As Integer)
        Try
            If iCol > 0 Then
                Dim index = possiblePallets.IndexOf(selectedPallet)
                If userValues(index).Variables(iRow).ForAll Then
                    dgv.SuspendLayout()
                    Dim value = CStr(dgv.Rows(iRow).Cells(iCol).EditedFormattedValue)
                    For i = firstVisibleColumn + 1 To dgv.ColumnCount - 1
                        If dgv.Rows(iRow).Cells(i).Visible Then
                            dgv.Rows(iRow).Cells(i).Value = value
                        End If
                    Next
                    dgv.ResumeLayout()
                End If
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub
#End Region

#Region "ComboBox-Navigate und Pallets auswählen"
    Private Sub BtBack_MouseDown(sender As Object, e As MouseEventArgs) Handles BtBack.MouseDown
        Try
            If e.Button = MouseButtons.Left Then
                ' Back is hidden on the first pallet, so the index here stays at 0 or above.
                ' Changing SelectedIndex saves and reloads through CbPallets_SelectedIndexChanged.
                CbPallets.SelectedIndex = possiblePallets.IndexOf(selectedPallet) - 1
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub BtNext_MouseDown(sender As Object, e As MouseEventArgs) Handles BtNext.MouseDown
        Try
            If e.Button = MouseButtons.Left Then
                ' Finishing does not change the selection, so the current grid is saved into
                ' userValues explicitly before all pallet files are written.
                If selectedPallet Is possiblePallets.Last Then
                    SaveCurPalletValues(CbPallets.SelectedIndex)
                    SaveValValues()
                    Me.DialogResult = DialogResult.OK
                    Me.Close()
                Else
                    CbPallets.SelectedIndex = possiblePallets.IndexOf(selectedPallet) + 1
                End If
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub CbPallets_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CbPallets.SelectedIndexChanged
        Try
            Dim cB = DirectCast(sender, CustControl.CustomComboBox)
            If cB.SelectedIndex > -1 Then
                ' Re-selecting the pallet already shown does nothing, so the grid is neither saved
                ' nor rebuilt.
                If selectedPallet IsNot Nothing AndAlso cB.SelectedValue.Equals(selectedPallet) Then
                    Exit Sub
                End If

                ' Finds the index of the pallet shown until now, which is -1 on the first
                ' selection, and saves its grid before the grids are cleared for the new pallet.
                Dim selectedIndex = possiblePallets.ToList.FindIndex(Function(x) x.Equals(selectedPallet))
                If selectedIndex > -1 Then
                    SaveCurPalletValues(selectedIndex)
                End If
                ' selectedPallet must be set before LoadPallet, because LoadPallet and the methods
                ' it calls read the pallet from this field.
                selectedPallet = possiblePallets(cB.SelectedIndex)
                ' Back disappears on the first pallet, and Next turns into the finish text on the
                ' last one; its column is then resized with the same formula as in the Load
                ' handler.
                BtBack.Visible = (selectedPallet IsNot possiblePallets.First)
                BtNext.Text = If(selectedPallet IsNot possiblePallets.Last, " >> ", Lng.PalettenlaufWerteDerVariablen(2))

                Dim tlp = Tlp1
                Dim iNext = tlp.GetColumn(BtNext)
                Dim sizeNext = TextRenderer.MeasureText(BtNext.Text, BtNext.Font)
                tlp.ColumnStyles(iNext).Width = sizeNext.Width + 10 + BtNext.Margin.Left * 4

                tTip.SetToolTip(BtNext, If(selectedPallet IsNot possiblePallets.Last, Lng.PalettenlaufWerteDerVariablen(23), Lng.PalettenlaufWerteDerVariablen(2)))
                ' CellEndEdit is detached while the grid is rebuilt, so clearing and filling cells
                ' does not run CheckCanLoadDefault or SetForAll on the new pallet's positions.
                RemoveHandler DgvVariables.CellEndEdit, AddressOf DgvVariables_CellEndEdit
                LoadPallet(cB.SelectedIndex, APPSetting.LoadDefaultValuesPallet)
                AddHandler DgvVariables.CellEndEdit, AddressOf DgvVariables_CellEndEdit

                ' Focus goes to the combo box so that no grid cell stays in edit mode after the
                ' switch; the tooltip shows the full routine path.
                CbPallets.Focus()
                tTip.SetToolTip(CbPallets, selectedPallet.Routine)

            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub
#End Region

#Region "lade die Rasterdaten und die Hintergrundbilder"
    ''' <summary>
    ''' Rebuilds both grids for the selected pallet and returns True only when it has at least one
    ''' variable or area. It returns False at once when the config file is missing, before anything
    ''' is cleared. Sections without content, and a missing image, are collapsed through
    ''' ResizeTlpRows.
    ''' </summary>
    Private Function LoadPallet(index As Integer, loadDefault As Boolean) As Boolean
        Dim tlp As TableLayoutPanel = Me.TlpConfigurePallet
        Dim dgvVar = Me.DgvVariables
        Dim dgvArea = Me.DgvAreas
        Try
            If Not File.Exists(selectedPallet.CfgFile) Then Return False

            tlp.SuspendLayout()
            dgvVar.SuspendLayout()
            dgvArea.SuspendLayout()
            dgvVar.Columns.Clear()
            dgvVar.Rows.Clear()
            dgvArea.DataSource = Nothing
            ' Reset so that it is recalculated from the places of this pallet.
            firstVisibleColumn = 0

            ' The default file sits beside the routine with the extension changed, e.g. routine
            ' Part1.prg gives Part1.default.
            Dim defaultValFile = Path.ChangeExtension(selectedPallet.Routine, ".default")

            ' ValContent also sets the default button and label. With loadDefault, GetVariables
            ' discards the cached values and reads the default file. GetAreas has no such flag, so
            ' cached area checks survive a default load.
            Dim valDict = ValContent(defaultValFile, loadDefault)
            Dim variables = GetVariables(index, valDict, loadDefault)
            Dim areas = GetAreas(index, valDict)
            If variables.Count > 0 Or areas.Count > 0 Then
                If variables.Count > 0 Then
                    ' Detached while rows are added so that filling the grid is not taken as a
                    ' user change.
                    RemoveHandler dgvVar.CellValueChanged, AddressOf DgvVariables_CellValueChanged
                    For i = 0 To selectedPallet.Place.Count - 1
                        Dim colHeader = $"{Lng.PalettenlaufWerteDerVariablen(5)} {i + 1}"
                        Dim colHeaderSize = TextRenderer.MeasureText(colHeader, dgvVar.ColumnHeadersDefaultCellStyle.Font)
                        Dim colVar As New DataGridViewTextBoxColumn With {
                            .HeaderText = colHeader,
                            .AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells,
                            .SortMode = DataGridViewColumnSortMode.NotSortable,
                            .MinimumWidth = colHeaderSize.Width + 20
                        }
                        dgvVar.Columns.Add(colVar)
                        ' Place columns are added before the name column is inserted, so index i
                        ' is still place i here. firstVisibleColumn is stored as i + 1 to match
                        ' the later shift. For example, places with Use = False, True, True give
                        ' firstVisibleColumn = 2.
                        dgvVar.Columns(i).Visible = selectedPallet.Place(i).Use
                        If firstVisibleColumn <= 0 AndAlso dgvVar.Columns(i).Visible Then
                            firstVisibleColumn = i + 1
                        End If
                    Next

                    Dim colHeader1 = Lng.PalettenlaufWerteDerVariablen(4)
                    Dim colHeaderSize1 = TextRenderer.MeasureText(colHeader1, dgvVar.ColumnHeadersDefaultCellStyle.Font)
                    Dim colVar1 As New DataGridViewTextBoxColumn With {
                            .HeaderText = colHeader1,
                            .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill,
                            .SortMode = DataGridViewColumnSortMode.NotSortable,
                            .MinimumWidth = colHeaderSize1.Width + 50,
                            .ReadOnly = True
                        }
                    ' The name column is inserted at index 0, shifting every place column one to
                    ' the right, and it fills the remaining width.
                    dgvVar.Columns.Insert(0, colVar1)

                    For i = 0 To variables.Count - 1
                        ' A row is the variable's label followed by one value per place; the label
                        ' is the comment when there is one and the ID otherwise.
                        Dim row = variables(i).Values.Select(Function(x) x.Value).ToList
                        If Not String.IsNullOrEmpty(variables(i).Comment) Then
                            row.Insert(0, variables(i).Comment)
                        Else
                            row.Insert(0, variables(i).ID)
                        End If

                        dgvVar.Rows.Add(row.ToArray)
                        WriteRowNumber(dgvVar, i)
                    Next
                    AddHandler dgvVar.CellValueChanged, AddressOf DgvVariables_CellValueChanged
                End If

                If areas.Count > 0 Then
                    Dim colHeaderSize = TextRenderer.MeasureText(Lng.PalettenlaufWerteDerVariablen(4), dgvArea.ColumnHeadersDefaultCellStyle.Font)
                    ' The area list is bound directly. The code treats column 0 as the area name
                    ' and column 1 as the check column.
                    dgvArea.DataSource = areas
                    dgvArea.Columns(0).HeaderText = Lng.PalettenlaufWerteDerVariablen(4)
                    dgvArea.Columns(1).HeaderText = "✔"
                    dgvArea.Columns(0).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
                    dgvArea.Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
                    dgvArea.Columns(1).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                    dgvArea.Columns(0).MinimumWidth = colHeaderSize.Width + 50
                    dgvArea.Columns(1).MinimumWidth = 50
                    dgvArea.Columns.Cast(Of DataGridViewColumn).ToList.
                        ForEach(Sub(c)
                                    c.SortMode = DataGridViewColumnSortMode.NotSortable
                                End Sub)

                    For i = 0 To areas.Count - 1
                        WriteRowNumber(dgvArea, i)
                    Next
                    ' Only the check column stays editable.
                    dgvArea.Columns(0).ReadOnly = True
                End If

                Dim exclude As New List(Of Control)
                If variables.Count <= 0 Then
                    exclude.AddRange({PanVar, dgvVar})
                End If
                If areas.Count <= 0 Then
                    exclude.AddRange({LbAreas, dgvArea})
                End If

                Dim img = PalletImage(selectedPallet)
                PbPalletImage.Image = img
                If img Is Nothing Then
                    exclude.Add(PbPalletImage)
                End If
                ResizeTlpRows(exclude.ToArray)

                ' The assignment warning is shown only when defaults were requested and
                ' ContentNotEqualsDefault returns True for the grid against the default file.
                Dim isDefault = loadDefault AndAlso ContentNotEqualsDefault(dgvVar, defaultValFile)
                LbPalletAssignmentChanged.Visible = isDefault

                Return True
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        Finally
            ' Finally also runs on the early False return and on errors, so layouts are always
            ' resumed and no cell is left selected.
            tlp.ResumeLayout()
            dgvVar.ClearSelection()
            dgvVar.ResumeLayout()
            dgvArea.ClearSelection()
            dgvArea.ResumeLayout()
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Writes the 1-based row number into the row header. The header width is set again on every
    ''' call from that number's text + 30 px, so the last, highest number decides the width.
    ''' </summary>
    Private Sub WriteRowNumber(dgv As DataGridView, index As Integer)
        Try
            Dim rowNumber = $"{index + 1}"
            dgv.Rows(index).HeaderCell.Value = rowNumber
            dgv.RowHeadersWidth = TextRenderer.MeasureText(rowNumber, dgv.Font).Width + 30
            dgv.Rows(index).HeaderCell.Style.ForeColor = Color.LightGray
            dgv.Rows(index).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the variables for a pallet when none are cached or changeUserValues is set; otherwise
    ''' it returns the cached list. CfgDateiLesen runs first, and the declared variables are then
    ''' taken from PalettenDeklarierteVariablen. Values are looked up under Value{variable}_{place},
    ''' the form SaveSingleVal writes.
    ''' </summary>
    Private Function GetVariables(index As Integer, valDict As Dictionary(Of String, String), changeUserValues As Boolean) As BindingList(Of ClsVariable)
        Try
            If userValues(index).Variables.Count <= 0 Or changeUserValues Then
                'Spaltenanzahl und Zeilen mit dynamischen Namen
                CfgDateiLesen(selectedPallet.CfgFile)
                userValues(index).Variables = New BindingList(Of ClsVariable)
                ' Keeps only keys such as "Value0_1"; section headers and counters are dropped.
                Dim dicVal = valDict.Where(Function(x) x.Key.StartsWith("Value") AndAlso x.Key.Contains("_")).ToDictionary(Function(k) k.Key, Function(v) v.Value)
                Dim number = PalettenDeklarierteVariablen
                If number IsNot Nothing AndAlso number.Length > 0 Then
                    Dim place = selectedPallet.Place.Where(Function(x) x.Use).Select(Function(x) x.PlaceNumber).FirstOrDefault
                    For i = 0 To number.Length - 1
                        userValues(index).Variables.Add(New ClsVariable With {.ID = number(i).Name, .Comment = number(i).Kommentar, .ForAll = number(i).ForAll, .PreselectionString = number(i).VorauswahlString, .Reset = number(i).BeimStartNullen, .Values = New BindingList(Of ClsValues)})
                        For j = 0 To selectedPallet.Place.Count - 1
                            Dim key = $"Place{j + 1}"
                            Dim value As String = ""
                            ' A variable flagged BeimStartNullen always starts empty. Otherwise
                            ' the stored value is used, or the first preselection option when the
                            ' key is missing. For example, "A|B|C" gives "A", and an empty
                            ' preselection string gives "".
                            If userValues(index).Variables(i).Reset = False Then
                                Dim val = $"Value{i}_{j}"
                                Dim it = dicVal.FirstOrDefault(Function(kv) kv.Key.Equals(val))
                                If it.Key IsNot Nothing Then
                                    Dim p = TryGetKeyValue(dicVal, it.Key)
                                    If p IsNot Nothing Then value = p.Value.Value
                                Else
                                    value = userValues(index).Variables(i).PreselectionString.Split("|"c)(0)
                                End If
                            End If
                            userValues(index).Variables(i).Values.Add(New ClsValues With {.Place = key, .Value = value})
                        Next
                    Next
                End If
            End If
            ' Returns the list stored in userValues itself, so SaveCurPalletValues later writes
            ' into the same objects the grid was built from.
            Return userValues(index).Variables
        Catch ex As Exception
            If Debugger.IsAttached Then Stop
            WriteError(ex.StackTrace, True, False)
        End Try
        Return New BindingList(Of ClsVariable)
    End Function


    ''' <summary>
    ''' Builds the areas only when none are cached. Area i is checked when it is not reset at start
    ''' and the i-th Area entry of the value data equals "1". The label is the comment when there is
    ''' one and the name otherwise.
    ''' </summary>
    Private Function GetAreas(index As Integer, valDict As Dictionary(Of String, String)) As BindingList(Of ClsArea)
        Try
            If userValues(index).Areas.Count <= 0 Then
                CfgDateiLesen(selectedPallet.CfgFile)
                userValues(index).Areas = New BindingList(Of ClsArea)
                Dim number = PalettenDeklarierteBereiche
                If number IsNot Nothing AndAlso number.Length > 0 Then
                    ' Keeps keys that are "Area" followed by an integer, e.g. "Area0" or "Area12".
                    Dim dicAreas = valDict.Where(Function(x) x.Key.Substring(0, "Area".Length).Equals("Area") AndAlso Integer.TryParse(x.Key.Substring("Area".Length), 0)).ToDictionary(Function(k) k.Key, Function(v) v.Value)
                    For i = 0 To number.Length - 1
                        Dim valX = False
                        If Not number(i).BeimStartNullen AndAlso dicAreas.Values.Count > i Then
                            valX = (dicAreas.Values(i).Equals("1"))
                        End If
                        Dim id = If(Not String.IsNullOrEmpty(number(i).Kommentar), number(i).Kommentar, number(i).Name)
                        userValues(index).Areas.Add(New ClsArea With {.ID = id, .Checked = valX})
                    Next
                End If
            End If
            Return userValues(index).Areas
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        Return New BindingList(Of ClsArea)
    End Function


    ''' <summary>
    ''' Reads the value data as key/value pairs. The base is the pallet's temp value file, which is
    ''' replaced by the default file when a default load is requested and that file exists. It also
    ''' sets the default controls: the button is visible when a default file exists and disabled
    ''' while the default is loaded, and the label shows in that state.
    ''' </summary>
    Private Function ValContent(valDefault As String, loadDefault As Boolean) As Dictionary(Of String, String)
        Dim methodName As String = New StackTrace().GetFrame(0).GetMethod().Name
        Try
            Dim content As String() = selectedPallet.TempValFile.Content

            '. "Default" wird in diesem Falle geladen, ganz egal, was "Content" (noch) enthält
            Dim isDefault As Boolean = loadDefault AndAlso IO.File.Exists(valDefault)
            ' The load button is shown only when a .default file exists, and is disabled right
            ' after that file has been loaded. The label appears exactly when the button is
            ' visible but disabled.
            BtnLoadDefault.Visible = IO.File.Exists(valDefault)
            BtnLoadDefault.Enabled = Not isDefault
            LbDefaultLoaded.Visible = BtnLoadDefault.Visible And Not BtnLoadDefault.Enabled

            ' When loading the default, the cached content of the temp file is ignored completely.
            If isDefault Then content = GetFileContent(methodName, valDefault, Nothing)

            If content.Length > 0 Then
                ' Each line splits at its first "=" only, so "Value0_1=a=b" gives key "Value0_1"
                ' and value "a=b". A line with no "=" becomes both key and value, so section
                ' headers such as "[Areas settings]" end up as entries too. A repeated key makes
                ' ToDictionary throw, which falls through to the empty dictionary below.
                Dim s = content.ToDictionary(Function(x) x.Split("="c)(0), Function(x) x.Substring(x.IndexOf("=") + 1))
                Return s
            End If

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        Return New Dictionary(Of String, String)() '. Return nichts

    End Function

    ''' <summary>
    ''' Returns the value under the given key as an Integer, or 0 when the key is absent or the
    ''' conversion fails.
    ''' </summary>
    Private Function GetCount(number As String, valDict As Dictionary(Of String, String)) As Integer
        Dim val As Integer = 0
        Try
            Dim item = valDict.FirstOrDefault(Function(kv) kv.Key.Equals(number))
            If item.Value IsNot Nothing Then
                Dim v = TryGetKeyValue(valDict, item.Key)
                If v IsNot Nothing Then val = CInt(v.Value.Value)
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        Return val
    End Function
#End Region

#Region "Datagridview-Event-Methoden"
    ''' <summary>
    ''' Moves the current cell from the name column to the check column of the same row, so the
    ''' read-only name column never keeps the focus.
    ''' </summary>
    Private Sub DgvAreas_SelectionChanged(sender As Object, e As EventArgs) Handles DgvAreas.SelectionChanged
        Dim dgv = DirectCast(sender, DataGridView)
        If dgv.CurrentCell IsNot Nothing Then
            If dgv.CurrentCell.ColumnIndex = 0 Then
                dgv.CurrentCell = dgv.Item(1, dgv.CurrentCell.RowIndex)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clicking a place cell makes the grid editable. Clicking a name cell makes it read-only and
    ''' moves the selection to the first used place of that row, using PlaceNumber as the grid
    ''' column. The clicked position is kept in LetzteSpalte and LetzteZeile for the fill commands.
    ''' </summary>
    Private Sub DgvVariables_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles DgvVariables.CellClick
        Try
            Dim dgv = DirectCast(sender, DataGridView)
            If dgv.CurrentCell IsNot Nothing Then
                If e.ColumnIndex > 0 Then
                    dgv.ReadOnly = False
                Else
                    dgv.ReadOnly = True
                    Try
                        dgv.Item(0, dgv.CurrentCell.RowIndex).Selected = False
                        Dim place = selectedPallet.Place.Where(Function(x) x.Use).Select(Function(x) x.PlaceNumber).FirstOrDefault
                        If place > -1 Then
                            dgv.Item(place, dgv.CurrentCell.RowIndex).Selected = True
                        End If
                    Catch ex As Exception
                        If Debugger.IsAttached Then Stop
                    End Try
                End If
            End If
            LetzteSpalte = e.ColumnIndex
            LetzteZeile = e.RowIndex
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' A left click on a cell records the value before editing in dgVarCell and, for place cells,
    ''' opens the preselection menu. A right click builds the tools menu. The current cell is moved
    ''' to the clicked place cell first, so the menus act on it.
    ''' </summary>
    Private Sub DgvVariables_MouseDown(sender As Object, e As MouseEventArgs) Handles DgvVariables.MouseDown
        Try
            Dim dgv = DirectCast(sender, DataGridView)
            Dim hti = dgv.HitTest(e.Location.X, e.Location.Y)
            If dgv.RowCount <= 0 Then Return
            If hti.ColumnIndex > 0 AndAlso hti.RowIndex > -1 Then dgv.CurrentCell = dgv.Rows(hti.RowIndex).Cells(hti.ColumnIndex)
            LetzteSpalte = hti.ColumnIndex
            LetzteZeile = hti.RowIndex

            Select Case e.Button
                Case MouseButtons.Left
                    If hti.ColumnIndex > -1 AndAlso hti.RowIndex > -1 Then 'ganze Seite InEinstellungen geht dafür weg, Zelle an Cursor ist aktiv
                        dgVarCell = New DgvCell With {.Row = hti.RowIndex, .Col = hti.ColumnIndex, .Value = CStr(dgv.Item(hti.ColumnIndex, hti.RowIndex).FormattedValue)}
                        curCell = dgv.Item(hti.ColumnIndex, hti.RowIndex)

                        If curCell.ColumnIndex > 0 Then
                            CreateContextMenu(sender, e)
                        End If
                    End If

                Case MouseButtons.Right
                    ' On a place cell the menu offers fill row, fill column and column selection.
                    ' When the cell text is numeric, it also offers the offset box and count-up.
                    ' Anywhere else it offers only the tab direction setting.
                    taskmenu.Items.Clear()
                    If hti.ColumnIndex > 0 AndAlso hti.RowIndex > -1 Then
                        curCell = dgv.Item(hti.ColumnIndex, hti.RowIndex)
                        For Each s In {Lng.PalettenlaufWerteDerVariablen(8), Lng.PalettenlaufWerteDerVariablen(17), Lng.PalettenlaufWerteDerVariablen(7)}
                            taskmenu.Items.Add(TsmItem(s))
                        Next
                        Dim d As Double
                        ' Count-up is offered only when the cell text parses as a number, since
                        ' ContextMenuEinstellungen_Click converts the values with CDbl.
                        If Double.TryParse(CStr(curCell.FormattedValue), d) Then
                            Dim tsmi = New ToolStripMenuItem(Lng.PalettenlaufWerteDerVariablen(11)) With {.BackColor = Color.FromArgb(19, 46, 53), .ForeColor = Color.White, .Enabled = False}
                            AddHandler tsmi.MouseMove, AddressOf Menu_MouseMove
                            AddHandler tsmi.MouseLeave, AddressOf Menu_MouseLeave
                            taskmenu.Items.Add(tsmi)
                            Dim tbOffset = New ToolStripTextBox() With {.BackColor = Color.FromArgb(63, 83, 90), .ForeColor = Color.White}
                            tbOffset.Text = APPSetting.OffsetWertZumHochzaehlen

                            AddHandler tbOffset.KeyPress, AddressOf TbOffset_KeyPress
                            AddHandler tbOffset.TextChanged, AddressOf TbOffset_TextChanged

                            AddHandler tsmi.MouseMove, AddressOf Menu_MouseMove
                            AddHandler tsmi.MouseLeave, AddressOf Menu_MouseLeave
                            taskmenu.Items.Add(tbOffset)
                            tsmi = New ToolStripMenuItem(Lng.PalettenlaufWerteDerVariablen(12)) With {.BackColor = Color.FromArgb(19, 46, 53), .ForeColor = Color.White}
                            AddHandler tsmi.Click, AddressOf ContextMenuEinstellungen_Click
                            AddHandler tsmi.MouseMove, AddressOf Menu_MouseMove
                            AddHandler tsmi.MouseLeave, AddressOf Menu_MouseLeave
                            taskmenu.Items.Add(tsmi)
                        End If
                    Else
                        Dim tsmi = New ToolStripMenuItem(Lng.PalettenlaufWerteDerVariablen(14)) With {.BackColor = Color.FromArgb(19, 46, 53), .ForeColor = Color.White, .Enabled = False}
                        AddHandler tsmi.MouseMove, AddressOf Menu_MouseMove
                        AddHandler tsmi.MouseLeave, AddressOf Menu_MouseLeave
                        taskmenu.Items.Add(tsmi)

                        Dim cbx As New ToolStripComboBox With {
                            .BackColor = Color.FromArgb(63, 83, 90),
                            .ForeColor = Color.White,
                            .FlatStyle = FlatStyle.Flat,
                            .DropDownStyle = ComboBoxStyle.DropDownList
                        }
                        AddHandler tsmi.MouseMove, AddressOf Menu_MouseMove
                        AddHandler tsmi.MouseLeave, AddressOf Menu_MouseLeave
                        cbx.Items.Add(Lng.PalettenlaufWerteDerVariablen(16))
                        cbx.Items.Add(Lng.PalettenlaufWerteDerVariablen(15))
                        ' Pre-selects the combo text that matches the stored tab direction, 0 or
                        ' 1.
                        Select Case APPSetting.TabRichtungVariablenPalettenlauf
                            Case 0
                                cbx.Text = Lng.PalettenlaufWerteDerVariablen(16)
                            Case 1
                                cbx.Text = Lng.PalettenlaufWerteDerVariablen(15)
                        End Select
                        AddHandler cbx.SelectedIndexChanged, AddressOf ComboBoxEinstellungen_Click
                        taskmenu.Items.Add(cbx)
                    End If
                    taskmenu.Show(DgvVariables, e.Location)
            End Select
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the current cell out of the name column by moving it to the first visible place column
    ''' of the same row. A place cell becomes read-only when its variable has a preselection string,
    ''' so its value can only be chosen from the menu.
    ''' </summary>
    Private Sub DgvVariables_SelectionChanged(sender As Object, e As EventArgs) Handles DgvVariables.SelectionChanged
        Try
            Dim dgv = DirectCast(sender, DataGridView)
            If dgv.ColumnCount > 0 AndAlso dgv.RowCount > 0 Then
                If firstVisibleColumn < 1 Then firstVisibleColumn = 1
                ' curCell starts out at the first place cell of row 0 when nothing has been
                ' clicked yet or the stored cell lost its row.
                If curCell Is Nothing Then curCell = dgv(firstVisibleColumn, 0)
                If curCell.RowIndex <= -1 Then curCell = dgv(firstVisibleColumn, 0)
                If dgv.CurrentCell.ColumnIndex > 0 Then
                    Dim index = CbPallets.SelectedIndex
                    If userValues(index).Variables.Count > curCell.RowIndex Then
                        Dim var = userValues(index).Variables(dgv.CurrentCell.RowIndex)
                        dgv.CurrentCell.ReadOnly = Not String.IsNullOrEmpty(var.PreselectionString)
                    End If
                Else
                    dgv.CurrentCell = dgv(firstVisibleColumn, dgv.CurrentCell.RowIndex)
                End If
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub DgvVariables_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles DgvVariables.CellValueChanged
        Dim dgv = DirectCast(sender, DataGridView)
        ' Value changes during normal editing re-check whether the default button must be enabled;
        ' LoadPallet detaches this handler while filling rows.
        CheckCanLoadDefault(dgv)

    End Sub

    Private Sub DgvVariables_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles DgvVariables.CellBeginEdit
        ' The name column can never be edited, even when the grid is not read-only.
        If e.ColumnIndex = 0 Then e.Cancel = True
    End Sub

    Private Sub DgvVariables_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles DgvVariables.CellEndEdit
        Try
            Dim dgv = DirectCast(sender, DataGridView)
            If dgv.CurrentCell IsNot Nothing Then
                Dim iCol = dgv.CurrentCell.ColumnIndex
                Dim iRow = dgv.CurrentCell.RowIndex

                CheckCanLoadDefault(dgv)
            End If

            ' Only an edit in the first visible place column is copied along the row, and only for
            ' variables flagged ForAll.
            If e.ColumnIndex = firstVisibleColumn Then
                SetForAll(DirectCast(sender, DataGridView), e.RowIndex, e.ColumnIndex)
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Only ever switches BtnLoadDefault on, never off. It compares the current cell's text with
    ''' the dgVarCell snapshot and enables the button when both refer to the same cell and the text
    ''' differs. For example, a snapshot of "5" at row 1, column 2 followed by "6" there enables it.
    ''' dgVarCell.Col &gt; 0 rules out the name column and the initial -1.
    ''' </summary>
    Private Sub CheckCanLoadDefault(dgv As DataGridView)
        Try
            If dgv.CurrentCell IsNot Nothing Then
                If Not BtnLoadDefault.Enabled Then
                    Dim iCol = dgv.CurrentCell.ColumnIndex
                    Dim iRow = dgv.CurrentCell.RowIndex

                    If iRow > -1 AndAlso iCol > -1 AndAlso dgVarCell.Col > 0 Then
                        If iRow = dgVarCell.Row AndAlso iCol = dgVarCell.Col Then
                            ' A Nothing snapshot counts as an empty string, so clearing an already
                            ' empty cell does not count as a change.
                            If dgVarCell.Value Is Nothing Then dgVarCell.Value = ""
                            If Not dgv.Item(iCol, iRow).FormattedValue = dgVarCell.Value Then
                                BtnLoadDefault.Enabled = True
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub DgvVariables_CellValidating(sender As Object, e As DataGridViewCellValidatingEventArgs) Handles DgvVariables.CellValidating
        Try
            Dim dgv = DirectCast(sender, DataGridView)
            If e.RowIndex > -1 And e.ColumnIndex > 0 Then
                ' During validation the cell's FormattedValue still shows the committed value, not
                ' the typed one, so the snapshot holds the value from before this edit.
                dgVarCell = New DgvCell With {
                    .Row = e.RowIndex,
                    .Col = e.ColumnIndex,
                    .Value = CStr(dgv.Item(e.ColumnIndex, e.RowIndex).FormattedValue)
                }
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub DgvVariables_CellLeave(sender As Object, e As DataGridViewCellEventArgs) Handles DgvVariables.CellLeave
        Try
            Dim dgv = DirectCast(sender, DataGridView)
            ' Remembered for DgvVariables_KeyUp, which compares rows after Enter.
            oldCell = dgv.Item(e.ColumnIndex, e.RowIndex)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Enter records the current cell in oldCell and curCell, and Tab (key value 9) moves the
    ''' current cell according to the stored tab direction. Arrow keys only change the local col and
    ''' row. After Return on a place cell the preselection menu opens at that cell.
    ''' </summary>
    Private Sub DgvVariables_KeyDown(sender As Object, e As KeyEventArgs) Handles DgvVariables.KeyDown
        Try
            Dim dgv = DirectCast(sender, DataGridView)

            Dim col = dgv.CurrentCell.ColumnIndex
            Dim row = dgv.CurrentCell.RowIndex
            Dim maxRow = dgv.RowCount - 1
            Dim lastPlace = selectedPallet.Place.Where(Function(x) x.Use).Select(Function(x) x.PlaceNumber).LastOrDefault
            If e.KeyCode = Keys.Enter Then
                oldCell = dgv.CurrentCell
                curCell = dgv.CurrentCell
            End If
            If e.KeyValue = 9 Then
                curCell = dgv.CurrentCell
            ElseIf e.KeyValue = Keys.Left Then
                col = col - 1
            ElseIf e.KeyValue = Keys.Up Then
                row = row - 1
            ElseIf e.KeyValue = Keys.Right Then
                col = col + 1
            ElseIf e.KeyValue = Keys.Down Then
                row = row + 1

            End If

            ' Direction 0 first takes one off col (not below 0). When col is then the last used
            ' place, it goes one row down, wrapping to (0, 0) after the last row. Otherwise it
            ' goes one row down, or to the top of the next column from the last row. For example,
            ' col 2, row 0, 3 rows and lastPlace 3 give (1, 1).
            If e.KeyValue = 9 Then
                Select Case APPSetting.TabRichtungVariablenPalettenlauf
                    Case 0
                        col = If(col = 0, 0, col - 1)
                        If col = lastPlace Then
                            If row = maxRow Then
                                col = 0
                                row = 0
                            Else
                                row = row + 1
                            End If
                        Else
                            If row = maxRow Then
                                col = col + 1
                                row = 0
                            Else
                                row = row + 1
                            End If
                        End If

                    ' Direction 1 moves to column 0 of the next row (row 0 after the last row)
                    ' only when col equals the last used place; otherwise the position stays
                    ' unchanged.
                    Case 1
                        If col = lastPlace Then
                            col = 0
                            If row = maxRow Then
                                row = 0
                            Else
                                row = row + 1
                            End If
                        Else
                            If row = maxRow Then
                                row = row
                                col = col
                            Else
                                row = row
                            End If

                        End If
                End Select

                curCell = dgv.Item(col, row)
                dgv.ClearSelection()
                ' When the target column is hidden, a target just left of the first visible place
                ' goes to the name column; otherwise the loop steps left until it reaches a
                ' visible column.
                If Not dgv.Columns(curCell.ColumnIndex).Visible Then
                    If curCell.ColumnIndex = firstVisibleColumn - 1 Then
                        curCell = dgv.Item(0, row)
                    Else
                        Dim i As Integer = 1
                        For x = curCell.ColumnIndex To 1 Step -1
                            If dgv.Columns(x - 1).Visible Then
                                col = col - i
                                curCell = dgv.Item(col - 1, row)
                                If dgv.Columns(curCell.ColumnIndex).Visible Then Exit For
                                i = i + 1
                            End If
                        Next
                    End If
                End If
                Try
                    ' A failure to set the current cell, for example on a hidden cell, is ignored,
                    ' and curCell keeps the computed target.
                    dgv.CurrentCell = dgv.Rows(curCell.RowIndex).Cells(curCell.ColumnIndex)
                Catch ex As Exception

                End Try

            End If

            ' Keys.Return is Enter; the row and column bounds are checked again before the menu
            ' opens.
            If e.KeyValue = Keys.Return AndAlso curCell.RowIndex > -1 AndAlso curCell.ColumnIndex > 0 Then
                If curCell.RowIndex < dgv.Rows.Count AndAlso curCell.ColumnIndex < dgv.Columns.Count Then
                    CreateContextAfterKeyPress(dgv)
                End If
            End If
            If curCell.ColumnIndex > 0 AndAlso curCell.RowIndex > -1 Then curCell.Value = dgv(curCell.ColumnIndex, curCell.RowIndex).FormattedValue
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' After Enter in the last row of a place column, where the Enter started in the same row, the
    ''' current cell jumps to row 0 of the next used place, searching places from the current column
    ''' index onward, and the grid's own move is overridden. Nothing happens at the last cell of the
    ''' grid.
    ''' </summary>
    Private Sub DgvVariables_KeyUp(sender As Object, e As KeyEventArgs) Handles DgvVariables.KeyUp
        Try
            Dim dgv = DirectCast(sender, DataGridView)
            If e.KeyCode = Keys.Enter AndAlso dgv.CurrentCell IsNot Nothing Then
                Dim col = dgv.CurrentCell.ColumnIndex
                Dim row = dgv.CurrentCell.RowIndex
                If col = dgv.ColumnCount - 1 AndAlso row = dgv.RowCount - 1 Then Exit Sub
                If col < dgv.ColumnCount - 1 AndAlso row = dgv.RowCount - 1 Then
                    If row = oldCell.RowIndex Then
                        For p = col To selectedPallet.Place.Count - 1
                            If selectedPallet.Place(p).Use Then
                                dgv.ClearSelection()
                                dgv.CurrentCell = dgv.Item(selectedPallet.Place(p).PlaceNumber, 0)
                                Exit Sub
                            End If
                        Next
                    End If
                End If
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a tools menu item whose click goes to ContextMenuEinstellungen_Click, which
    ''' dispatches on this caption.
    ''' </summary>
    Private Function TsmItem(caption As String) As ToolStripMenuItem
        Try
            Dim tsmi = New ToolStripMenuItem(caption) With {.BackColor = Color.FromArgb(19, 46, 53), .ForeColor = Color.White}
            AddHandler tsmi.Click, AddressOf ContextMenuEinstellungen_Click
            AddHandler tsmi.MouseMove, AddressOf Menu_MouseMove
            AddHandler tsmi.MouseLeave, AddressOf Menu_MouseLeave
            Return tsmi
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        Return New ToolStripMenuItem
    End Function

    ''' <summary>
    ''' Builds and shows the preselection menu for curCell. For a variable with a preselection
    ''' string it lists a clear item (text 13) when the cell has a value, then one item per option
    ''' split at '|'. The option equal to the cell text is checked and selected, and with an empty
    ''' cell the first option is selected. The grid becomes read-only, so a value can only be set
    ''' through ContextMenuDGV_Click. It always returns True.
    ''' </summary>
    Private Function CreateContextMenu(sender As Object, e As MouseEventArgs) As Boolean
        Try
            Dim dgv = DgvVariables
            Dim hti = dgv.HitTest(e.Location.X, e.Location.Y)
            If hti.Type = DataGridViewHitTestType.Cell Then

                dgv.ClearSelection()
                curCell.Selected = True
                Dim tsmi As ToolStripMenuItem
                Select Case curCell.ColumnIndex
                    Case 0

                        ' The name column is never editable, so the grid is made read-only there.
                        dgv.ReadOnly = True

                    Case <> 0
                        Select Case e.Button
                            Case MouseButtons.Left, MouseButtons.Right
                                taskmenu.Items.Clear()
                                Dim iPallet = Me.CbPallets.SelectedIndex
                                Dim index = curCell.RowIndex
                                If Not String.IsNullOrEmpty(userValues(iPallet).Variables(index).PreselectionString) Then
                                    ' The options come from the variable in the clicked row; "A|B"
                                    ' gives the two items A and B.
                                    Dim values = userValues(CbPallets.SelectedIndex).Variables(hti.RowIndex).PreselectionString.Split("|"c)

                                    dgv.ReadOnly = True
                                    If curCell.Value IsNot Nothing Then
                                        tsmi = New ToolStripMenuItem(Lng.PalettenlaufWerteDerVariablen(13)) With {.BackColor = Color.FromArgb(19, 46, 53), .ForeColor = Color.White}
                                        AddHandler tsmi.Click, AddressOf ContextMenuDGV_Click
                                        AddHandler tsmi.MouseMove, AddressOf Menu_MouseMove
                                        AddHandler tsmi.MouseLeave, AddressOf Menu_MouseLeave
                                        taskmenu.Items.Add(tsmi)
                                    End If
                                    For i = 0 To values.Length - 1
                                        tsmi = New ToolStripMenuItem(values(i)) With {.BackColor = Color.FromArgb(19, 46, 53), .ForeColor = Color.White}
                                        AddHandler tsmi.Click, AddressOf ContextMenuDGV_Click
                                        AddHandler tsmi.MouseMove, AddressOf Menu_MouseMove
                                        AddHandler tsmi.MouseLeave, AddressOf Menu_MouseLeave
                                        taskmenu.Items.Add(tsmi)

                                        Dim cell = dgv.Item(curCell.ColumnIndex, curCell.RowIndex)
                                        If cell IsNot Nothing Then
                                            If cell.FormattedValue = values(i) Then
                                                tsmi.Checked = True
                                                tsmi.Select()
                                            End If
                                            If cell.FormattedValue = "" AndAlso i = 0 Then
                                                tsmi.Select()
                                            End If
                                        End If
                                    Next
                                End If

                                taskmenu.Show(dgv, e.Location)
                        End Select
                End Select
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Keyboard counterpart of CreateContextMenu, used after Enter: it selects curCell, lists the
    ''' same clear and option items and opens the menu near the cell, since there is no mouse
    ''' position.
    ''' </summary>
    Private Sub CreateContextAfterKeyPress(dgv As DataGridView)
        Try
            If curCell.RowIndex > -1 AndAlso curCell.ColumnIndex > -1 Then
                Dim cell = dgv.Item(curCell.ColumnIndex, curCell.RowIndex)
                dgv.ClearSelection()
                cell.Selected = True
                ' The grid is read-only on the name column and editable on place columns, unless a
                ' preselection string below makes it read-only again.
                dgv.ReadOnly = curCell.ColumnIndex = 0
                If curCell.ColumnIndex > 0 Then
                    taskmenu.Items.Clear()
                    Dim iPallet = Me.CbPallets.SelectedIndex
                    Dim index = curCell.RowIndex
                    If Not String.IsNullOrEmpty(userValues(iPallet).Variables(index).PreselectionString) Then
                        Dim values = userValues(CbPallets.SelectedIndex).Variables(index).PreselectionString.Split("|"c)

                        dgv.ReadOnly = True
                        If Not cell.FormattedValue = "" Then
                            Dim tsmi = New ToolStripMenuItem(Lng.PalettenlaufWerteDerVariablen(13)) With {.BackColor = Color.FromArgb(19, 46, 53), .ForeColor = Color.White}
                            AddHandler tsmi.Click, AddressOf ContextMenuDGV_Click
                            AddHandler tsmi.MouseMove, AddressOf Menu_MouseMove
                            AddHandler tsmi.MouseLeave, AddressOf Menu_MouseLeave
                            taskmenu.Items.Add(tsmi)
                        End If
                        dgv.ReadOnly = Not userValues(iPallet).Variables(index).PreselectionString = ""
                        For v = 0 To values.Length - 1
                            Dim tsmi = New ToolStripMenuItem(values(v)) With {.BackColor = Color.FromArgb(19, 46, 53), .ForeColor = Color.White}
                            AddHandler tsmi.Click, AddressOf ContextMenuDGV_Click
                            AddHandler tsmi.MouseMove, AddressOf Menu_MouseMove
                            AddHandler tsmi.MouseLeave, AddressOf Menu_MouseLeave
                            taskmenu.Items.Add(tsmi)
                            Dim formattedFalue = CStr(cell.FormattedValue)
                            If formattedFalue.Equals(values(v)) Then
                                tsmi.Checked = True
                                tsmi.Select()

                            End If

                            If String.IsNullOrEmpty(formattedFalue) AndAlso v = 0 Then
                                tsmi.Select()
                            End If
                        Next

                    End If
                    ' The menu position adds up the widths of the displayed columns up to
                    ' curCell's column and the heights of the displayed rows up to its row. For
                    ' example, displayed columns of 150 and 80 px and rows of 22 px put the menu
                    ' for row 2 at (230, 66).
                    Dim p As New Point
                    For x = 0 To curCell.ColumnIndex
                        If dgv.Columns(x).Displayed Then
                            p.X += dgv.Columns(x).Width
                        End If
                    Next
                    If p.X > dgv.Width Then p.X = dgv.Width
                    For y = 0 To curCell.RowIndex
                        If dgv.Rows(y).Displayed Then
                            p.Y += dgv.Rows(y).Height
                        End If
                    Next
                    If p.Y > dgv.Height Then p.Y = dgv.Height
                    taskmenu.Show(dgv, p.X, p.Y)

                End If
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub
#End Region

#Region "Buttons"
    ''' <summary>
    ''' Stores the current grid into userValues, writes this pallet's value file and copies it to
    ''' the routine's .default file. The load button is then disabled, the "default loaded" label
    ''' shown and the assignment warning hidden. With no selection, defaultValFile stays Nothing and
    ''' the controls are left as they are.
    ''' </summary>
    Private Sub BtnSetDefault_Click(sender As Object, e As EventArgs) Handles BtnSetDefault.Click
        Try
            Dim index = CbPallets.SelectedIndex
            Dim defaultValFile As String = Nothing
            If index > -1 Then
                SaveCurPalletValues(index)
                SaveSingleVal(index, True)
                defaultValFile = Path.ChangeExtension(possiblePallets(index).Routine, ".default")
            End If
            BtnLoadDefault.Enabled = False
            If File.Exists(defaultValFile) Then
                BtnLoadDefault.Visible = True
                LbDefaultLoaded.Visible = True
                LbPalletAssignmentChanged.Visible = False
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Reloads the pallet from its default file, replacing the cached variable values and any
    ''' unsaved edits of this pallet; area checks stay as cached, see LoadPallet.
    ''' </summary>
    Private Sub BtnLoadDefault_Click(sender As Object, e As EventArgs) Handles BtnLoadDefault.Click
        Try
            Dim index = CbPallets.SelectedIndex
            If index > -1 Then
                LoadPallet(index, True)
                BtnLoadDefault.Enabled = False
                LbDefaultLoaded.Visible = True
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub BtnLoadDefault_EnabledChanged(sender As Object, e As EventArgs) Handles BtnLoadDefault.EnabledChanged
        ' The label shows exactly when a default file exists, which makes the button visible, and
        ' the button is disabled, i.e. the default is loaded and nothing has been changed since.
        LbDefaultLoaded.Visible = BtnLoadDefault.Visible And Not BtnLoadDefault.Enabled
    End Sub
#End Region

#Region "Speichervorgang"
    ''' <summary>
    ''' Writes a value file for every pallet. A pallet that was never shown still has empty lists in
    ''' userValues, so its file is left as it is.
    ''' </summary>
    Private Sub SaveValValues()
        Try
            For i = 0 To possiblePallets.Count - 1
                If userValues(i).Variables.Count > 0 OrElse userValues(i).Areas.Count > 0 Then
                    SaveSingleVal(i, False)
                End If
            Next
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the pallet's temp value file with an INI-style text: pallet geometry, counts,
    ''' "Area{i}=0|1" lines and "Value{variable}_{place}" lines. The new lines also go into
    ''' TempValFile.Content, so a later ValContent in this session reads them from memory. With
    ''' saveDefault the written file is also copied over the routine's .default file.
    ''' </summary>
    Private Sub SaveSingleVal(index As Integer, saveDefault As Boolean)
        Dim sTrace As New StackTrace
        Dim m = sTrace.GetFrame(0).GetMethod().Name
        Try
            Dim pallet As ClsPallets = possiblePallets(index)
            Dim filename = pallet.TempValFile.Name
            Dim areas = userValues(index).Areas
            Dim variables = userValues(index).Variables
            ' The old file is deleted first, so a failed write can leave the pallet without a
            ' file.
            If File.Exists(filename) Then File.Delete(filename)
            Dim val As New List(Of String) From {
                "[File settings pallet]",
                $"Fixture direction={pallet.Columns.Axis}",
                $"Row direction={pallet.Rows.Axis}",
                $"Fixture direction counter={pallet.Columns.Count}",
                $"Row direction counter={pallet.Rows.Count}",
                $"Offset fixture direction={pallet.Columns.Offset}",
                $"Offset fixture row direction={pallet.Rows.Offset}",
                $"Start offset X={pallet.StartOffset.X}",
                $"Start offset Y={pallet.StartOffset.Y}",
                $"Start offset Z={pallet.StartOffset.Z}",
                $"ID fixture Alignment file={pallet.Alignment}",
                "[File settings]",
                $"Number of clamping places={pallet.Place.Count}",
                $"Number of areas={areas.Count}",
                $"Number of values={variables.Count}"
            }

            If areas.Count > 0 Then
                val.Add("[Areas settings]")
                For i = 0 To areas.Count - 1
                    ' Checked areas are written as 1 and unchecked ones as 0; GetAreas treats only
                    ' "1" as checked.
                    val.Add($"Area{i}={Convert.ToInt32(areas(i).Checked)}")
                Next
            End If
            If variables.Count > 0 Then
                val.Add("[Values settings]")
                ' The outer loop runs over places and the inner over variables, so 2 places and 2
                ' variables give Value0_0, Value1_0, Value0_1, Value1_1. GetVariables looks values
                ' up by key, so this order does not matter when reading.
                For i = 0 To pallet.Place.Count - 1
                    For j = 0 To variables.Count - 1
                        val.Add($"Value{j}_{i}={variables(j).Values(i)}")
                    Next
                Next
            End If

            ' The fixed header lines make the list non-empty, so this branch is always taken.
            If val.Count > 0 Then
                pallet.TempValFile.Content = val.ToArray
                WriteFileContent(m, filename, val, Encoding.Default)
                If saveDefault Then
                    Dim defaultFileName = Path.ChangeExtension(pallet.Routine, ".default")
                    File.Copy(filename, defaultFileName, True)
                End If
            End If

        Catch uae As UnauthorizedAccessException
            ' An access error, e.g. on a read-only folder, is logged with its message; the file
            ' may then be missing.
            WriteError(uae.Message, True, False)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub
#End Region

End Class
