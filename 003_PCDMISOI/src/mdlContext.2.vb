''' <summary>
''' Shows a small popup form at a clicked grid cell and turns a click on its label into a context
''' menu whose entries depend on the clicked column and cell contents. CreateContext stores the grid
''' and cell arguments in module fields, places FrmContext over the cell and wires the label click
''' to Lbl_MouseClick. Lbl_MouseClick builds a fresh menu from GetItems, and choosing an entry runs
''' ItemClick, which acts on the stored row and column and then disposes FrmContext. TempDgv,
''' eventDgv and MenuStrip are shared across these calls, so GetItems and ItemClick rely on
''' CreateContext having run first.
''' </summary>
Module mdlContext

    ' lokale Deklaration
    Private TempDgv As DataGridView
    ''' <summary>
    ''' Holds the one live menu; every new menu disposes the previous one first, so at most one
    ''' exists at a time.
    ''' </summary>
    Private MenuStrip As ContextMenuStrip
    ''' <summary>
    ''' Cell arguments from the latest accepted CreateContext call; GetItems and ItemClick read its
    ''' row and column long after the grid event has returned.
    ''' </summary>
    Private eventDgv As DataGridViewCellEventArgs

    Public Sub CreateContext(sender As Object, e As DataGridViewCellEventArgs)
        Try

            Dim clickedDgv As DataGridView = DirectCast(sender, DataGridView)

            '' nicht das Ende eines nicht fertigen Eintrages Anzeigen
            If e.RowIndex = clickedDgv.NewRowIndex Then
                ' On the grid's unfinished new row, clicks in column 1 or 5 show nothing; other
                ' columns of that row still open the popup.
                If e.ColumnIndex = 1 Or e.ColumnIndex = 5 Then Exit Sub
            End If
            ' Stored only after the early exit, so a skipped click leaves the previous target in
            ' place.
            TempDgv = clickedDgv

            eventDgv = e

            ' GetCellDisplayRectangle is in grid client coordinates; PointToScreen turns it into
            ' the screen point where the popup's top-left corner is placed.
            Dim csPosition As Point = TempDgv.PointToScreen(TempDgv.GetCellDisplayRectangle(e.ColumnIndex, e.RowIndex, True).Location)

            ' close Strip, if needed
            If MenuStrip IsNot Nothing Then
                MenuStrip.Dispose()
                MenuStrip = Nothing
                System.Threading.Thread.Sleep(20)
            End If

            ' show Strip
            ShowContext(csPosition)

            ' Removing before adding keeps exactly one subscription, because FrmContext is reused
            ' across calls; without it each earlier call would add another Lbl_MouseClick run per
            ' click.
            RemoveHandler FrmContext.Lbl1.MouseClick, AddressOf Lbl_MouseClick
            AddHandler FrmContext.Lbl1.MouseClick, AddressOf Lbl_MouseClick

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Zeigt Context Strip in der Datagridview
    ''' </summary>
    Public Sub ShowContext(location As Point)
        ' Makes FrmContext a borderless, topmost 40 x 25 box in the grid's colour, placed at the
        ' given screen point with no icon or taskbar entry.
        Try

            With FrmContext
                .Visible = True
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
                .TopMost = True
                .BringToFront()
            End With

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' gibt die Dropdown items zurück.
    ''' </summary>
    Private Function GetItems() As String()
        ' Chooses the menu texts by the clicked column's name; every text comes from Lng.Context,
        ' and ItemClick matches on the same texts.
        Try

            ' Grafik_Einzell,Liste,Programm_Einzell,Liste
            Select Case TempDgv.Columns(eventDgv.ColumnIndex).Name
                Case "Grafik_Einzell", "Grafik_Liste"

                    ' A click on the header (row -1) of a graphic column gives one toggle entry,
                    ' 23 while column 0 is visible and 22 while hidden; ItemClick treats both the
                    ' same way.
                    If eventDgv.RowIndex = -1 Then
                        If TempDgv.Columns(0).Visible Then
                            Return {Lng.Context(23)}
                        Else
                            Return {Lng.Context(22)}
                        End If
                    End If

                    ' Bilder aufrufen
                    Dim cell As DataGridViewCell = TempDgv.Item(4, eventDgv.RowIndex)
                    If Not String.IsNullOrEmpty(cell.FormattedValue) Then
                        Return {Lng.Context(1), Lng.Context(2), Lng.Context(3)}
                    Else
                        Return {Lng.Context(1)}
                    End If

                    ' editieren, Zeile löschen, Zeileninhalt löschen
                Case "Programm_Einzell", "Programm_Liste"
                    ' Here the clicked cell itself decides: a value adds entries 5 and 6 to entry
                    ' 4.
                    If Not String.IsNullOrEmpty(TempDgv.Item(eventDgv.ColumnIndex, eventDgv.RowIndex).Value) Then
                        Return {Lng.Context(4), Lng.Context(5), Lng.Context(6)}
                    Else
                        Return {Lng.Context(4)}
                    End If

                Case "Liste_Liste"
                    If Not String.IsNullOrEmpty(TempDgv.Item(eventDgv.ColumnIndex, eventDgv.RowIndex).Value) Then
                        Return {Lng.Context(10), Lng.Context(11), Lng.Context(12)}
                    Else
                        Return {Lng.Context(10)}
                    End If

                Case "Barcode_Einzell", "Barcode_Liste"
                    Return {Lng.Context(7)}

            End Select

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        ' Columns not listed, and any exception, give an empty array, so the menu opens with no
        ' entries.
        Return {}
    End Function

    Private Sub Lbl_MouseClick(sender As Object, e As EventArgs)
        Try
            Dim lbl As Label = TryCast(sender, Label)

            If lbl Is Nothing Then Exit Sub

            ' The previous menu and its item handlers go away with Dispose, so handlers never pile
            ' up across clicks.
            If MenuStrip IsNot Nothing Then MenuStrip.Dispose()
            MenuStrip = New ContextMenuStrip()

            With MenuStrip
                .Padding = New Padding(0)
                .Margin = New Padding(0)
                .ShowCheckMargin = False
                .AutoSize = True
            End With

            Dim items As String() = GetItems()

            For Each itE In items
                MenuStrip.Items.Add(New ToolStripMenuItem(itE))
            Next

            For Each tsbtn As ToolStripMenuItem In MenuStrip.Items

                With tsbtn
                    .ForeColor = Color.White
                    .BackColor = Color.FromArgb(32, 81, 92)
                    .TextAlign = ContentAlignment.MiddleCenter
                    .Font = New Font("Open Sans", 9.75, FontStyle.Regular)
                End With

                ' Handlers are attached to the fresh items of this menu only.
                AddHandler tsbtn.Click, AddressOf ItemClick
                AddHandler tsbtn.MouseEnter, AddressOf Item_MouseEnter
                AddHandler tsbtn.MouseLeave, AddressOf Item_MouseLeave

            Next

            ' Show treats the point as relative to the label; with the label at (0, 0) the menu
            ' opens 10 px right and 25 px down, just below the 25-px-high popup.
            MenuStrip.Location = New Point(lbl.Location.X + 10, lbl.Location.Y + 25)
            MenuStrip.Show(lbl, MenuStrip.Location)

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub ItemClick(sender As Object, e As EventArgs)
        Try
            Dim tsi As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)

            ' A column index of 0 makes the click do nothing, and FrmContext then stays open.
            If TempDgv IsNot Nothing AndAlso eventDgv.ColumnIndex > 0 Then
                ' Cases are tested top-down by text, so if two Lng.Context texts were equal the
                ' first case would win.
                Select Case tsi.Text
                    Case Lng.Context(2)
                        ' bild entfernen
                        RemoveDgvImage(TempDgv, eventDgv.RowIndex, 4, False)
                    Case Lng.Context(3)
                        ' Bild Anzeigen
                        PicWithRMClick = True
                        KeineSchaltflaechen = True
                        Bildanzeigen(TempDgv, eventDgv.RowIndex)
                    Case Lng.Context(5)
                        ' editiereen Zeile
                        Select Case True
                            Case TempDgv Is FrmHaupt.dgvMessauftragEinzell
                                ' The same setup call is used for editing (True) and for clearing
                                ' the entry (False) further down; which one runs depends on which
                                ' grid was clicked.
                                DgvSingleRunSetup(TempDgv, {eventDgv.RowIndex.ToString, eventDgv.ColumnIndex.ToString}, True)
                            Case TempDgv Is FrmHaupt.dgvMessauftragListen, TempDgv Is FrmHaupt.dgvMessauftragListenPalettenlauf
                                ListeEintragEinrichten(TempDgv, {eventDgv.RowIndex, eventDgv.ColumnIndex}, True)
                        End Select
                    Case Lng.Context(6)
                        ' delete row
                        RemoveDgvRow(TempDgv, eventDgv.RowIndex)
                    Case Lng.Context(1), Lng.Context(4), Lng.Context(7)
                        ' delete row Inhalt
                        Select Case True
                            Case TempDgv Is FrmHaupt.dgvMessauftragEinzell
                                DgvSingleRunSetup(TempDgv, {eventDgv.RowIndex.ToString, eventDgv.ColumnIndex.ToString}, False)
                            Case TempDgv Is FrmHaupt.dgvMessauftragListen, TempDgv Is FrmHaupt.dgvMessauftragListenPalettenlauf
                                ListeEintragEinrichten(TempDgv, {eventDgv.RowIndex, eventDgv.ColumnIndex}, False)
                        End Select
                    Case Lng.Context(10)
                        ' delete row Inhalt
                        ListeEintragEinrichten(TempDgv, {eventDgv.RowIndex, eventDgv.ColumnIndex}, False)
                    Case Lng.Context(11)
                        ' Neue Liste erstellen
                        If TempDgv Is FrmHaupt.dgvMessauftragListen Then
                            ListeEintragEinrichten(TempDgv, {eventDgv.RowIndex, eventDgv.ColumnIndex}, True)
                        End If
                    Case Lng.Context(12)
                        ' delete row
                        RemoveDgvRow(TempDgv, eventDgv.RowIndex)

                    Case Lng.Context(22), Lng.Context(23)
                        ' Bildanzeige ausblenden / Einblenden
                        If TempDgv.Columns(0).Visible Then
                            With TempDgv.Columns(3)
                                .Width += TempDgv.Columns(0).Width
                                TempDgv.Columns(0).Visible = False
                            End With
                        Else
                            TempDgv.Columns(0).Visible = True
                            With TempDgv.Columns(3)
                                .Width -= TempDgv.Columns(0).Width
                            End With
                        End If

                End Select

                ' Runs after any entry, including ones that matched no case.
                FrmContext.Dispose()
                FrmContext.Close()
                System.Threading.Thread.Sleep(20)

            End If

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Hides, disposes and closes a form on its UI thread, using Invoke when called from another
    ''' thread; a form without a handle is left alone, and exceptions are swallowed without logging.
    ''' </summary>
    Public Sub CloseForm(frm As Form)
        Try

            If frm IsNot Nothing Then
                If frm.IsHandleCreated Then
                    If frm.InvokeRequired Then
                        frm.Invoke(Sub()
                                       frm.Visible = False
                                       frm.Dispose()
                                       frm.Close()
                                   End Sub)
                    Else
                        frm.Visible = False
                        frm.Dispose()
                        frm.Close()
                    End If
                End If
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Hover turns the item text black; MouseLeave restores white.
    ''' </summary>
    Private Sub Item_MouseEnter(sender As Object, e As EventArgs)
        Dim lbl As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)
        lbl.ForeColor = Color.Black
    End Sub

    Private Sub Item_MouseLeave(sender As Object, e As EventArgs)
        Dim lbl As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)
        lbl.ForeColor = Color.White
    End Sub

    Private Sub Control_MouseMove(sender As Object, e As EventArgs)
    End Sub

End Module
