' Collects per-pallet variable values and area selections before a multi-pallet run, one pallet at
' a time. The constructor keeps the pallet list and the screen rectangle. Load creates one empty
' ClsUserValues per pallet and binds CbPallets, and each selection change first copies the grid of
' the pallet being left into its userValues entry before LoadPallet rebuilds DgvVariables and
' DgvAreas from the temp value file or the ".default" file beside the routine. The Back and Next
' buttons step through the combo box; Next on the last pallet writes a value file for every
' visited pallet and closes with OK. Context menus and key handlers fill cells, and the enabled
' state of BtnLoadDefault tracks whether the grid differs from what was loaded.
Imports System.ComponentModel
Imports System.Runtime.CompilerServices
Imports PCDMIS_OI.Utils
Imports PCDMIS_OI.PalletRun
Imports ClsArea = PCDMIS_OI.PalletRun.ClsArea
Imports ClsPallets = PCDMIS_OI.PalletRun.Multi.ClsPallets
Imports ClsUserValues = PCDMIS_OI.PalletRun.ClsUserValues
Imports ClsValues = PCDMIS_OI.PalletRun.ClsValues
Imports ClsVariable = PCDMIS_OI.PalletRun.ClsVariable
Imports WinForm = System.Windows.Forms

Public Class FrmVariablesMultiPallet

    ''' <summary>
    ''' Snapshot of one DgvVariables cell taken before an edit (row, column and formatted text);
    ''' CheckCanLoadDefault compares the cell's current text against it. Load starts it at row and
    ''' column -1, which CheckCanLoadDefault skips.
    ''' </summary>
    Public Class DgvCell
        Public Property Row As Integer
        Public Property Col As Integer
        Public Property Value As String
    End Class

    Private mp As PalletRun.Multi
    ''' <summary>
    ''' Screen rectangle from the caller; ResizeForm copies it onto the form, clamping only the left
    ''' and top edges.
    ''' </summary>
    Private rect As ClsRectangle
    ''' <summary>
    ''' Its order defines the pallet index shared by CbPallets, userValues and every method that
    ''' takes an index.
    ''' </summary>
    Private possiblePallets As BindingList(Of ClsPallets)
    Private selectedPallet As ClsPallets
    ''' <summary>
    ''' One entry per pallet at the same index as possiblePallets. Empty Variables and Areas lists
    ''' mean the pallet was never loaded, which GetVariables, GetAreas and SaveValValues rely on.
    ''' </summary>
    Private userValues As BindingList(Of ClsUserValues)
    ''' <summary>
    ''' True while the pallet image fills TlpConfigurePallet; toggled by each click on the picture
    ''' box.
    ''' </summary>
    Private imgMaximized As Boolean
    ''' <summary>
    ''' Grid column of the first used clamping place, counted with the text column at 0. LoadPallet
    ''' resets it to 0 and recomputes it; several handlers treat a value of 0 or less as 1.
    ''' </summary>
    Private firstVisibleColumn As Integer
    ''' <summary>
    ''' Column widths and row heights saved while the image is maximized, so the second click can
    ''' restore them; Nothing otherwise.
    ''' </summary>
    Private tlpGrid As TlpHelper
    Private dgVarCell As DgvCell
    ''' <summary>
    ''' Cell targeted by the latest mouse or key action; the context-menu click handlers read and
    ''' write it, so it must be set before a menu is shown.
    ''' </summary>
    Private curCell As DataGridViewCell
    ''' <summary>
    ''' Cell most recently left or where Enter was pressed; KeyUp compares its row with the current
    ''' one.
    ''' </summary>
    Private oldCell As DataGridViewCell
    ''' <summary>
    ''' Designer row heights of TlpConfigurePallet, one per row at the row's index; ResizeTlpRows
    ''' falls back to them.
    ''' </summary>
    Private tlpRows As List(Of Integer)
    Private tTip As ToolTip


    Public Sub New()

        ' Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

    End Sub

    ''' <summary>
    ''' mp is passed ByRef and kept. TlpRowsHeight runs here, before any pallet is loaded, so
    ''' tlpRows holds the designed heights rather than heights already changed by ResizeTlpRows.
    ''' </summary>
    Public Sub New(ByRef mp As PalletRun.Multi, possiblePt As BindingList(Of ClsPallets), rectangle As ClsRectangle)

        ' Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        Me.mp = mp
        rect = rectangle
        possiblePallets = possiblePt

        TlpRowsHeight(TlpConfigurePallet)

    End Sub

#Region "Form Events"
    ''' <summary>
    ''' Order matters: Labeling creates tTip and userValues is filled before CbPallets is bound,
    ''' because binding and setting SelectedIndex raise CbPallets_SelectedIndexChanged, which uses
    ''' both. Any failure is logged through WriteError and the form stays open.
    ''' </summary>
    Private Sub FrmVariablesMultiPallet_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try

            ResizeForm()
            Labeling()

            ' Col -1 makes CheckCanLoadDefault skip its comparison until a real cell snapshot is
            ' recorded.
            dgVarCell = New DgvCell With {.Col = -1, .Row = -1}

            ' Werte-Objekt initialisieren
            userValues = New BindingList(Of PalletRun.ClsUserValues)
            ' Exactly one entry per pallet, so userValues(i) always matches possiblePallets(i) and
            ' the combo box index.
            For i As Integer = 0 To possiblePallets.Count - 1
                userValues.Add(New ClsUserValues With {
                               .Areas = New BindingList(Of ClsArea),
                               .Variables = New BindingList(Of ClsVariable)
                               })

            Next

            ' Default-Button-freigebene aktivieren/deaktivieren
            BtnSetDefault.Enabled = Freigabe

            ' ComboBox "CbPallets" mit Werten befüllen
            With CbPallets
                .DisplayMember = "PalletName"
                ' Binding may already select the first pallet; the early exit in the selection
                ' handler for an unchanged pallet keeps the explicit SelectedIndex = 0 from
                ' loading it a second time.
                .DataSource = New BindingSource(possiblePallets, Nothing)
                If .Items.Count > 0 Then
                    ' Picks the longest routine file name without extension (ordered by length,
                    ' last taken), so the combo box is wide enough for every pallet; for "a.prg"
                    ' and "part_long.prg" it measures "part_long".
                    Dim name As String = possiblePallets.Select(Function(x) IO.Path.GetFileNameWithoutExtension(x.Routine)).OrderBy(Function(x) x.Length).Last()
                    Dim ext As Size = TextRenderer.MeasureText(name, .Font)
                    ' The box height is added to the measured text width, and the height itself is
                    ' kept unchanged.
                    .Size = New Size(ext.Width + .Size.Height, .Size.Height)
                    .SelectedIndex = 0
                End If

            End With

            ' Buttons anpassen
            Dim myTlp As TableLayoutPanel = Tlp1
            Dim nextIndex As Integer = myTlp.GetColumn(BtNext)
            Dim cancelIndex As Integer = myTlp.GetColumn(BtCancel)
            Dim nextText As Size = TextRenderer.MeasureText(Lng.PalettenlaufWerteDerVariablen(2), BtNext.Font)
            Dim cancelText As Size = TextRenderer.MeasureText(Lng.PalettenlaufWerteDerVariablen(3), BtCancel.Font)
            ' Width is text width plus 10 plus four left margins; text 60 px wide with a margin of
            ' 3 gives 60 + 10 + 12 = 82.
            myTlp.ColumnStyles(nextIndex).Width = (nextText.Width + 10) + (BtNext.Margin.Left * 4)
            myTlp.ColumnStyles(cancelIndex).Width = (cancelText.Width + 10) + (BtCancel.Margin.Left * 4)

            ' UseDoubleBuffered
            mdlFunktionenBerechnungen.DoubleBuffered(myTlp, True)
            mdlFunktionenBerechnungen.DoubleBuffered(TlpConfigurePallet, True)

            ' Both grids get the same formatting, fonts and cell padding so their rows line up
            ' visually.
            Dim allDgv As DataGridView() = {DgvVariables, DgvAreas}
            For Each dgv As DataGridView In allDgv
                ' DataGrid einstellen
                DgvFormat(dgv)
                Dim dfStyle As New Font("Open Sans", 9.75, FontStyle.Regular)
                dgv.Font = dfStyle
                dgv.DefaultCellStyle.Font = dfStyle
                dgv.RowsDefaultCellStyle.Font = dfStyle
                dgv.RowHeadersDefaultCellStyle.Font = dfStyle
                dgv.RowTemplate.DefaultCellStyle.Font = dfStyle
                dgv.AlternatingRowsDefaultCellStyle.Font = dfStyle
                dgv.ColumnHeadersDefaultCellStyle.Font = New Font("Open Sans", 11.25, FontStyle.Bold)
                dgv.DefaultCellStyle.Padding = New Padding(3, 0, 3, 0)
                ' UseDoubleBuffered
                mdlFunktionenBerechnungen.DoubleBuffered(dgv, True)

            Next

            ' Buttons Position anpassen
            Dim btL = LbDefaultLoaded
            Dim btS = BtnSetDefault
            Dim btLoad = BtnLoadDefault
            ' Buttons are placed right to left: the load button ends just left of LbDefaultLoaded,
            ' and the set button just left of the load button, each gap being two margins plus two
            ' border widths.
            btLoad.Location = New Point(btL.Location.X - btLoad.Size.Width - btLoad.Margin.Left * 2 - btLoad.FlatAppearance.BorderSize * 2, btLoad.Location.Y)
            btS.Location = New Point(btLoad.Location.X - btS.Size.Width - btS.Margin.Left * 2 - btS.FlatAppearance.BorderSize * 2, btS.Location.Y)

            ' Setting TopMost and clearing it again after a short pause brings the form to the
            ' front without leaving it permanently on top.
            TopMost = True
            Threading.Thread.Sleep(10)
            TopMost = False

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub


    Private Sub ResizeForm()

        ' Negative left or top values are clamped to 0 so the form does not start off screen on
        ' that side; width and height are taken as given.
        Left = If(rect.Left < 0, 0, rect.Left)
        Top = If(rect.Top < 0, 0, rect.Top)
        Width = rect.Width
        Height = rect.Height

    End Sub

    Private Sub Labeling()
        Try
            BtBack.Text = " << "
            ' With a single pallet the first pallet is also the last, so Next shows finishing text
            ' from the start, matching what CbPallets_SelectedIndexChanged sets later.
            BtNext.Text = If(possiblePallets.Count > 1, " >> ", Lng.PalettenlaufWerteDerVariablen(2))
            BtCancel.Text = Lng.PalettenlaufWerteDerVariablen(3)
            LbAreas.Text = Lng.PalettenlaufWerteDerVariablen(9)
            LbVariables.Text = Lng.PalettenlaufWerteDerVariablen(10)

            BtnSetDefault.Text = Lng.PalettenlaufWerteDerVariablen(18)
            BtnLoadDefault.Text = Lng.PalettenlaufWerteDerVariablen(19)
            LbDefaultLoaded.Text = Lng.PalettenlaufWerteDerVariablen(20)
            LbPalletAssignmentChanged.Text = Lng.PalettenlaufWerteDerVariablen(21)

            ' tTip must exist before the first pallet is selected, since
            ' CbPallets_SelectedIndexChanged sets tooltips on it.
            tTip = New ToolTip With {.ShowAlways = True, .InitialDelay = 500}
            tTip.SetToolTip(BtBack, Lng.PalettenlaufWerteDerVariablen(22))
            tTip.SetToolTip(BtNext, If(possiblePallets.Count > 1, Lng.PalettenlaufWerteDerVariablen(23), Lng.PalettenlaufWerteDerVariablen(2)))
            tTip.SetToolTip(BtCancel, Lng.PalettenlaufWerteDerVariablen(24))

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Records each row height of the given panel at its row index; the Single heights are rounded
    ''' when stored as Integer.
    ''' </summary>
    Private Sub TlpRowsHeight(tlp As TableLayoutPanel)
        tlpRows = New List(Of Integer)
        For i As Integer = 0 To (tlp.RowCount - 1)
            tlpRows.Add(tlp.RowStyles(i).Height)
        Next

    End Sub

#Region "ContextMenu"
    ''' <summary>
    ''' Lets only backspace, comma, period and the digits 0 to 9 through; every other character,
    ''' including a minus sign and control characters, is marked handled and never reaches the text
    ''' box.
    ''' </summary>
    Public Sub TbOffset_KeyPress(sender As Object, e As KeyPressEventArgs)
        If e.KeyChar = Chr(Keys.Back) Then
            Return
        End If
        Select Case Asc(e.KeyChar)
            Case CInt(Keys.Back)
                Return
            Case 44 '. Komma
                Return
            Case 46 '. Punkt
                Return
        End Select
        If Asc(e.KeyChar) >= 48 AndAlso Asc(e.KeyChar) <= 57 Then '. z.B. Zahl(0-9)
        Else
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Comma is turned into a period and parsed with the invariant culture, so "1,5" and "1.5" both
    ''' store 1.5. Text that does not parse, and values of 0 or below, leave
    ''' APPSetting.OffsetWertZumHochzaehlen unchanged.
    ''' </summary>
    Private Sub TbOffset_TextChanged(sender As Object, e As EventArgs)
        Try
            Dim myToolStripTextBox As ToolStripTextBox = sender
            Dim wert As String = myToolStripTextBox.Text.Replace(",", ".")
            Dim offset As Double
            If Double.TryParse(wert, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, offset) Then
                If offset > 0.0 Then APPSetting.OffsetWertZumHochzaehlen = offset
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub ComboBoxEinstellungen_Click(sender As Object, e As EventArgs)
        Try
            Dim myComboBox As ToolStripComboBox = sender
            ' Stored as the item index in text form; item 0 is text entry 16 and item 1 is text
            ' entry 15, the same mapping DgvVariables_MouseDown and DgvVariables_KeyDown read
            ' back.
            APPSetting.TabRichtungVariablenPalettenlauf = CStr(myComboBox.SelectedIndex)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Shared click handler for the settings menu items; the action is chosen by comparing the item
    ''' text with the Lng.PalettenlaufWerteDerVariablen entries. Any cell whose text actually
    ''' changes enables BtnLoadDefault.
    ''' </summary>
    Private Sub ContextMenuEinstellungen_Click(sender As Object, e As EventArgs)

        Try
            Dim changeUserValue As Boolean = False

            Dim item As ToolStripMenuItem = sender
            Dim userCell As DataGridViewCell = Nothing
            With DgvVariables
                Select Case item.Text
                    ' Each visible column right of curCell gets the last visible value to its left
                    ' plus the offset. With 10 in column 1, offset 1 and columns 2 and 3 visible:
                    ' column 2 becomes 10 + 1 = 11, then column 3 reads that 11 and becomes 12.
                    ' Hidden columns are skipped and the chain continues from the last visible
                    ' one.
                    Case Lng.PalettenlaufWerteDerVariablen(12) 'Nach rechts hochzählen
                        Dim curVal As String = curCell.Value
                        Dim lVal As Double
                        For i As Integer = curCell.ColumnIndex + 1 To .Columns.Count - 1
                            If .Item(i, curCell.RowIndex).Visible Then
                                ' GetLastValue searches only the row of curCell, from just left of
                                ' column i back to the start column, so each step builds on the
                                ' value written in the step before.
                                lVal = CType(GetLastValue(curCell.ColumnIndex, i), Double) + CType(APPSetting.OffsetWertZumHochzaehlen, Double)
                                userCell = .Item(i, curCell.RowIndex)
                                If userCell IsNot Nothing Then
                                    If Not userCell.Value?.ToString.Equals(lVal.ToString) Then changeUserValue = True
                                    userCell.Value = lVal
                                End If
                            End If
                        Next
                    Case Else
                        ' The remaining actions need a place column as the last clicked column;
                        ' the text column (0) or a click outside cells (-1) does nothing.
                        If LetzteSpalte > 0 Then
                            If item.Text.Equals(Lng.PalettenlaufWerteDerVariablen(7)) Then
                                ' Dialog "Wiederholen" zeigen, prüft selbst auf vorhandene Werte in anderen Zeilen
                                Dim frmSpaltenauswahl As New FrmSpaltenauswahl(DgvVariables)
                                frmSpaltenauswahl.Show()
                            ElseIf item.Text.Equals(Lng.PalettenlaufWerteDerVariablen(8)) Then
                                ' Takes the formatted text of the last clicked column in every
                                ' row, then writes it into every visible place column of the same
                                ' row.
                                Dim lastColumn As List(Of String) = (From r As DataGridViewRow In .Rows Select r.Cells(LetzteSpalte).FormattedValue.ToString).ToList
                                For col As Integer = 1 To .ColumnCount - 1
                                    If .Columns(col).Visible Then
                                        For row As Integer = 0 To .RowCount - 1
                                            userCell = .Item(col, row)
                                            If userCell IsNot Nothing Then
                                                If Not userCell.FormattedValue.Equals(lastColumn(row)) Then changeUserValue = True
                                                userCell.Value = lastColumn(row)
                                            End If
                                        Next
                                    End If
                                Next
                            ElseIf item.Text.Equals(Lng.PalettenlaufWerteDerVariablen(17)) Then
                                ' Copies the value of curCell into every visible place column of
                                ' its own row.
                                Dim curVal As String = .Item(curCell.ColumnIndex, curCell.RowIndex).Value
                                For col As Integer = 1 To .ColumnCount - 1
                                    If .Columns(col).Visible Then
                                        userCell = .Item(col, curCell.RowIndex)
                                        If userCell IsNot Nothing Then
                                            If Not userCell.Value?.ToString.Equals(curVal) Then changeUserValue = True
                                            userCell.Value = curVal
                                        End If
                                    End If
                                Next
                            End If
                        End If
                End Select
            End With
            ' Enabling the button marks the grid as different from the loaded values so the user
            ' can reload them.
            If changeUserValue Then BtnLoadDefault.Enabled = True
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Click handler for preselection menu items: text entry 13 clears the cell, any other item
    ''' writes its own text. The cell is made current first so SetForAll can read its row and
    ''' column.
    ''' </summary>
    Private Sub ContextMenuDGV_Click(sender As Object, e As EventArgs)
        Try
            Dim item As ToolStripMenuItem = sender
            With DgvVariables
                curCell.Value = If(item.Text.Equals(Lng.PalettenlaufWerteDerVariablen(13)), "", item.Text)
                .CurrentCell = curCell

                If firstVisibleColumn <= 0 Then firstVisibleColumn = 1
                ' Only an edit in the first visible place column is spread to the other places,
                ' and only for variables flagged ForAll.
                If curCell.ColumnIndex = firstVisibleColumn Then SetForAll(DgvVariables, DgvVariables.CurrentCell.RowIndex, DgvVariables.CurrentCell.ColumnIndex)
            End With


        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Hover styling for the custom menu items: bold with the colour passed through AdjustColor
    ''' from white; MouseLeave reverts to regular with the colour from black.
    ''' </summary>
    Private Sub Menu_MouseMove(sender As Object, e As EventArgs)
        Dim item As ToolStripMenuItem = sender
        item.ForeColor = AdjustColor(Color.White, Nothing, Nothing)
        item.Font = New Font(item.Font, FontStyle.Bold)
    End Sub

    Private Sub Menu_MouseLeave(sender As Object, e As EventArgs)
        Dim item As ToolStripMenuItem = sender
        item.ForeColor = AdjustColor(Color.Black, Nothing, Nothing)
        item.Font = New Font(item.Font, FontStyle.Regular)
    End Sub
#End Region

#Region "TlpConfigurePallet"
    ''' <summary>
    ''' Uses the pallet's own image file when it exists, otherwise the file from
    ''' ImageFileRoutineBased. The picture is copied into a new Bitmap inside the Using blocks, so
    ''' the image stays usable after the stream is closed and the file is not held open. Returns
    ''' Nothing when no file is found or reading fails.
    ''' </summary>
    Private Function PalletImage(pallet As ClsPallets) As Image
        Dim image As Image = Nothing
        Try
            Dim palletImg = If(IO.File.Exists(pallet.Image), pallet.Image, ImageFileRoutineBased(pallet.Routine))
            If palletImg IsNot Nothing AndAlso IO.File.Exists(palletImg) Then
                Using fs As New IO.FileStream(palletImg, IO.FileMode.Open, IO.FileAccess.Read)
                    Using src As Drawing.Image = Drawing.Image.FromStream(fs)
                        image = New Bitmap(src)
                    End Using
                End Using
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        Return image

    End Function

    ''' <summary>
    ''' Toggles the pallet image between its normal cell and the whole TlpConfigurePallet. The
    ''' picture is hidden and layout suspended while row and column sizes change; the Finally block
    ''' resumes layout and shows it again even when an error occurs.
    ''' </summary>
    Private Sub PbPalletImage_Click(sender As Object, e As EventArgs) Handles PbPalletImage.Click
        Dim tlp As TableLayoutPanel = TlpConfigurePallet
        Dim pb As PictureBox = sender
        Dim cntrlPos As TableLayoutPanelCellPosition

        Try
            Try '. Click beim Bild (Pbox) im tlp "TlpConfigurePallet"
                cntrlPos = tlp.GetCellPosition(pb)
                pb.Visible = False
                tlp.SuspendLayout()

                ' The snapshot is taken only on the first click of a maximize/restore pair, so it
                ' holds the sizes in force just before maximizing.
                If tlpGrid Is Nothing Then
                    '. - Instanzieren Objekt
                    tlpGrid = New TlpHelper
                    tlpGrid.Row = New List(Of TlpCells)
                    tlpGrid.Col = New List(Of TlpCells)

                    '. - Spalten ermitteln
                    For i As Integer = 0 To tlp.ColumnCount - 1
                        tlpGrid.Col.Add(New TlpCells() With {.Index = i,
                                        .Original = tlp.ColumnStyles(i).Width,
                                        .Show = (.Original > 0)})
                    Next

                    '. Zeilen ermitteln
                    For i As Integer = 0 To tlp.RowCount - 1
                        tlpGrid.Row.Add(New TlpCells With {.Index = i,
                                        .Original = tlp.RowStyles(i).Height,
                                        .Show = (.Original > 0)})
                    Next

                End If

                If Not imgMaximized Then '. Bild maximieren
                    '. Spalten ausblenden
                    For i As Integer = 0 To tlp.ColumnCount - 1
                        ' Every column and row except the picture's own is set to size 0, leaving
                        ' the picture cell to take all space.
                        If Not i = cntrlPos.Column Then tlp.ColumnStyles(i).Width = 0
                    Next

                    '. Zeilen ausblenden
                    For i As Integer = 0 To tlp.RowCount - 1
                        If Not i = cntrlPos.Row Then tlp.RowStyles(i).Height = 0
                    Next

                Else
                    '. Show Spalten
                    For i As Integer = 0 To tlpGrid.Col.Count - 1
                        tlp.ColumnStyles(i).Width = tlpGrid.Col(i).Original
                    Next

                    '. Show Zeilen
                    For i As Integer = 0 To tlpGrid.Row.Count - 1
                        tlp.RowStyles(i).Height = tlpGrid.Row(i).Original
                    Next

                    ' Discarded after restoring so the next maximize records fresh sizes, for
                    ' example after a different pallet changed the row heights.
                    tlpGrid = Nothing '. Helfer löschen

                End If

                imgMaximized = Not imgMaximized
                ' The pallet selector is hidden while the image is maximized.
                CbPallets.Visible = Not imgMaximized

            Catch ex As Exception
                WriteError(ex.Message, False, False)
            End Try

        Finally
            tlp.ResumeLayout()
            pb.Visible = True
        End Try
    End Sub

    ''' <summary>
    ''' Resizes TlpConfigurePallet rows for the controls in exclude, which have nothing to show. A
    ''' row whose column-0 control is excluded collapses to 0. Percent rows get 100 when the image
    ''' and one grid are excluded, 50 when only one of the grids or only the image is excluded, and
    ''' their designer height otherwise; absolute rows always return to their designer height.
    ''' Example: no areas and no image leaves the variables row at 100.
    ''' </summary>
    Private Sub ResizeTlpRows(exclude As Control())
        Dim tlp As TableLayoutPanel = TlpConfigurePallet
        Dim resizeVar As Boolean = exclude.Contains(DgvVariables)
        Dim resizeAreas As Boolean = exclude.Contains(DgvAreas)
        Dim resizeImg As Boolean = exclude.Contains(PbPalletImage)

        Try
            tlp.SuspendLayout()
            Dim rowStyles As TableLayoutRowStyleCollection = tlp.RowStyles
            For i As Integer = 0 To (tlp.RowCount - 1)
                Dim cntrl = tlp.GetControlFromPosition(0, i)
                If cntrl IsNot Nothing AndAlso exclude.Contains(cntrl) Then
                    Dim cpos = tlp.GetCellPosition(cntrl)
                    tlp.RowStyles(cpos.Row).Height = 0
                    Continue For
                End If

                If rowStyles(i).SizeType = SizeType.Percent Then
                    If resizeAreas Then
                        If resizeImg Then
                            tlp.RowStyles(i).Height = 100
                            Continue For
                        End If
                    End If

                    If resizeVar Then
                        If resizeImg Then
                            tlp.RowStyles(i).Height = 100
                            Continue For
                        End If
                    End If

                    If resizeVar Then
                        tlp.RowStyles(i).Height = 50
                        Continue For
                    End If

                    If resizeAreas Then
                        tlp.RowStyles(i).Height = 50
                        Continue For
                    End If

                    If resizeImg Then
                        tlp.RowStyles(i).Height = 50
                        Continue For
                    End If

                    tlp.RowStyles(i).Height = tlpRows(i)
                Else
                    tlp.RowStyles(i).Height = tlpRows(i)
                End If
            Next

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        Finally
            tlp.ResumeLayout()
        End Try

    End Sub

    ''' <summary>
    ''' Height for a grid row: header height plus all rows, capped at the form height divided by 2.5
    ''' without an image or 3 with one, plus the scroll bar, the margins and 3.
    ''' </summary>
    Private Function TlpRowHeight(dgv As DataGridView) As Integer
        Try
            Dim myHeight As Integer = dgv.ColumnHeadersHeight + (dgv.RowCount * dgv.RowTemplate.Height)
            Dim scrollBarHeight As Integer = SystemInformation.HorizontalScrollBarHeight
            Dim pb As PictureBox = PbPalletImage
            Dim hValue As Double = If(pb.Image Is Nothing, 2.5F, 3.0F)

            If myHeight > (CType(Me.Height / hValue, Integer)) Then
                myHeight = CType(Me.Height / hValue, Integer)
            End If

            Return myHeight + scrollBarHeight + dgv.Margin.Top + dgv.Margin.Bottom + 3
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Function

    ''' <summary>
    ''' Walks left from the column before endCol down to startCol in the row of curCell and returns
    ''' the first visible cell's value; Nothing when none of them is visible.
    ''' </summary>
    Private Function GetLastValue(startCol As Integer, endCol As Integer) As String
        Try
            For j As Integer = endCol - 1 To startCol Step -1
                If DgvVariables.Rows(curCell.RowIndex).Cells(j).Visible Then
                    Return DgvVariables.Rows(curCell.RowIndex).Cells(j).Value
                End If
            Next
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Copies the grids back into userValues(index). Grid column c maps to Values(c - 1) because
    ''' column 0 holds the variable text; hidden columns are skipped, so their stored values stay.
    ''' Requires the grid rows to come from the same lists, which LoadPallet guarantees for the
    ''' selected pallet.
    ''' </summary>
    Private Sub SaveCurPalletValues(index As Integer)
        Try
            With DgvVariables
                For row As Integer = 0 To .RowCount - 1
                    For col As Integer = 1 To .ColumnCount - 1
                        If .Columns(col).Visible Then
                            userValues(index).Variables(row).Values(col - 1).Value = CType(.Item(col, row).FormattedValue, String)
                        End If
                    Next
                Next
            End With

            With DgvAreas
                For row As Integer = 0 To .RowCount - 1
                    ' Column 1 of DgvAreas is the check column; column 0 is the read-only area
                    ' text.
                    userValues(index).Areas(row).Checked = CType(.Item(1, row).Value, Boolean)
                Next
            End With

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try

    End Sub

    ''' <summary>
    ''' For a ForAll variable, copies the edited cell's text to every visible place column right of
    ''' firstVisibleColumn in that row. EditedFormattedValue includes text not yet committed.
    ''' Example: place 1 unused, places 2 and 3 used gives firstVisibleColumn 2, so typing "A" in
    ''' column 2 also puts "A" in column 3.
    ''' </summary>
    Private Sub SetForAll(dgv As DataGridView, iRow As Integer, iCol As Integer)
        Try
            If iCol <= 0 Then Return

            Dim i As Integer = possiblePallets.IndexOf(selectedPallet)
            If userValues(i).Variables(iRow).ForAll Then
                With dgv
                    .SuspendLayout()
                    Dim selZell As String = .Rows(iRow).Cells(iCol).EditedFormattedValue
                    For col As Integer = firstVisibleColumn + 1 To .ColumnCount - 1
                        If .Rows(iRow).Cells(col).Visible Then .Rows(iRow).Cells(col).Value = selZell
                    Next
                    .ResumeLayout()
                End With
            End If

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

#End Region

#Region "Navigation"
    ''' <summary>
    ''' Only the left button navigates. The button is hidden on the first pallet, so the new index
    ''' stays 0 or above; the selection handler saves the pallet being left.
    ''' </summary>
    Private Sub BtBack_MouseDown(sender As Object, e As MouseEventArgs) Handles BtBack.MouseDown
        Try
            If e.Button = MouseButtons.Left Then
                Me.CbPallets.SelectedIndex = possiblePallets.IndexOf(selectedPallet) - 1
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' On the last pallet the current grid is saved into userValues, SaveValValues writes the files
    ''' of every visited pallet, and the form closes with OK. Otherwise it moves one pallet on and
    ''' the selection handler saves the current one.
    ''' </summary>
    Private Sub BtNext_MouseDown(sender As Object, e As MouseEventArgs) Handles BtNext.MouseDown
        Try
            If e.Button = MouseButtons.Left Then
                If selectedPallet Is possiblePallets.Last Then
                    SaveCurPalletValues(CbPallets.SelectedIndex)
                    SaveValValues() '. Werte speichern
                    DialogResult = DialogResult.OK
                    Close()
                Else
                    Me.CbPallets.SelectedIndex = (possiblePallets.IndexOf(selectedPallet) + 1)
                End If
            End If

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Runs on every pallet change. The grid of the pallet being left must be saved before
    ''' LoadPallet clears the grids, or its edits would be lost.
    ''' </summary>
    Private Sub CbPallets_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CbPallets.SelectedIndexChanged
        Try
            Dim cb As CustControl.CustomComboBox = sender
            If cb.SelectedIndex > -1 Then
                ' Reselecting the pallet already shown does nothing, so the grid is neither saved
                ' nor reloaded.
                If selectedPallet IsNot Nothing AndAlso cb.SelectedValue.Equals(selectedPallet) Then Exit Sub

                ' On the first selection selectedPallet is Nothing, no entry matches, and nothing
                ' is saved.
                Dim i As Integer = possiblePallets.ToList.FindIndex(Function(x) x.Equals(selectedPallet))
                If i > -1 Then
                    '. Alte Werte vorher speichern
                    SaveCurPalletValues(i)

                End If

                selectedPallet = possiblePallets(cb.SelectedIndex)

                BtBack.Visible = Not (selectedPallet Is possiblePallets.First)
                BtNext.Text = If(Not (selectedPallet Is possiblePallets.Last), " >> ", Lng.PalettenlaufWerteDerVariablen(2))

                With Tlp1
                    Dim i1 As Integer = .GetColumn(BtNext)
                    Dim wb1 As Size = TextRenderer.MeasureText(BtNext.Text, BtNext.Font)
                    ' Next changes between arrow and finishing text, so its column is resized with
                    ' the same formula as in Load.
                    .ColumnStyles(i1).Width = (wb1.Width + 10) + (BtNext.Margin.Left * 4)
                End With
                tTip.SetToolTip(BtNext, If(Not (selectedPallet Is possiblePallets.Last), Lng.PalettenlaufWerteDerVariablen(23), Lng.PalettenlaufWerteDerVariablen(2)))

                ' CellEndEdit is detached while the grid is rebuilt so filling cells does not run
                ' CheckCanLoadDefault or SetForAll.
                RemoveHandler DgvVariables.CellEndEdit, AddressOf DgvVariables_CellEndEdit
                LoadPallet(cb.SelectedIndex, APPSetting.LoadDefaultValuesPallet)
                AddHandler DgvVariables.CellEndEdit, AddressOf DgvVariables_CellEndEdit

                CbPallets.Focus()
                tTip.SetToolTip(CbPallets, selectedPallet.Routine)

            End If

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds both grids for selectedPallet from the value dictionary. Returns True only when its
    ''' CfgFile exists and at least one variable or area is declared; otherwise it returns False,
    ''' with the grids cleared if the file existed and untouched if not. Layouts are resumed and
    ''' selections cleared in Finally on every path.
    ''' </summary>
    Private Function LoadPallet(index As Integer, loadDefault As Boolean) As Boolean
        Dim tlp As TableLayoutPanel = TlpConfigurePallet
        Dim dgv As DataGridView = DgvVariables
        Dim gridAreas As DataGridView = DgvAreas

        Try
            If IO.File.Exists(selectedPallet.CfgFile) Then
                tlp.SuspendLayout()
                dgv.SuspendLayout()
                gridAreas.SuspendLayout()
                dgv.Columns.Clear()
                dgv.Rows.Clear()
                gridAreas.DataSource = Nothing

                ' Reset so the first visible column is recomputed for this pallet's places.
                firstVisibleColumn = 0

                '. Inhalt der temp.Values-Datei laden
                Dim palletValDefault As String = IO.Path.ChangeExtension(selectedPallet.Routine, ".default")

                Dim valDict As Dictionary(Of String, String) = ValContent(palletValDefault, loadDefault)

                ' loadDefault forces GetVariables to rebuild the list from the file; otherwise
                ' values edited earlier for this pallet are reused.
                Dim vars As BindingList(Of ClsVariable) = GetVariables(index, valDict, loadDefault)
                Dim areas As BindingList(Of ClsArea) = GetAreas(index, valDict)

                If vars.Count > 0 Or areas.Count > 0 Then

                    '. DGV füllen
                    If vars.Count > 0 Then
                        ' CellValueChanged is detached while rows are added so filling the grid
                        ' does not enable BtnLoadDefault.
                        RemoveHandler DgvVariables.CellValueChanged, AddressOf DgvVariables_CellValueChanged

                        Dim myColumnSize As Size
                        Dim column As DataGridViewTextBoxColumn
                        Dim headerName As String

                        ' One column per clamping place, hidden when the place is unused.
                        ' firstVisibleColumn is stored as i + 1 because the text column is
                        ' inserted at index 0 afterwards: places [unused, used, used] give 2, the
                        ' grid index of the second place after the insert.
                        For i As Integer = 0 To selectedPallet.Place.Count - 1
                            headerName = $"{Lng.PalettenlaufWerteDerVariablen(5)} {i + 1}"
                            myColumnSize = TextRenderer.MeasureText(headerName, dgv.ColumnHeadersDefaultCellStyle.Font)
                            column = New WinForm.DataGridViewTextBoxColumn With {
                                .HeaderText = headerName,
                                .AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells,
                                .SortMode = DataGridViewColumnSortMode.NotSortable,
                                .MinimumWidth = myColumnSize.Width + 20
                            }
                            dgv.Columns.Add(column)
                            dgv.Columns(i).Visible = selectedPallet.Place(i).Use
                            If firstVisibleColumn <= 0 Then
                                If dgv.Columns(i).Visible Then firstVisibleColumn = i + 1
                            End If
                        Next

                        myColumnSize = TextRenderer.MeasureText(Lng.PalettenlaufWerteDerVariablen(4), dgv.ColumnHeadersDefaultCellStyle.Font)

                        column = New WinForm.DataGridViewTextBoxColumn With {
                            .HeaderText = Lng.PalettenlaufWerteDerVariablen(4),
                            .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill,
                            .SortMode = DataGridViewColumnSortMode.NotSortable,
                            .MinimumWidth = myColumnSize.Width + 50,
                            .ReadOnly = True
                        }

                        ' Inserting the text column last shifts place i to grid column i + 1, the
                        ' mapping SaveCurPalletValues relies on.
                        dgv.Columns.Insert(0, column)

                        Dim row As List(Of String)
                        For i As Integer = 0 To vars.Count - 1
                            ' A row is the place values in place order, with the variable comment
                            ' in front, or its ID when the comment is empty.
                            row = vars(i).Values.Select(Function(x) x.Value).ToList
                            If Not String.IsNullOrEmpty(vars(i).Comment) Then
                                row.Insert(0, vars(i).Comment)
                            Else
                                row.Insert(0, vars(i).ID)
                            End If

                            dgv.Rows.Add(row.ToArray)

                            Call WriteRowNumber(dgv, i)
                        Next
                        AddHandler DgvVariables.CellValueChanged, AddressOf DgvVariables_CellValueChanged
                    End If

                    '. DGV_Areas füllen
                    If areas.Count > 0 Then

                        Dim spaltenbr As Size = TextRenderer.MeasureText(Lng.PalettenlaufWerteDerVariablen(4), gridAreas.ColumnHeadersDefaultCellStyle.Font)

                        ' DgvAreas is bound straight to the list in userValues, so check changes
                        ' reach the same ClsArea objects.
                        gridAreas.DataSource = areas
                        gridAreas.Columns(0).HeaderText = Lng.PalettenlaufWerteDerVariablen(4)
                        gridAreas.Columns(1).HeaderText = "✔"
                        gridAreas.Columns(0).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
                        gridAreas.Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
                        gridAreas.Columns(1).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                        gridAreas.Columns(0).MinimumWidth = spaltenbr.Width + 50
                        gridAreas.Columns(1).MinimumWidth = 50

                        gridAreas.Columns.Cast(Of DataGridViewColumn).ToList.ForEach(Sub(c) c.SortMode = DataGridViewColumnSortMode.NotSortable)

                        For i As Integer = 0 To areas.Count - 1
                            WriteRowNumber(gridAreas, i)
                        Next
                        gridAreas.Columns(0).ReadOnly = True

                    End If

                    '. Objekte vor Bild mit z.B. "PanVariables"
                    Dim ctrl As New List(Of Control)
                    ' Collects the controls that have nothing to show; ResizeTlpRows collapses
                    ' their rows and shares the space among the rest.
                    If vars.Count <= 0 Then ctrl.AddRange(New Control() {PanVar, dgv})
                    If areas.Count <= 0 Then ctrl.AddRange(New Control() {LbAreas, gridAreas})

                    '. Image einstellen
                    Dim img As Image = PalletImage(selectedPallet)

                    PbPalletImage.Image = img
                    If img Is Nothing Then ctrl.Add(PbPalletImage)

                    ResizeTlpRows(ctrl.ToArray)

                    '. "LbPalletAssignmentChanged" einstellen
                    Dim val As Boolean = loadDefault AndAlso ContentNotEqualsDefault(dgv, palletValDefault)
                    LbPalletAssignmentChanged.Visible = val

                    Return True
                End If
            End If

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        Finally
            tlp.ResumeLayout()
            dgv.ClearSelection()
            dgv.ResumeLayout()
            gridAreas.ClearSelection()
            gridAreas.ResumeLayout()
        End Try

        Return False

    End Function

    ''' <summary>
    ''' Writes the 1-based row number into the row header. The header width is recalculated for each
    ''' row, so after the loop it fits the last and widest number: with 12 rows it is the width of
    ''' "12" plus 30.
    ''' </summary>
    Private Sub WriteRowNumber(dgv As DataGridView, index As Integer)
        Try
            Dim headerName As String = $"{index + 1}"
            dgv.Rows(index).HeaderCell.Value = headerName
            dgv.RowHeadersWidth = CType(TextRenderer.MeasureText(headerName, dgv.Font).Width, Integer) + 30
            dgv.Rows(index).HeaderCell.Style.ForeColor = Color.LightGray
            dgv.Rows(index).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds the variable list when it is empty or changeUserValues is set; otherwise returns
    ''' the stored list unchanged. After CfgDateiLesen runs, the variables come from
    ''' PalettenDeklarierteVariablen, and each place value is looked up under the key
    ''' "Value{variable}_{place}", the format SaveSingleVal writes. On failure an empty list is
    ''' returned.
    ''' </summary>
    Private Function GetVariables(index As Integer, valDict As Dictionary(Of String, String), changeUserValues As Boolean) As BindingList(Of ClsVariable)
        Try
            Dim cfgLoaded As Boolean
            If userValues(index).Variables.Count <= 0 Or changeUserValues Then
                cfgLoaded = CfgDateiLesen(selectedPallet.CfgFile)

                userValues(index).Variables = New BindingList(Of ClsVariable)

                ' Only keys that begin with "Value" and contain an underscore are kept, such as
                ' "Value0_1".
                Dim dictValue = valDict.Where(Function(x) x.Key.StartsWith("Value") AndAlso x.Key.Contains("_")).ToDictionary(Function(k) k.Key, Function(v) v.Value)

                If PalettenDeklarierteVariablen IsNot Nothing AndAlso PalettenDeklarierteVariablen.Length > 0 Then
                    'Get Firstplace number aktive Place => DefaultValue;
                    Dim firstPlace = selectedPallet.Place.Where(Function(x) x.Use).Select(Function(x) x.PlaceNumber).FirstOrDefault

                    For i As Integer = 0 To PalettenDeklarierteVariablen.Length - 1
                        userValues(index).Variables.Add(New ClsVariable With {
                                                       .ID = PalettenDeklarierteVariablen(i).Name,
                                                       .Comment = PalettenDeklarierteVariablen(i).Kommentar,
                                                       .ForAll = PalettenDeklarierteVariablen(i).ForAll,
                                                       .PreselectionString = PalettenDeklarierteVariablen(i).VorauswahlString,
                                                       .Reset = PalettenDeklarierteVariablen(i).BeimStartNullen,
                                                       .Values = New BindingList(Of ClsValues)
                                                       })

                        For j As Integer = 0 To selectedPallet.Place.Count - 1
                            Dim place As String = $"Place{j + 1}"
                            Dim value As String = ""

                            ' A variable flagged to reset at start always gets an empty value for
                            ' every place.
                            If Not userValues(index).Variables(i).Reset Then
                                Dim keyPair = dictValue.FirstOrDefault(Function(kv) kv.Key.Equals($"Value{i}_{j}"))

                                If keyPair.Key IsNot Nothing Then
                                    Dim json = dictValue.TryGetKeyValue(keyPair.Key)
                                    If json IsNot Nothing Then
                                        value = json.Value.Value
                                    End If

                                Else
                                    ' Without a stored value the first preselection option is
                                    ' used: "A|B|C" gives "A", and an empty preselection string
                                    ' gives an empty value.
                                    value = userValues(index).Variables(i).PreselectionString.Split("|"c)(0)
                                End If
                            End If

                            userValues(index).Variables(i).Values.Add(New ClsValues With {.Place = place, .Value = value})
                        Next
                    Next
                End If
            End If
            Return userValues(index).Variables
        Catch ex As Exception
            If Debugger.IsAttached Then Stop
            WriteError(ex.StackTrace, True, False)
        End Try
        Return New BindingList(Of ClsVariable)

    End Function


    ''' <summary>
    ''' Builds the area list only when it is still empty, so later calls return the stored list with
    ''' the user's checks. After CfgDateiLesen runs, each declared area becomes one entry, its text
    ''' being the comment, or the name when the comment is empty.
    ''' </summary>
    Private Function GetAreas(index As Integer, valDict As Dictionary(Of String, String)) As BindingList(Of ClsArea)

        Try
            Dim cfgLoaded As Boolean
            If userValues(index).Areas.Count <= 0 Then
                cfgLoaded = CfgDateiLesen(selectedPallet.CfgFile)
                userValues(index).Areas = New BindingList(Of ClsArea)

                If PalettenDeklarierteBereiche IsNot Nothing AndAlso PalettenDeklarierteBereiche.Length > 0 Then
                    ' Keeps keys made of "Area" followed by an integer, such as "Area3".
                    Dim dictValue = valDict.Where(Function(x) x.Key.Substring(0, "Area".Length).Equals("Area") AndAlso Integer.TryParse(x.Key.Substring("Area".Length), 0)).ToDictionary(Function(k) k.Key, Function(v) v.Value)

                    For i As Integer = 0 To PalettenDeklarierteBereiche.Length - 1
                        Dim checked As Boolean = False
                        Dim checkValueKeyPairStr As String

                        ' Areas are matched by position: the i-th Area entry in the dictionary's
                        ' enumeration order, not by the number in its key. Only "1" counts as
                        ' checked, and areas flagged to reset at start stay unchecked.
                        If Not PalettenDeklarierteBereiche(i).BeimStartNullen AndAlso dictValue.Values.Count > i Then
                            checkValueKeyPairStr = dictValue.Values(i)
                            checked = checkValueKeyPairStr.Equals("1")
                        End If

                        '. Set "Comment" or "Name" for text of area
                        Dim areaName As String = If(Not String.IsNullOrEmpty(PalettenDeklarierteBereiche(i).Kommentar),
                            PalettenDeklarierteBereiche(i).Kommentar,
                            PalettenDeklarierteBereiche(i).Name)

                        userValues(index).Areas.Add(New ClsArea With {
                                                    .ID = areaName,
                                                    .Checked = checked})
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
    ''' Returns the key/value pairs of the pallet's temp value file, or of the default file when
    ''' loadDefault is set and that file exists. Also sets the default controls: BtnLoadDefault is
    ''' visible only when the default file exists and disabled while defaults are being loaded, and
    ''' LbDefaultLoaded shows exactly in that case.
    ''' </summary>
    Private Function ValContent(valDefault As String, loadDefault As Boolean) As Dictionary(Of String, String)
        Dim sTrace As New StackTrace
        Dim m = sTrace.GetFrame(0).GetMethod().Name
        Try
            Dim val = selectedPallet.TempValFile.Content
            Dim bLoadDefault = loadDefault AndAlso File.Exists(valDefault)
            BtnLoadDefault.Visible = File.Exists(valDefault)
            BtnLoadDefault.Enabled = Not bLoadDefault
            LbDefaultLoaded.Visible = BtnLoadDefault.Visible And Not BtnLoadDefault.Enabled
            If bLoadDefault Then val = GetFileContent(m, valDefault, Nothing)
            If val.Length > 0 Then
                ' Each line is split at its first '=': "Value0_1=12.5" gives key "Value0_1" and
                ' value "12.5", and an "=" inside the value is kept. A line without '=', such as a
                ' section header, becomes both key and value. A duplicate key makes ToDictionary
                ' throw, and the caught error leads to an empty dictionary.
                Return val.ToDictionary(Function(x) x.Split("="c)(0), Function(v) v.Substring(v.IndexOf(New String("="c)) + 1))
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        Return New Dictionary(Of String, String)
    End Function
    Private Function GetCount(number As String, valDict As Dictionary(Of String, String)) As Integer
        Dim kp = valDict.FirstOrDefault(Function(kv) kv.Key.Equals(number))
        Dim count As Integer = 0
        Try

            If kp.Value IsNot Nothing Then
                Dim json = valDict.TryGetKeyValue(kp.Key)
                If json IsNot Nothing Then
                    count = json.Value.Value
                End If
            End If
        Catch ex As Exception

            WriteError(ex.StackTrace, True, False)
        End Try
        Return count
    End Function
#End Region

#Region "DgvAreas"
    ''' <summary>
    ''' Keeps the current cell off the read-only text column, moving it to the check column of the
    ''' same row.
    ''' </summary>
    Private Sub DgvAreas_SelectionChanged(sender As Object, e As EventArgs) Handles DgvAreas.SelectionChanged
        Dim dgv As DataGridView = sender
        If dgv.CurrentCell Is Nothing Then Exit Sub

        If dgv.CurrentCell.ColumnIndex = 0 Then dgv.CurrentCell = dgv.Item(1, dgv.CurrentCell.RowIndex)
    End Sub
#End Region

#Region "DgvVariables"
    ''' <summary>
    ''' Clicking a place column makes the grid editable; clicking the text column makes it
    ''' read-only, deselects that cell and selects the cell whose column index is the first used
    ''' place's PlaceNumber. LetzteSpalte and LetzteZeile record the click for the settings menu.
    ''' </summary>
    Private Sub DgvVariables_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles DgvVariables.CellClick
        Try
            Dim dgv As DataGridView = sender
            If dgv.CurrentCell IsNot Nothing Then
                If e.ColumnIndex > 0 Then
                    dgv.ReadOnly = False
                Else
                    dgv.ReadOnly = True
                    Try
                        dgv(0, dgv.CurrentCell.RowIndex).Selected = False
                        Dim i As Integer = (From x In selectedPallet.Place Where x.Use Select x.PlaceNumber).FirstOrDefault

                        If i > -1 Then
                            dgv(i, dgv.CurrentCell.RowIndex).Selected = True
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
    ''' Right click builds and shows the settings menu; left click records a DgvCell snapshot and
    ''' opens the preselection menu. A click on a place cell makes it current first, and
    ''' LetzteSpalte and LetzteZeile are updated for any click, even outside cells (-1).
    ''' </summary>
    Private Sub DgvVariables_MouseDown(sender As Object, e As MouseEventArgs) Handles DgvVariables.MouseDown
        Try
            Dim dgv As DataGridView = sender
            Dim hoveredCell As DataGridView.HitTestInfo = dgv.HitTest(e.Location.X, e.Location.Y)
            If dgv.RowCount <= 0 Then Return
            If hoveredCell.ColumnIndex > 0 AndAlso hoveredCell.RowIndex > -1 Then dgv.CurrentCell = dgv.Rows(hoveredCell.RowIndex).Cells(hoveredCell.ColumnIndex)

            LetzteSpalte = hoveredCell.ColumnIndex
            LetzteZeile = hoveredCell.RowIndex

            Select Case e.Button
                Case MouseButtons.Right
                    ' ContextMenuStrip Einstellungen füllent
                    taskmenu.Items.Clear()

                    ' On a place cell the menu offers text entries 8, 17 and 7; the offset box and
                    ' the count-up item are added only when the cell parses as a number in the
                    ' current culture.
                    If hoveredCell.ColumnIndex > 0 AndAlso hoveredCell.RowIndex > -1 Then

                        curCell = dgv(hoveredCell.ColumnIndex, hoveredCell.RowIndex)

                        Dim cell As String

                        For Each cell In {Lng.PalettenlaufWerteDerVariablen(8), Lng.PalettenlaufWerteDerVariablen(17), Lng.PalettenlaufWerteDerVariablen(7)}
                            taskmenu.Items.Add(TsmItem(cell))
                        Next
                        ' Menüeintrag "Nach rechts hochzählen"
                        ' Feature nur anbieten, wenn nur Zahlen eingegeben wurden, keine Namen, Buchstaben
                        Dim d As Double
                        If Double.TryParse(curCell.FormattedValue, d) Then
                            Dim cMnu As New ToolStripMenuItem(Lng.PalettenlaufWerteDerVariablen(11)) With {
                                .BackColor = Color.FromArgb(19, 46, 53),
                                .ForeColor = Color.White,
                                .Enabled = False
                            }
                            AddHandler cMnu.MouseMove, AddressOf Menu_MouseMove
                            AddHandler cMnu.MouseLeave, AddressOf Menu_MouseLeave
                            taskmenu.Items.Add(cMnu)

                            ' The box shows the current offset; its KeyPress and TextChanged
                            ' handlers filter input and store valid offsets straight into the
                            ' setting.
                            Dim tbOffsetHoch As New ToolStripTextBox With {
                                .BackColor = Color.FromArgb(63, 83, 90),
                                .ForeColor = Color.White,
                                .Text = APPSetting.OffsetWertZumHochzaehlen
                            }
                            AddHandler tbOffsetHoch.KeyPress, AddressOf TbOffset_KeyPress
                            AddHandler tbOffsetHoch.TextChanged, AddressOf TbOffset_TextChanged
                            AddHandler cMnu.MouseMove, AddressOf Menu_MouseMove
                            AddHandler cMnu.MouseLeave, AddressOf Menu_MouseLeave
                            taskmenu.Items.Add(tbOffsetHoch)
                            cMnu = New ToolStripMenuItem(Lng.PalettenlaufWerteDerVariablen(12)) With {
                                .BackColor = Color.FromArgb(19, 46, 53),
                                .ForeColor = Color.White
                            }
                            AddHandler cMnu.Click, AddressOf ContextMenuEinstellungen_Click
                            AddHandler cMnu.MouseMove, AddressOf Menu_MouseMove
                            AddHandler cMnu.MouseLeave, AddressOf Menu_MouseLeave
                            taskmenu.Items.Add(cMnu)
                        End If
                    Else
                        ' Outside the place cells the menu offers the Tab direction instead: a
                        ' disabled caption and a combo box whose choice is stored by
                        ' ComboBoxEinstellungen_Click.
                        Dim llp As New ToolStripMenuItem(Lng.PalettenlaufWerteDerVariablen(14)) With {
                            .BackColor = Color.FromArgb(19, 46, 53),
                            .ForeColor = Color.White,
                            .Enabled = False
                        }
                        AddHandler llp.MouseMove, AddressOf Menu_MouseMove
                        AddHandler llp.MouseLeave, AddressOf Menu_MouseLeave
                        taskmenu.Items.Add(llp)
                        Dim cbDirection As New ToolStripComboBox With {
                            .BackColor = Color.FromArgb(63, 83, 90),
                            .ForeColor = Color.White,
                            .FlatStyle = FlatStyle.Flat,
                            .DropDownStyle = ComboBoxStyle.DropDownList
                        }
                        AddHandler llp.MouseMove, AddressOf Menu_MouseMove
                        AddHandler llp.MouseLeave, AddressOf Menu_MouseLeave
                        cbDirection.Items.Add(Lng.PalettenlaufWerteDerVariablen(16))
                        cbDirection.Items.Add(Lng.PalettenlaufWerteDerVariablen(15))
                        Dim kdrl As String = APPSetting.TabRichtungVariablenPalettenlauf
                        ' The stored "0" or "1" preselects the matching item; any other value
                        ' leaves the combo box empty.
                        Select Case kdrl
                            Case 0
                                cbDirection.Text = Lng.PalettenlaufWerteDerVariablen(16)
                            Case 1
                                cbDirection.Text = Lng.PalettenlaufWerteDerVariablen(15)
                        End Select
                        AddHandler cbDirection.SelectedIndexChanged, AddressOf ComboBoxEinstellungen_Click
                        taskmenu.Items.Add(cbDirection)
                    End If

                    taskmenu.Show(DgvVariables, e.Location)

                Case MouseButtons.Left
                    If hoveredCell.ColumnIndex > -1 AndAlso hoveredCell.RowIndex > -1 Then
                        ' Records the cell's text before any edit so CheckCanLoadDefault can tell
                        ' whether the edit changed it.
                        dgVarCell = New DgvCell With {
                            .Row = hoveredCell.RowIndex,
                            .Col = hoveredCell.ColumnIndex,
                            .Value = dgv.Item(hoveredCell.ColumnIndex, hoveredCell.RowIndex).FormattedValue
                        }
                        curCell = dgv(hoveredCell.ColumnIndex, hoveredCell.RowIndex)

                        If curCell.ColumnIndex > 0 Then
                            Dim b As Boolean = CreateContextMenu(sender, e)
                        End If
                    End If
            End Select
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps selection off the text column by moving it to firstVisibleColumn in the same row. On a
    ''' place cell the cell becomes read-only when the variable has a preselection string, so its
    ''' value is only set from the menu.
    ''' </summary>
    Private Sub DgvVariables_SelectionChanged(sender As Object, e As EventArgs) Handles DgvVariables.SelectionChanged
        Try

            Dim dgv As DataGridView = sender
            If dgv.ColumnCount > 0 AndAlso dgv.RowCount > 0 Then
                If firstVisibleColumn <= 0 Then
                    firstVisibleColumn = 1 '. Spalte "Comment"
                End If

                ' When no cell was targeted yet, or it lost its row, curCell falls back to the
                ' first visible place cell of row 0.
                If curCell Is Nothing Then curCell = dgv(firstVisibleColumn, 0)
                If Not (curCell.RowIndex > -1) Then curCell = dgv(firstVisibleColumn, 0)

                If dgv.CurrentCell.ColumnIndex > 0 Then
                    '. Preselection
                    Dim palletIndex As Integer = CbPallets.SelectedIndex

                    If userValues(palletIndex).Variables.Count > curCell.RowIndex Then
                        Dim currentCell As ClsVariable = userValues(palletIndex).Variables(dgv.CurrentCell.RowIndex)
                        dgv.CurrentCell.ReadOnly = Not String.IsNullOrEmpty(currentCell.PreselectionString)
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
        Dim dgv As DataGridView = sender
        CheckCanLoadDefault(dgv)
    End Sub

    Private Sub DgvVariables_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles DgvVariables.CellBeginEdit
        ' The text column is never edited, even when the grid itself is editable.
        If e.ColumnIndex = 0 Then e.Cancel = True

    End Sub

    ''' <summary>
    ''' After an edit the change check runs, and an edit in the first visible place column is spread
    ''' to the other places for ForAll variables.
    ''' </summary>
    Private Sub DgvVariables_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles DgvVariables.CellEndEdit
        Try
            Dim dgv As DataGridView = sender
            If dgv.CurrentCell IsNot Nothing Then
                CheckCanLoadDefault(dgv)
            End If

            If e.ColumnIndex = firstVisibleColumn Then SetForAll(dgv, e.RowIndex, e.ColumnIndex)

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Enables BtnLoadDefault once the current cell's text differs from the dgVarCell snapshot of
    ''' that same cell. It only compares when the snapshot is of a place column and matches the
    ''' current row and column; once enabled, only loading or saving defaults disables it again.
    ''' Example: snapshot "5", user types "6", the button is enabled; typing "5" leaves it disabled.
    ''' </summary>
    Private Sub CheckCanLoadDefault(dgv As DataGridView)
        Try
            If dgv.CurrentCell IsNot Nothing Then
                If Not BtnLoadDefault.Enabled Then
                    Dim col = dgv.CurrentCell.ColumnIndex
                    Dim row = dgv.CurrentCell.RowIndex
                    If row > -1 And col > -1 Then
                        If dgVarCell.Col > 0 Then
                            If row = dgVarCell.Row And col = dgVarCell.Col Then
                                If dgVarCell.Value Is Nothing Then dgVarCell.Value = ""
                                If Not dgv.Item(col, row).FormattedValue = dgVarCell.Value Then BtnLoadDefault.Enabled = True
                            End If

                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' At validation the cell still holds its committed value (the new text is in
    ''' e.FormattedValue), so the snapshot records the value before the edit.
    ''' </summary>
    Private Sub DgvVariables_CellValidating(sender As Object, e As DataGridViewCellValidatingEventArgs) Handles DgvVariables.CellValidating
        Try
            Dim dgv As DataGridView = sender

            If e.RowIndex > -1 And e.ColumnIndex > 0 Then
                dgVarCell = New DgvCell With {
                        .Row = e.RowIndex,
                        .Col = e.ColumnIndex,
                        .Value = dgv.Item(e.ColumnIndex, e.RowIndex).FormattedValue
                    }
            End If

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub DgvVariables_CellLeave(sender As Object, e As DataGridViewCellEventArgs) Handles DgvVariables.CellLeave
        Try
            Dim dgv As DataGridView = sender
            oldCell = dgv.Item(e.ColumnIndex, e.RowIndex)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try

    End Sub

    ''' <summary>
    ''' Tracks keyboard moves in curCell. Arrow keys (37 to 40) shift the tracked column or row; Tab
    ''' (9) computes a target cell from the stored Tab direction; Enter (13) opens the preselection
    ''' menu above the cell. maxkolonne is the PlaceNumber of the last used place.
    ''' </summary>
    Private Sub DgvVariables_KeyDown(sender As Object, e As KeyEventArgs) Handles DgvVariables.KeyDown

        Try
            Dim dgv As DataGridView = sender


            Dim kolonne As Integer = dgv.CurrentCell.ColumnIndex
            Dim zeile As Integer = dgv.CurrentCell.RowIndex
            Dim maxzeile As Integer = dgv.RowCount - 1
            Dim maxkolonne As Integer = (From x In selectedPallet.Place Where x.Use Select x.PlaceNumber).LastOrDefault


            If e.KeyCode.Equals(Keys.Enter) Then
                oldCell = dgv.CurrentCell
                curCell = dgv.CurrentCell
            End If

            If e.KeyValue = 9 Then
                curCell = dgv.CurrentCell
            ElseIf e.KeyValue = 37 Then
                kolonne -= 1
            ElseIf e.KeyValue = 38 Then
                zeile -= 1
            ElseIf e.KeyValue = 39 Then
                kolonne += 1
            ElseIf e.KeyValue = 40 Then
                zeile += 1
            End If

            If e.KeyValue = 9 Then
                '.08.08.2013 reaktiviert
                Dim kdrl As String = APPSetting.TabRichtungVariablenPalettenlauf
                ' Direction 0 first steps one column back (not below 0), then moves down a row; on
                ' the last row it moves to the next column at row 0, and at maxkolonne on the last
                ' row it wraps to the first cell. Example: column 2, row 0, four rows, maxkolonne
                ' 3 gives column 1, row 1.
                Select Case kdrl
                    Case 0
                        kolonne = If(kolonne = 0, 0, kolonne - 1)
                        If kolonne = maxkolonne Then
                            If zeile = maxzeile Then
                                kolonne = 0
                                zeile = 0
                            Else
                                zeile += 1
                            End If
                        ElseIf zeile = maxzeile Then
                            kolonne += 1
                            zeile = 0
                        Else
                            zeile += 1
                        End If
                    ' Direction 1 changes the target only at maxkolonne, going to column 0 of the
                    ' next row, or of row 0 after the last row; otherwise the cell stays as it is.
                    Case 1
                        If kolonne = maxkolonne Then
                            kolonne = 0
                            If zeile = maxzeile Then
                                zeile = 0
                            Else
                                zeile += 1
                            End If
                        Else
                            If zeile = maxzeile Then
                                kolonne = kolonne
                                zeile = zeile
                            Else
                                zeile = zeile
                            End If
                        End If
                End Select

                curCell = dgv(kolonne, zeile)

                dgv.ClearSelection()

                ' A hidden target just left of the first visible column becomes the text column of
                ' that row; any other hidden target is moved left towards a visible column.
                If Not dgv.Columns(curCell.ColumnIndex).Visible Then
                    Select Case curCell.ColumnIndex
                        Case firstVisibleColumn - 1
                            curCell = dgv(0, zeile)
                        Case Else

                            Dim tf As Integer = 1
                            For b As Integer = curCell.ColumnIndex To 1 Step -1
                                If dgv.Columns(b - 1).Visible Then
                                    kolonne -= tf
                                    curCell = dgv(kolonne - 1, zeile)

                                    If dgv.Columns(curCell.ColumnIndex).Visible Then
                                        Exit For

                                    Else
                                        tf += 1
                                    End If
                                End If
                            Next
                    End Select
                End If

                ' Errors from setting the current cell are ignored so the rest of the key handling
                ' still runs.
                Try
                    dgv.CurrentCell = dgv.Rows(curCell.RowIndex).Cells(curCell.ColumnIndex)
                Catch ex As Exception
                End Try
            End If

            If e.KeyValue = 13 Then
                ' The menu opens only for a place cell inside the grid's bounds.
                If curCell.RowIndex > -1 AndAlso curCell.ColumnIndex > 0 Then
                    If curCell.RowIndex < dgv.Rows.Count AndAlso curCell.ColumnIndex < dgv.Columns.Count Then
                        CreateContextAfterKeyPress(dgv)
                    End If
                End If
            End If

            If curCell.ColumnIndex > 0 AndAlso curCell.RowIndex > -1 Then
                curCell.Value = dgv.Item(curCell.ColumnIndex, curCell.RowIndex).FormattedValue
            End If

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try


    End Sub

    ''' <summary>
    ''' Enter on the last row, when the cell left was on that same row, jumps to row 0 of the first
    ''' used place found from the current column onwards; at the bottom-right cell nothing happens.
    ''' </summary>
    Private Sub DgvVariables_KeyUp(sender As Object, e As KeyEventArgs) Handles DgvVariables.KeyUp
        Try
            Dim dgv As DataGridView = sender

            If e.KeyCode = Keys.Enter Then

                If dgv.CurrentCell Is Nothing Then Exit Sub
                Dim column As Integer = dgv.CurrentCell.ColumnIndex
                Dim rowIndex As Integer = dgv.CurrentCell.RowIndex

                If column = dgv.ColumnCount - 1 AndAlso rowIndex = dgv.RowCount - 1 Then
                    Exit Sub
                End If

                If column < dgv.ColumnCount - 1 Then

                    If rowIndex = dgv.RowCount - 1 AndAlso rowIndex = oldCell.RowIndex Then

                        For col As Integer = column To selectedPallet.Place.Count - 1
                            If selectedPallet.Place(col).Use Then
                                dgv.ClearSelection()
                                dgv.CurrentCell = dgv(selectedPallet.Place(col).PlaceNumber, 0)
                                Return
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
    ''' Builds a styled settings menu item wired to ContextMenuEinstellungen_Click and the hover
    ''' handlers; on failure a blank item is returned.
    ''' </summary>
    Private Function TsmItem(lng As String) As ToolStripMenuItem
        Try
            Dim tsm As New ToolStripMenuItem(lng) With {
                .BackColor = Color.FromArgb(19, 46, 53),
                .ForeColor = Color.White
            }

            AddHandler tsm.Click, AddressOf ContextMenuEinstellungen_Click
            AddHandler tsm.MouseMove, AddressOf Menu_MouseMove
            AddHandler tsm.MouseLeave, AddressOf Menu_MouseLeave
            Return tsm
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        Return New ToolStripMenuItem

    End Function

    ''' <summary>
    ''' Left or right click on a place cell clears the menu and, when the variable has a
    ''' preselection string, fills it with a clear item (shown only when the cell has a value) and
    ''' one item per option. The option equal to the cell text is checked and selected, and an empty
    ''' cell selects the first option. Example: "A|B" with cell text "B" gives items clear, A, B
    ''' with B checked. Always returns True.
    ''' </summary>
    Private Function CreateContextMenu(sender As Object, e As MouseEventArgs) As Boolean

        Try
            Dim dgv As DataGridView = DgvVariables
            Dim hoveredCell As DataGridView.HitTestInfo = dgv.HitTest(e.Location.X, e.Location.Y)
            If hoveredCell.Type <> DataGridViewHitTestType.Cell Then Return True
            Dim cMnu As ToolStripMenuItem

            dgv.ClearSelection()
            curCell.Selected = True

            Select Case curCell.ColumnIndex
                ' A click on the text column only makes the grid read-only; no menu is shown.
                Case 0
                    dgv.ReadOnly = True
                    Return True '. verlassen
            End Select

            Select Case e.Button
                Case MouseButtons.Left, MouseButtons.Right
                    taskmenu.Items.Clear()
                    Dim palletIndex As Integer = CbPallets.SelectedIndex
                    Dim rowIndex As Integer = curCell.RowIndex


                    If Not String.IsNullOrEmpty(userValues(palletIndex).Variables(rowIndex).PreselectionString) Then
                        Dim lst = userValues(CbPallets.SelectedIndex).Variables(hoveredCell.RowIndex).PreselectionString.Split("|"c)
                        ' The grid turns read-only so a preselected variable is changed only
                        ' through the menu.
                        dgv.ReadOnly = True
                        If Not curCell.Value Is Nothing Then
                            cMnu = New ToolStripMenuItem(Lng.PalettenlaufWerteDerVariablen(13)) With {
                                .BackColor = Color.FromArgb(19, 46, 53),
                                .ForeColor = Color.White
                            }
                            AddHandler cMnu.Click, AddressOf ContextMenuDGV_Click
                            AddHandler cMnu.MouseMove, AddressOf Menu_MouseMove
                            AddHandler cMnu.MouseLeave, AddressOf Menu_MouseLeave
                            taskmenu.Items.Add(cMnu)
                        End If
                        For ii As Integer = 0 To lst.Length - 1
                            cMnu = New ToolStripMenuItem(lst(ii)) With {
                            .BackColor = Color.FromArgb(19, 46, 53),
                            .ForeColor = Color.White
                        }

                            AddHandler cMnu.Click, AddressOf ContextMenuDGV_Click
                            AddHandler cMnu.MouseMove, AddressOf Menu_MouseMove
                            AddHandler cMnu.MouseLeave, AddressOf Menu_MouseLeave
                            taskmenu.Items.Add(cMnu)

                            '. check current value
                            Dim currentCell = dgv.Item(curCell.ColumnIndex, curCell.RowIndex)
                            If currentCell IsNot Nothing Then

                                If currentCell.FormattedValue = lst(ii) Then
                                    cMnu.Checked = True
                                    cMnu.Select()
                                End If
                                If currentCell.FormattedValue = "" Then
                                    If ii = 0 Then cMnu.Select()
                                End If
                            End If
                        Next
                    End If

                    taskmenu.Show(dgv, e.Location)
                Case Else
            End Select

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        Return True

    End Function

    ''' <summary>
    ''' Keyboard counterpart of CreateContextMenu, working from curCell instead of a mouse position.
    ''' The clear item appears only when the cell text is not empty.
    ''' </summary>
    Private Sub CreateContextAfterKeyPress(dgv As DataGridView)
        Try
            Dim hoveredCell As DataGridView.HitTestInfo = Nothing

            '. Reihenfolge beachten!
            If curCell.RowIndex > -1 AndAlso curCell.ColumnIndex > -1 Then

                Dim cMnu As ToolStripMenuItem
                Dim cell As DataGridViewCell = dgv.Item(curCell.ColumnIndex, curCell.RowIndex)
                dgv.ClearSelection()
                cell.Selected = True
                dgv.ReadOnly = If(curCell.ColumnIndex = 0, True, False)

                If curCell.ColumnIndex > 0 Then
                    taskmenu.Items.Clear()

                    Dim palletIndex As Integer = CbPallets.SelectedIndex
                    Dim rowIndex As Integer = curCell.RowIndex

                    If Not String.IsNullOrEmpty(userValues(palletIndex).Variables(rowIndex).PreselectionString) Then
                        Dim lst() As String = userValues(palletIndex).Variables(rowIndex).PreselectionString.Split("|"c)
                        dgv.ReadOnly = True
                        If Not cell.FormattedValue = "" Then
                            cMnu = New ToolStripMenuItem(Lng.PalettenlaufWerteDerVariablen(13)) With {
                                .BackColor = Color.FromArgb(19, 46, 53),
                                .ForeColor = Color.White
                            }
                            AddHandler cMnu.Click, AddressOf ContextMenuDGV_Click
                            AddHandler cMnu.MouseMove, AddressOf Menu_MouseMove
                            AddHandler cMnu.MouseLeave, AddressOf Menu_MouseLeave
                            taskmenu.Items.Add(cMnu)
                        End If
                        dgv.ReadOnly = If(userValues(palletIndex).Variables(rowIndex).PreselectionString = "", False, True)
                        For ii As Integer = 0 To lst.Length - 1
                            cMnu = New ToolStripMenuItem(lst(ii)) With {
                                .BackColor = Color.FromArgb(19, 46, 53),
                                .ForeColor = Color.White
                            }

                            AddHandler cMnu.Click, AddressOf ContextMenuDGV_Click
                            AddHandler cMnu.MouseMove, AddressOf Menu_MouseMove
                            AddHandler cMnu.MouseLeave, AddressOf Menu_MouseLeave
                            taskmenu.Items.Add(cMnu)

                            '. check current value
                            Dim cellValue As String = CType(cell.FormattedValue, String)
                            If cellValue.Equals(lst(ii)) Then
                                cMnu.Checked = True
                                cMnu.Select()
                            End If
                            If String.IsNullOrEmpty(cellValue) Then
                                If ii = 0 Then cMnu.Select()
                            End If
                        Next
                    End If

                    '. Show ContextMenu above cell
                    Dim p As New Point
                    For i As Integer = 0 To curCell.ColumnIndex
                        If dgv.Columns(i).Displayed Then p.X += dgv.Columns(i).Width
                    Next
                    If p.X > dgv.Width Then p.X = dgv.Width

                    For i As Integer = 0 To curCell.RowIndex
                        If dgv.Rows(i).Displayed Then p.Y += dgv.Rows(i).Height
                    Next
                    If p.Y > dgv.Height Then p.Y = dgv.Height

                    taskmenu.Show(dgv, p.X, p.Y)

                End If
            End If

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the grid into userValues, writes the temp value file and copies it over
    ''' "&lt;routine&gt;.default". The load button is then disabled because the grid now equals the
    ''' defaults, and the changed-assignment label is hidden.
    ''' </summary>
    Private Sub BtnSetDefault_Click(sender As Object, e As EventArgs) Handles BtnSetDefault.Click
        Try
            Dim defaultValues As String = Nothing

            Dim palletIndex = CbPallets.SelectedIndex
            If palletIndex > -1 Then
                SaveCurPalletValues(palletIndex)
                SaveSingleVal(palletIndex, True)
                defaultValues = IO.Path.ChangeExtension(possiblePallets(palletIndex).Routine, ".default")
            End If

            BtnLoadDefault.Enabled = False
            If IO.File.Exists(defaultValues) Then
                BtnLoadDefault.Visible = True
                LbDefaultLoaded.Visible = True
                LbPalletAssignmentChanged.Visible = False
            End If

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Reloads the current pallet from its default file; the disabled button shows LbDefaultLoaded
    ''' through BtnLoadDefault_EnabledChanged as well.
    ''' </summary>
    Private Sub BtnLoadDefault_Click(sender As Object, e As EventArgs) Handles BtnLoadDefault.Click
        Try
            Dim palletIndex = CbPallets.SelectedIndex
            If palletIndex > -1 Then
                LoadPallet(palletIndex, True)
                BtnLoadDefault.Enabled = False
                LbDefaultLoaded.Visible = True

            End If

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub BtnLoadDefault_EnabledChanged(sender As Object, e As EventArgs) Handles BtnLoadDefault.EnabledChanged
        ' The label is shown exactly when the button is visible but disabled, meaning the defaults
        ' are what the grid shows.
        LbDefaultLoaded.Visible = (BtnLoadDefault.Visible And Not BtnLoadDefault.Enabled)

    End Sub

#End Region

    ''' <summary>
    ''' Every pallet shown is written, not only the current one. A pallet never selected still
    ''' has empty lists, so its file is left as it is.
    ''' </summary>
    Private Sub SaveValValues()
        Try
            For i As Integer = 0 To possiblePallets.Count - 1
                If userValues(i).Variables.Count > 0 OrElse userValues(i).Areas.Count > 0 Then
                    SaveSingleVal(i, False)
                End If
            Next
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub


    ''' <summary>
    ''' Writes the pallet's temp value file in sections: pallet settings, counts, one "Area{i}=0|1"
    ''' line per area and one "Value{variable}_{place}" line per variable and place, the keys
    ''' GetAreas and GetVariables read. Places form the outer loop: two variables on two places give
    ''' Value0_0, Value1_0, Value0_1, Value1_1. With saveDefault the file is also copied over
    ''' "&lt;routine&gt;.default".
    ''' </summary>
    Private Sub SaveSingleVal(index As Integer, saveDefault As Boolean)
        Dim methodName As String = New StackTrace().GetFrame(0).GetMethod().Name
        Try
            Dim pllt As ClsPallets = possiblePallets(index)
            Dim path As String = pllt.TempValFile.Name
            Dim areas As BindingList(Of ClsArea) = userValues(index).Areas
            Dim vars As BindingList(Of ClsVariable) = userValues(index).Variables
            ' The old file is deleted first so the new content fully replaces it.
            If IO.File.Exists(path) Then IO.File.Delete(path)

            Dim content As New List(Of String) From {
                "[File settings pallet]",
                $"Fixture direction={pllt.Columns.Axis}",
                $"Row direction={pllt.Rows.Axis}",
                $"Fixture direction counter={pllt.Columns.Count}",
                $"Row direction counter={pllt.Rows.Count}",
                $"Offset fixture direction={pllt.Columns.Offset}",
                $"Offset fixture row direction={pllt.Rows.Offset}",
                $"Start offset X={pllt.StartOffset.X}",
                $"Start offset Y={pllt.StartOffset.Y}",
                $"Start offset Z={pllt.StartOffset.Z}",
                $"ID fixture Alignment file={pllt.Alignment}",
                "[File settings]",
                $"Number of clamping places={pllt.Place.Count}",
                $"Number of areas={areas.Count}",
                $"Number of values={vars.Count}"}

            If areas.Count > 0 Then
                content.Add("[Areas settings]")
                For i As Integer = 0 To areas.Count - 1
                    ' Convert.ToInt32 turns True into 1 and False into 0, and GetAreas treats only
                    ' "1" as checked.
                    content.Add($"Area{i}={Convert.ToInt32(areas(i).Checked)}")
                Next
            End If

            If vars.Count > 0 Then
                content.Add("[Values settings]")
                For place As Integer = 0 To pllt.Place.Count - 1
                    For iPt As Integer = 0 To vars.Count - 1
                        content.Add($"Value{iPt}_{place}={vars(iPt).Values(place)}")
                    Next
                Next
            End If

            If content.Count > 0 Then
                ' The pallet's in-memory content is updated too, so a later ValContent in this
                ' session reads the new values.
                pllt.TempValFile.Content = content.ToArray
                WriteFileContent(methodName, path, content, System.Text.Encoding.Default)

                If saveDefault Then
                    Dim newFile As String = IO.Path.ChangeExtension(pllt.Routine, ".default")
                    IO.File.Copy(path, newFile, True)
                End If
            End If
        Catch ex As UnauthorizedAccessException
            WriteError(ex.Message, True, False)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

End Class
