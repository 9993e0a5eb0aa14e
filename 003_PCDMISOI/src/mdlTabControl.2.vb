' Helpers for tab controls whose page headers are replaced by labels and an owner-drawn strip.
' HideTabPageHeaders shrinks the built-in header row, and LblTabs_Click switches pages by the
' clicked label's column in the surrounding TableLayoutPanel. TabControl_DrawItem paints each
' header with a dark fill and centered white text through TabControllFormat. AddRemoveTab shows or
' hides a page depending on whether an option is in a list, placing it at the fixed position that
' GetTabIndex gives.
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms.VisualStyles
Imports PCDMIS_OI.Utils

Module mdlTabControl

    ''' <summary>
    ''' versteckt das Control der Tab Pages 
    ''' </summary>
    Public Sub HideTabPageHeaders(tc As TabControl)
        Try
            If tc Is Nothing Then Exit Sub

            ' Suspend and Resume batch the three changes into one layout pass.
            tc.SuspendLayout()

            tc.SizeMode = TabSizeMode.Fixed
            ' In Fixed mode every header gets this size, so a height of 1 leaves the header strip
            ' one pixel tall.
            tc.ItemSize = New Size(0, 1)
            tc.Appearance = TabAppearance.Buttons

            tc.ResumeLayout()
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' ändert die Tabs der oberen Label
    ''' </summary>
    Public Sub LblTabs_Click(sender As Object, e As EventArgs)
        Try
            Dim lbl As Label = DirectCast(sender, Label)
            Dim tlp As TableLayoutPanel = TryCast(lbl.Parent, TableLayoutPanel)
            ' Expects the labels in one row of the panel and the TabControl at column 0, row 1;
            ' the third label (column 2) selects tab 2.
            Dim tc As TabControl = TryCast(tlp.GetControlFromPosition(0, 1), TabControl)
            If tlp IsNot Nothing AndAlso tc IsNot Nothing Then

                Dim col As Integer = tlp.GetColumn(lbl)
                tc.SelectTab(col)

            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub



    Public Sub TabControl_DrawItem(sender As Object, e As DrawItemEventArgs)
        Try
            Dim tc As TabControl = TryCast(sender, TabControl)
            If tc IsNot Nothing Then

                Dim changed As Boolean = TabControllFormat(tc, e)

            End If

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try

    End Sub

    ''' <summary>
    ''' Fills the header bounds with the dark colour and draws the page text centered in white,
    ''' moved 2 px down; the result is False on every path.
    ''' </summary>
    Public Function TabControllFormat(sender As Object, e As DrawItemEventArgs) As Boolean
        Try

            Dim tc As TabControl = TryCast(sender, TabControl)

            tc.SuspendLayout()

            Dim foreBrush As Brush
            Dim backcolor As Color = Color.FromArgb(19, 46, 53)

            Using backBrushParam As New SolidBrush(backcolor)
                e.Graphics.FillRectangle(backBrushParam, e.Bounds)
            End Using

            foreBrush = Brushes.White

            Using sf As New StringFormat()
                sf.Alignment = StringAlignment.Center
                ' e.Index picks the page whose header is drawn; the rectangle's height shrinks by
                ' the 2 px it moves down, so its bottom edge stays put.
                e.Graphics.DrawString(tc.TabPages(e.Index).Text,
                                      tc.Font,
                                      foreBrush,
                                      New RectangleF(e.Bounds.X, e.Bounds.Y + 2, e.Bounds.Width, e.Bounds.Height - 2),
                                      sf)
            End Using

            tc.ResumeLayout()

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        Return False
    End Function

    Public Sub SetTabPagesSize(tc As TabControl, oriTc As TabControl)
    End Sub

    Public Sub CheckUsedOptions(tc As TabControl)
        Try

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Public Sub AddRemoveTab(tc As TabControl, tp As TabPage, optList As String(), opt As String, tr As String)
        Try

            ' A Nothing optList makes Contains throw, which is logged and leaves the tabs
            ' unchanged.
            If optList.Contains(opt) Then
                If Not tc.TabPages.Contains(tp) Then
                    Dim ind As Integer = GetTabIndex(tp)

                    ' With enough pages present, the page goes to position ind (e.g. ind 3
                    ' with 4 pages inserts at 3); otherwise it is appended.
                    If tc.TabCount >= ind Then
                        tc.TabPages.Insert(ind, tp)
                    Else
                        tc.TabPages.Add(tp)
                    End If

                End If
            Else

                ' Tab pages are child controls of the TabControl, so Contains finds a page that is
                ' present.
                If tc.Contains(tp) Then
                    tc.TabPages.Remove(tp)
                End If

            End If

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Select Case on True returns the first case whose identity test holds; pages of FrmHaupt map
    ''' to 0-2, pages of FrmEinstellungen to 2-5, and any other page or an exception gives 0.
    ''' </summary>
    Public Function GetTabIndex(tp As TabPage) As Integer
        Try
            Dim value As Boolean = True

            Select Case value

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
            WriteError(ex.StackTrace, True, False)
        End Try
        Return 0
    End Function

End Module
