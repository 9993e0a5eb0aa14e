Imports System.Windows.Forms
Imports PCDMIS_OI.Utils

''' <summary>
''' Shared helpers that let a row of labels in a TableLayoutPanel stand in for the tab strip of a
''' TabControl whose own headers are hidden. A label's column number is treated as the index of its
''' tab, both when clicking and when highlighting.
''' </summary>
Partial Module mdlTabControl

    ''' <summary>
    ''' Shrinks the built-in tab headers to one pixel high in button style, so only the page area
    ''' stays visible. A Nothing control is ignored.
    ''' </summary>
    Public Sub HideTabPageHeaders(ByVal tc As TabControl)
        Try
            If tc Is Nothing Then Exit Sub

            ' Layout is suspended so the three property changes below are applied in a single
            ' relayout on ResumeLayout.
            tc.SuspendLayout()

            tc.SizeMode = TabSizeMode.Fixed
            ' ItemSize only governs the headers in Fixed size mode, which is why SizeMode is set
            ' first. A width of 0 and a height of 1 leave practically no visible header.
            tc.ItemSize = New Size(0, 1)
            tc.Appearance = TabAppearance.Buttons

            tc.ResumeLayout()

        Catch ex As Exception
            WriteError(ex.StackTrace, True)
        End Try
    End Sub
    ''' <summary>
    ''' Click handler attached by ShowUsedOptions. The TabControl is expected in column 0 of the row
    ''' directly below the clicked label, and the label's column picks the tab; for example, a label
    ''' in column 2 selects the third tab.
    ''' </summary>
    Public Sub LblTabs_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim e1 As Label = DirectCast(sender, Label)
            Dim table As TableLayoutPanel = TryCast(e1.Parent, TableLayoutPanel)
            Dim row As Integer = table.GetRow(e1)
            Dim tc As TabControl = TryCast(table.GetControlFromPosition(0, row + 1), TabControl)
            If table IsNot Nothing Then
                ' If the cell below holds no TabControl, the click changes nothing.
                If tc IsNot Nothing Then
                    Dim column As Integer = table.GetColumn(e1)
                    tc.SelectTab(column)
                End If
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Walks every column of the given row. A label whose name, minus its first three characters,
    ''' appears in ClsUse.Options is shown only if that name is also in options. Labels unknown to
    ''' ClsUse keep their current visibility. With checkRunPage set, the main register jumps to the
    ''' first visible label's column whenever runLabel is not among the shown labels.
    ''' </summary>
    Public Sub ShowUsedOptions(ByVal tlp As TableLayoutPanel, ByVal options As String(), ByVal row As Integer, Optional checkRunPage As Boolean = False, Optional runLabel As Label = Nothing)
        Try
            Dim tmpDict As New Dictionary(Of Label, Integer)
            Dim objUsed As New ClsUse
            For i = 0 To tlp.ColumnCount - 1
                Dim lbl As Label = TryCast(tlp.GetControlFromPosition(i, row), Label)
                If lbl IsNot Nothing Then
                    ' Drops a three-character prefix, so a label named lblAbc yields Abc. A name
                    ' shorter than three characters throws, and the catch ends the whole loop.
                    Dim tmpOption As String = lbl.Name.Substring(3)
                    If objUsed.Options.Contains(tmpOption) Then
                        If options.Contains(tmpOption) Then
                            lbl.Visible = True
                            ' Entries go in column order, so the first entry is always the
                            ' leftmost visible label.
                            tmpDict.Add(lbl, i)
                        Else
                            lbl.Visible = False
                        End If
                    End If
                    ' The handlers are attached to every label in the row, including hidden ones
                    ' and ones not listed in ClsUse.
                    AddHandler lbl.Click, AddressOf LblTabs_Click
                    AddHandler lbl.MouseMove, AddressOf PCDMIS_OI.Utils.Mdl_Handler.Control_MouseMove
                    AddHandler lbl.MouseLeave, AddressOf PCDMIS_OI.Utils.Mdl_Handler.Control_MouseLeave
                End If
            Next

            ' Needs at least one visible label. A runLabel of Nothing is never a key, so in that
            ' case the register always moves to the leftmost visible column.
            If checkRunPage AndAlso tmpDict.Count > 0 AndAlso Not tmpDict.Keys.Contains(runLabel) Then
                FrmHaupt.RegisterKarten.SelectedIndex = tmpDict.Values(0)
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the label whose column equals tc.SelectedIndex in white bold and the others in dark
    ''' grey regular. Nothing changes while no tab is selected (-1) or tlp is Nothing.
    ''' </summary>
    Public Sub SetLabelColor(ByVal tc As TabControl, ByVal tlp As TableLayoutPanel, ByVal row As Integer)
        Try
            If tc.SelectedIndex > -1 Then
                If tlp IsNot Nothing Then
                    For i = 0 To tlp.ColumnCount - 1
                        Dim lbl As Label = TryCast(tlp.GetControlFromPosition(i, row), Label)
                        If lbl IsNot Nothing Then
                            If i = tc.SelectedIndex Then
                                lbl.ForeColor = Color.White
                                ' New Font keeps the family and size of the current font and only
                                ' swaps the style.
                                lbl.Font = New Font(lbl.Font, FontStyle.Bold)
                            Else
                                lbl.ForeColor = Color.DarkGray
                                lbl.Font = New Font(lbl.Font, FontStyle.Regular)
                            End If
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' DrawItem handler that forwards to TabControllFormat only when the sender really is a
    ''' TabControl.
    ''' </summary>
    Public Sub TabControl_DrawItem(ByVal sender As Object, ByVal e As DrawItemEventArgs)
        Try
            Dim tc As TabControl = TryCast(sender, TabControl)
            If tc IsNot Nothing Then
                TabControllFormat(tc, e)
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Owner-draws one tab header. It fills the header bounds with a fixed background colour, then
    ''' writes the page text in white, centred horizontally. The function returns False on every
    ''' path.
    ''' </summary>
    Public Function TabControllFormat(ByVal sender As Object, ByVal e As Windows.Forms.DrawItemEventArgs) As Boolean
        Try
            Dim tc As TabControl = TryCast(sender, TabControl)
            tc.SuspendLayout()
            Dim tabpageBackColor As Color = Color.FromArgb(19, 46, 53)
            ' Using disposes the custom brush, while the stock Brushes.White below is shared and
            ' left undisposed.
            Using backBrush As SolidBrush = New SolidBrush(tabpageBackColor)
                e.Graphics.FillRectangle(backBrush, e.Bounds)
            End Using
            Dim brush As Brush = Brushes.White
            Using formatter As StringFormat = New StringFormat()
                formatter.Alignment = StringAlignment.Center
                ' e.Index selects the page being drawn. The text rectangle starts 2 pixels lower
                ' and is 2 pixels shorter, so its bottom edge matches the header bounds.
                e.Graphics.DrawString(tc.TabPages(e.Index).Text, tc.Font, brush, New RectangleF(e.Bounds.X, e.Bounds.Y + 2, e.Bounds.Width, e.Bounds.Height - 2), formatter)
            End Using
            tc.ResumeLayout()

        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try
        Return False
    End Function

    Public Sub SetTabPagesSize(ByVal tc As TabControl, ByVal oriTc As TabControl)
    End Sub

    Public Sub CheckUsedOptions(ByVal tc As TabControl)
    End Sub

    ''' <summary>
    ''' Adds tp to tc when opt is in optList and removes it otherwise. A page being added goes to
    ''' the position from GetTabIndex, or is appended when tc has fewer pages than that
    ''' number. For example, index 3 with 4 pages inserts at position 3, but with 2 pages it
    ''' appends.
    ''' </summary>
    Public Sub AddRemoveTab(ByVal tc As TabControl, ByVal tp As TabPage, ByVal optList As String(), ByVal opt As String, ByVal tr As String)
        Try
            If optList.Contains(opt) Then
                ' A page that is already present stays where it is, so repeated calls never
                ' duplicate it.
                If Not tc.TabPages.Contains(tp) Then
                    Dim idx As Integer = GetTabIndex(tp)
                    If tc.TabCount >= idx Then
                        tc.TabPages.Insert(idx, tp)
                    Else
                        tc.TabPages.Add(tp)
                    End If
                End If
            Else
                If tc.Contains(tp) Then
                    tc.TabPages.Remove(tp)
                End If
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Maps known pages of FrmHaupt and FrmEinstellungen to fixed position numbers by reference
    ''' comparison, taking the first matching case. Any other page, and any exception, gives 0.
    ''' </summary>
    Public Function GetTabIndex(ByVal tp As TabPage) As Integer
        Try
            Select Case True
                Case tp Is FrmHaupt.EinzelllaufRegister
                    Return 0
                Case tp Is FrmHaupt.MehrfacheLaufRegister
                    Return 1
                Case tp Is FrmHaupt.PalettenLaufRegister
                    Return 2
                Case tp Is FrmEinstellungen.tabEinzellauf
                    Return 2
                Case tp Is FrmEinstellungen.tabMehrfachlauf
                    Return 3
                Case tp Is FrmEinstellungen.tabPalettenlauf
                    Return 4
                Case tp Is FrmEinstellungen.TabAddOns
                    Return 5
            End Select
        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try
        Return 0
    End Function


    ''' <summary>
    ''' enabled oder disabled Reiter, welche in den Einstellungen nicht ausgewählt worden sind
    ''' </summary>
    Public Sub ShowUsedOptions(tlp As TableLayoutPanel, options As String(), Optional checkRunPage As Boolean = False, Optional runLabel As Label = Nothing)
        Try
            Dim shownLabels As New Dictionary(Of Label, Integer)
            Dim optionen As New ClsUse

            ' Only row 0 of the panel is searched for labels; other rows are left alone.
            For col As Integer = 0 To tlp.ColumnCount - 1
                Dim lbl As Label = TryCast(tlp.GetControlFromPosition(col, 0), Label)
                If lbl IsNot Nothing Then

                    ' The three-character name prefix is dropped and the rest must match an option
                    ' name.
                    Dim tabtext As String = lbl.Name.Substring(3)

                    ' Labels whose name is not a known option keep their current visibility.
                    If optionen.Options.Contains(tabtext) Then
                        If options.Contains(tabtext) Then
                            lbl.Visible = True
                            shownLabels.Add(lbl, col)
                        Else
                            lbl.Visible = False
                        End If
                    End If

                    AddHandler lbl.Click, AddressOf LblTabs_Click

                    AddHandler lbl.MouseMove, AddressOf Mdl_Handler.Control_MouseMove
                    AddHandler lbl.MouseLeave, AddressOf Mdl_Handler.Control_MouseLeave

                End If
            Next

            ' If the run page's label is hidden, the main tab control jumps to the column of the
            ' first label shown.
            If checkRunPage AndAlso shownLabels.Count > 0 Then
                If Not shownLabels.Keys.Contains(runLabel) Then
                    FrmHaupt.RegisterKarten.SelectedIndex = shownLabels.Values(0)
                End If
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' ändert die Farbe der Schriften oben
    ''' </summary>
    Public Sub SetLabelColor(tc As TabControl, tlp As TableLayoutPanel)
        Try
            ' Nothing is recoloured while no page is selected (-1).
            If tc.SelectedIndex > -1 AndAlso tlp IsNot Nothing Then
                For col As Integer = 0 To tlp.ColumnCount - 1
                    Dim lbl As Label = TryCast(tlp.GetControlFromPosition(col, 0), Label)

                    ' White bold marks the selected column and dark grey regular marks the others,
                    ' so column order must match page order.
                    If col = tc.SelectedIndex Then
                        lbl.ForeColor = Color.White
                        lbl.Font = New Font(lbl.Font, FontStyle.Bold)
                    Else
                        lbl.ForeColor = Color.DarkGray
                        lbl.Font = New Font(lbl.Font, FontStyle.Regular)
                    End If

                Next
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub
End Module
