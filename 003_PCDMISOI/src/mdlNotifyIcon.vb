Imports System.Windows.Forms

''' <summary>
''' Gives a tray icon a right-click menu that is rebuilt from scratch on every mouse press, then
''' sends menu clicks to window or application actions. NotifyHandler hooks the press handler, which
''' reads FrmHaupt's current WindowState to pick one of two localized captions, styles the items and
''' attaches click and hover handlers. MenuChoice identifies the chosen item by comparing its text
''' with the same Lng.Context entries, so captions and comparisons must stay in step. Failures are
''' written to the error log.
''' </summary>
Partial Friend Module mdlNotifyIcon

    ''' <summary>
    ''' Properties, Variables and Settings for NotifyIcons
    ''' </summary>

    Private ReadOnly menuFont As Font = New Font("Open Sans", 9, FontStyle.Regular)

    '####################################################################################################
#Region " Notify Icon "

    ''' <summary>
    '''Properties of a NotifyIcon
    ''' </summary>
    ''' <param name="nf">NotifyIcon's name</param>
    ''' <remarks>
    '''The context menu is built on each MouseDown of the NotifyIcon
    ''' </remarks>
    Public Sub NotifyHandler(ByVal nf As NotifyIcon)

        ' Each call adds another handler, so calling this twice for one icon builds the menu twice
        ' per press.
        AddHandler nf.MouseDown, AddressOf NotifyIcon_MouseDown
    End Sub
#End Region

#Region " Private Functions "
    ''' <summary>
    '''Assign a context menu to the NotifyIcon
    ''' </summary>
    Private Sub NotifyIcon_MouseDown(ByVal sender As System.Object, ByVal e As MouseEventArgs)
        Try
            ' A sender that is not a NotifyIcon throws here, goes to the catch block, and leaves
            ' the icon with whatever menu it already had.
            Dim n As NotifyIcon = CType(sender, NotifyIcon)

            ' Create ContextMenu to assign to the NotifyIcon with AddRange()
            Dim ctxMenu As New System.Windows.Forms.ContextMenuStrip With {
                .Padding = New Padding(0),
                .Margin = New Padding(0),
                .ShowCheckMargin = False,
                .AutoSize = True
            }

            ' Create MenuItem and store them in a ToolStripItem array
            Dim menuString As String = Nothing

            ' Only the opposite action is offered: a maximized window gets entry 14 (return to
            ' Normal), and any other state, Minimized included, gets entry 13 (maximize).
            If FrmHaupt.WindowState = FormWindowState.Maximized Then
                menuString = Lng.Context(14)
            Else
                menuString = Lng.Context(13)
            End If

            Dim tsitemCollection As ToolStripItem() = Nothing
            ' The window action comes first and entry 15 (exit) second.
            tsitemCollection = {New ToolStripMenuItem(menuString), New ToolStripMenuItem(Lng.Context(15))}

            ctxMenu.Items.AddRange(tsitemCollection)


            ' Typing the loop variable as ToolStripMenuItem works only because every item added
            ' above is one; a separator or other item type would fail the cast.
            For Each mnu As ToolStripMenuItem In ctxMenu.Items
                ' Define Menu Design
                mnu.ForeColor = Color.White
                mnu.BackColor = Color.FromArgb(19, 46, 53)
                mnu.Font = menuFont

                ' Add handlers
                AddHandler mnu.Click, New EventHandler(AddressOf MenuChoice)
                ' The hover handlers switch ForeColor between Black and White, so the White set
                ' above must match the reset in Item_MouseLeave.
                AddHandler mnu.MouseEnter, New EventHandler(AddressOf Item_MouseEnter)
                AddHandler mnu.MouseLeave, New EventHandler(AddressOf Item_MouseLeave)
            Next mnu

            ' Assign the newly created contextmenu to the notifyicon
            Dim oldMenu As ContextMenuStrip = n.ContextMenuStrip
            n.ContextMenuStrip = ctxMenu
            If oldMenu IsNot Nothing AndAlso oldMenu IsNot ctxMenu Then oldMenu.Dispose()

        Catch ex As Exception
            ' Only the stack trace is logged, not the exception message.
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    '''<summary>
    '''ContextMenu selection invoke
    ''' </summary>
    Private Sub MenuChoice(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Dim m As ToolStripMenuItem = CType(sender, ToolStripMenuItem)

            ' Items are matched by their displayed text, so if two Context entries were equal the
            ' first matching branch would win.
            If m.Text.Equals(Lng.Context(13)) Then
                'Maximize
                FrmHaupt.WindowState = FormWindowState.Maximized

                ' Setting WindowState does not show a hidden form, so visibility is set
                ' separately.
                If Not FrmHaupt.Visible Then
                    FrmHaupt.Visible = True
                End If
            ElseIf m.Text.Equals(Lng.Context(14)) Then
                'Restore to normal size
                FrmHaupt.WindowState = FormWindowState.Normal

            ElseIf m.Text.Equals(Lng.Context(15)) Then
                'Close Application
                Application.Exit()
            End If
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

#End Region

    '####################################################################################################
#Region " Context Menu procedures "

    ''' <summary>
    '''Action to invoke on ToolStripMenuItem mouseEnter
    ''' </summary>
    Private Sub Item_MouseEnter(sender As Object, e As System.EventArgs)
        ' CType throws on a wrong type rather than returning Nothing, so this check only guards a
        ' null sender.
        Dim m As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        If m IsNot Nothing Then m.ForeColor = Color.Black
    End Sub

    ''' <summary>
    '''Action to invoke on ToolStripMenuItem mouseLeave
    ''' </summary>
    Private Sub Item_MouseLeave(sender As Object, e As System.EventArgs)
        Dim m As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        If m IsNot Nothing Then m.ForeColor = Color.White
    End Sub

#End Region

End Module
