''' <summary>
''' Builds a fresh tray menu on each mouse press over a notify icon, after NotifyHandler has wired
''' that icon's MouseDown event. The menu offers one window command, chosen from the main form's
''' current state, plus an exit command. Clicks are dispatched by comparing item text against the
''' same Lng.Context entries used to build the labels. Each press replaces the icon's previous menu
''' and disposes it.
''' </summary>
Module mdlNotifyIcon
    ''' <summary>
    ''' One font instance is shared by every menu item built here, so it is not disposed along with
    ''' each replaced menu.
    ''' </summary>
    Private ReadOnly menuFont As New System.Drawing.Font("Open Sans", 9, FontStyle.Regular)
    Public Sub NotifyHandler(nf As NotifyIcon)
        AddHandler nf.MouseDown, AddressOf NotifyIcon_MouseDown
    End Sub
    Private Sub NotifyIcon_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs)
        Try
            Dim sender1 As NotifyIcon = CType(sender, NotifyIcon)
            Dim menu As New ContextMenuStrip With {
                .Padding = New Padding(0),
               .Margin = New Padding(0),
                .ShowCheckMargin = False,
                .AutoSize = True
            }
            Dim UnderMax As String = Nothing

            ' A maximized form gets entry 14, which MenuChoice handles as restore to Normal; any
            ' other state gets entry 13, handled as maximize.
            If FrmHaupt.WindowState = FormWindowState.Maximized Then
                UnderMax = Lng.Context(14)
            Else
                UnderMax = Lng.Context(13)
            End If

            menu.Items.AddRange(New ToolStripItem() {
                New ToolStripMenuItem(UnderMax),
                New ToolStripMenuItem(Lng.Context(15))
            })

            For Each item As ToolStripMenuItem In menu.Items
                item.ForeColor = Color.White
                item.BackColor = Color.FromArgb(19, 46, 53)
                item.Font = menuFont
                AddHandler item.Click, AddressOf MenuChoice
                AddHandler item.MouseEnter, AddressOf Item_MouseEnter
                AddHandler item.MouseLeave, AddressOf Item_MouseLeave
            Next

            ' The new menu is assigned before the old one is disposed, so the icon never holds a
            ' disposed menu.
            Dim oldMenu As ContextMenuStrip = sender1.ContextMenuStrip
            sender1.ContextMenuStrip = menu
            If oldMenu IsNot Nothing Then oldMenu.Dispose()
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub
    Private Sub MenuChoice(sender As Object, e As EventArgs)
        Try
            Dim choice As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
            ' Matching is by label text, so entries 13, 14 and 15 must differ; the first equal
            ' entry wins.
            If choice.Text.Equals(Lng.Context(13)) Then
                FrmHaupt.WindowState = FormWindowState.Maximized
                ' Maximizing also shows the form if it was hidden.
                If FrmHaupt.Visible = False Then
                    FrmHaupt.Visible = True
                End If
            ElseIf choice.Text.Equals(Lng.Context(14)) Then
                FrmHaupt.WindowState = FormWindowState.Normal
            ElseIf choice.Text.Equals(Lng.Context(15)) Then
                Application.Exit()
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub
    Private Sub Item_MouseEnter(ByVal sender As Object, ByVal e As EventArgs)
        Dim item As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        If item IsNot Nothing Then
            ' Hover turns the text black; MouseLeave restores white on the dark background.
            item.ForeColor = Color.Black
        End If
    End Sub
    Private Sub Item_MouseLeave(ByVal sender As Object, ByVal e As EventArgs)
        Dim item As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        If item IsNot Nothing Then
            item.ForeColor = Color.White
        End If
    End Sub
End Module
