Imports System.Windows.Forms
Imports System.Drawing

''' <summary>
''' Two-step context menu for the job grids. A cell click shows the small FrmContext window at that
''' cell, and a click on its label opens a ContextMenuStrip whose entries depend on the cell's
''' column. Choosing an entry then runs the matching action on that row. The grid and cell are held
''' in module fields between these steps, so only one menu context exists at a time.
''' </summary>
Partial Module mdlContext

    ''' <summary>
    ''' Grid of the last cell click; GetItems and ItemClick read it.
    ''' </summary>
    Private TempDgv As DataGridView
    ''' <summary>
    ''' Menu built by Lbl_MouseClick. CreateContext disposes it before handling a new cell.
    ''' </summary>
    Private MenuStrip As ContextMenuStrip
    ''' <summary>
    ''' Cell of the last accepted click; a header click has RowIndex -1.
    ''' </summary>
    Private eventDgv As DataGridViewCellEventArgs

    Public Sub CreateContext(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
        Try
            ' TempDgv and eventDgv are both updated only when the click is accepted below.
            Dim clickedDgv As DataGridView = DirectCast(sender, DataGridView)
            ' Clicks on columns 1 or 5 of the grid's new-row placeholder open nothing.
            If e.RowIndex = clickedDgv.NewRowIndex AndAlso (e.ColumnIndex = 1 Or e.ColumnIndex = 5) Then
                Exit Sub
            Else
                TempDgv = clickedDgv
                eventDgv = e
                ' GetCellDisplayRectangle returns client coordinates, and PointToScreen turns them
                ' into the screen point where FrmContext appears.
                Dim lp As Point = TempDgv.PointToScreen(TempDgv.GetCellDisplayRectangle(e.ColumnIndex, e.RowIndex, True).Location)
                If MenuStrip IsNot Nothing Then
                    MenuStrip.Dispose()
                    MenuStrip = Nothing
                    Threading.Thread.Sleep(20)
                End If
                ShowContext(lp)
                ' Removing the handler before adding it keeps exactly one subscription on Lbl1,
                ' however many cells are clicked.
                RemoveHandler FrmContext.Lbl1.MouseClick, AddressOf Lbl_MouseClick
                AddHandler FrmContext.Lbl1.MouseClick, AddressOf Lbl_MouseClick
            End If

        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Shows FrmContext as a borderless 40 by 25 window owned by FrmHaupt at the given screen
    ''' point. If it is already visible at exactly that point, nothing happens. If it is visible
    ''' elsewhere, it is only restyled and moved, not shown again.
    ''' </summary>
    Public Sub ShowContext(ByVal location As Point)
        Try
            With FrmContext
                If .Visible AndAlso .Location = location Then
                    Exit Sub
                Else
                    .Owner = FrmHaupt
                    .Opacity = 50
                    .MaximizeBox = False
                    .MinimizeBox = False
                    .ForeColor = Color.White
                    .BackColor = Color.FromArgb(32, 81, 92)
                    .FormBorderStyle = FormBorderStyle.None
                    .Size = New Size(40, 25)
                    .Location = location
                    .ShowIcon = False
                    .ShowInTaskbar = False
                    If Not .Visible Then
                        ' TopMost is on only for the Show call. The window comes to the front when
                        ' it appears but does not stay above other windows.
                        .TopMost = True
                        .Show(FrmHaupt)
                        .TopMost = False
                    End If
                End If
            End With
        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the menu texts for the stored cell, chosen by the clicked column's name. Unknown
    ''' columns and any exception give an empty array, which produces an empty menu.
    ''' </summary>
    Private Function GetItems() As String()
        Try
            Select Case TempDgv.Columns(eventDgv.ColumnIndex).Name
                Case "Grafik_Einzell", "Grafik_Liste"
                    ' Header click on a picture column offers a single entry matching the current
                    ' visibility of column 0; ItemClick toggles that column.
                    If eventDgv.RowIndex = -1 Then
                        If TempDgv.Columns(0).Visible Then
                            Return New String() {Lng.Context(23)}
                        Else
                            Return New String() {Lng.Context(22)}
                        End If
                    Else
                        ' Column 4 of the row decides, whichever picture column was clicked. A row
                        ' with text there gets three entries, an empty one only the first.
                        If Not String.IsNullOrEmpty(TempDgv.Item(4, eventDgv.RowIndex).FormattedValue) Then
                            Return New String() {Lng.Context(1), Lng.Context(2), Lng.Context(3)}
                        Else
                            Return New String() {Lng.Context(1)}
                        End If
                    End If
                Case "Programm_Einzell", "Programm_Liste"
                    ' A non-empty clicked cell gets three entries, an empty one only the first;
                    ' the list column below follows the same pattern with its own texts.
                    If Not String.IsNullOrEmpty(TempDgv.Item(eventDgv.ColumnIndex, eventDgv.RowIndex).Value) Then
                        Return New String() {Lng.Context(4), Lng.Context(5), Lng.Context(6)}
                    Else
                        Return New String() {Lng.Context(4)}
                    End If
                Case "Liste_Liste"
                    If Not String.IsNullOrEmpty(TempDgv.Item(eventDgv.ColumnIndex, eventDgv.RowIndex).Value) Then
                        Return New String() {Lng.Context(10), Lng.Context(11), Lng.Context(12)}
                    Else
                        Return New String() {Lng.Context(10)}
                    End If
                Case "Barcode_Einzell", "Barcode_Liste"
                    Return New String() {Lng.Context(7)}
            End Select
        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try
        Return New String() {}
    End Function

    ''' <summary>
    ''' Builds a fresh menu from GetItems on every click, styles each entry and attaches the click
    ''' and hover handlers. It then shows the menu at the label's location shifted 10 pixels right
    ''' and 25 down, passed as a point relative to the label.
    ''' </summary>
    Private Sub Lbl_MouseClick(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim clickedLbl As Label = TryCast(sender, Label)
            If clickedLbl Is Nothing Then Exit Sub

            If MenuStrip IsNot Nothing Then
                MenuStrip.Dispose()
            End If
            MenuStrip = New ContextMenuStrip
            With MenuStrip
                .Padding = New Padding(0)
                .Margin = New Padding(0)
                .ShowCheckMargin = False
                .AutoSize = True
            End With

            Dim items As String() = GetItems()
            For Each it As String In items
                MenuStrip.Items.Add(New ToolStripMenuItem(it))
            Next
            ' Only ToolStripMenuItem objects were added above, so the typed loop variable always
            ' fits.
            For Each c As ToolStripMenuItem In MenuStrip.Items
                With c
                    .ForeColor = Color.White
                    .BackColor = Color.FromArgb(32, 81, 92)
                    .TextAlign = ContentAlignment.MiddleCenter
                    .Font = New Drawing.Font("Open Sans", 9.75F, FontStyle.Regular)
                    AddHandler .Click, AddressOf ItemClick
                    AddHandler .MouseEnter, AddressOf Item_MouseEnter
                    AddHandler .MouseLeave, AddressOf Item_MouseLeave
                End With
            Next

            MenuStrip.Location = New Point(clickedLbl.Location.X + 10, clickedLbl.Location.Y + 25)
            MenuStrip.Show(clickedLbl, MenuStrip.Location)

        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Dispatches by comparing the clicked text with the Lng.Context texts, so the indexes here
    ''' must match those used in GetItems; if two texts are equal, the first case wins. Create and
    ''' edit entries go to DgvSingleRunSetup for the single-run grid and to ListeEintragEinrichten
    ''' for the list grids, with True for editing. FrmContext is hidden afterwards.
    ''' </summary>
    Private Sub ItemClick(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim item As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)
            ' If no grid is stored, or the stored cell is in column 0 or a header column of -1,
            ' nothing runs and FrmContext stays visible.
            If TempDgv IsNot Nothing AndAlso eventDgv.ColumnIndex > 0 Then
                Select Case item.Text
                    Case Lng.Context(2)
                        RemoveDgvImage(TempDgv, eventDgv.RowIndex, 4)
                    Case Lng.Context(3)
                        PicWithRMClick = True
                        KeineSchaltflaechen = True
                        Bildanzeigen(TempDgv, eventDgv.RowIndex)
                    Case Lng.Context(5)
                        ' The grid is identified by reference; any grid other than the three
                        ' listed falls through without an action.
                        Select Case True
                            Case TempDgv Is FrmHaupt.dgvMessauftragEinzell
                                DgvSingleRunSetup(TempDgv, {eventDgv.RowIndex, eventDgv.ColumnIndex}, True)
                            Case TempDgv Is FrmHaupt.dgvMessauftragListen, TempDgv Is FrmHaupt.dgvMessauftragListenPalettenlauf
                                ListeEintragEinrichten(TempDgv, {eventDgv.RowIndex, eventDgv.ColumnIndex}, True)
                        End Select
                    Case Lng.Context(6)
                        RemoveDgvRow(TempDgv, eventDgv.RowIndex)
                    Case Lng.Context(1), Lng.Context(4), Lng.Context(7)
                        Select Case True
                            Case TempDgv Is FrmHaupt.dgvMessauftragEinzell
                                DgvSingleRunSetup(TempDgv, {eventDgv.RowIndex, eventDgv.ColumnIndex}, False)
                            Case TempDgv Is FrmHaupt.dgvMessauftragListen, TempDgv Is FrmHaupt.dgvMessauftragListenPalettenlauf
                                ListeEintragEinrichten(TempDgv, {eventDgv.RowIndex, eventDgv.ColumnIndex}, False)
                        End Select
                    Case Lng.Context(10)
                        ListeEintragEinrichten(TempDgv, {eventDgv.RowIndex, eventDgv.ColumnIndex}, False)
                    Case Lng.Context(11)
                        ' This entry acts only on dgvMessauftragListen and does nothing in the
                        ' pallet-run list grid.
                        If TempDgv Is FrmHaupt.dgvMessauftragListen Then
                            ListeEintragEinrichten(TempDgv, {eventDgv.RowIndex, eventDgv.ColumnIndex}, True)
                        End If
                    Case Lng.Context(12)
                        RemoveDgvRow(TempDgv, eventDgv.RowIndex)
                    Case Lng.Context(22), Lng.Context(23)
                        ' The toggle keeps the total width. Hiding column 0 hands its width to
                        ' column 3, and showing it takes the width back; for example, 60 and 200
                        ' pixels become hidden and 260, then return to 60 and 200.
                        If TempDgv.Columns(0).Visible Then
                            TempDgv.Columns(3).Width += TempDgv.Columns(0).Width
                            TempDgv.Columns(0).Visible = False
                        Else
                            TempDgv.Columns(0).Visible = True
                            TempDgv.Columns(3).Width -= TempDgv.Columns(0).Width
                        End If
                End Select
                FrmContext.Hide()
                Threading.Thread.Sleep(20)
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Hides frm rather than closing it, using Invoke when called from a thread other than the
    ''' form's. Nothing and forms without a handle are skipped, and exceptions are swallowed.
    ''' </summary>
    Public Sub CloseForm(ByVal frm As Form)
        Dim tmpFrm As Form = frm
        Try
            If tmpFrm IsNot Nothing Then
                If tmpFrm.IsHandleCreated Then
                    If tmpFrm.InvokeRequired Then
                        tmpFrm.Invoke(New MethodInvoker(Sub() tmpFrm.Hide()))
                    Else
                        tmpFrm.Hide()
                    End If
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Hover feedback: the text turns black on enter and back to the white set in Lbl_MouseClick on
    ''' leave.
    ''' </summary>
    Private Sub Item_MouseEnter(sender As Object, e As EventArgs)
        Dim curItem As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)
        curItem.ForeColor = Color.Black
    End Sub

    Private Sub Item_MouseLeave(sender As Object, e As EventArgs)
        Dim curItem As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)
        curItem.ForeColor = Color.White
    End Sub

    Private Sub Control_MouseMove(sender As Object, e As EventArgs)
    End Sub

End Module
