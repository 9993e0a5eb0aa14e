Partial Public Class FrmListeDerProzesseEinrichten

    ''' <summary>
    ''' ListeWirdGeladen stays True while the rows are filled. It is set back to False only after
    ''' the settings window has been hidden.
    ''' </summary>
    Private Sub Frm_ListeDerProzesseEinrichten_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ListeWirdGeladen = True
            ' i is the index of the last row written. It starts at -1 so that the first non-empty
            ' line goes into row 0.
            Dim i As Integer = -1
            Dim Zeile As String = ""

            Me.Text = Lng.ListeDerProzesseEinrichten(1)
            OK_Button.Text = Lng.ListeDerProzesseEinrichten(3)
            Cancel_Button.Text = Lng.ListeDerProzesseEinrichten(4)

            With grt_ProzesslisteEinrichtung
                .Columns(0).Name = "Liste"
                .Columns("Liste").HeaderText = Lng.ListeDerProzesseEinrichten(2)

                ' Sizes the single column to the grid width minus the row header and a 2-pixel
                ' margin, so the names fill the visible area.
                .Columns("Liste").Width = .Width - .RowHeadersWidth - 2

                Try
                Using objReader As New IO.StreamReader(IO.Path.Combine(APPSetting.FolderAlleUserEinstellungen, "ProcessList.prl"))
                    Do While Not objReader.EndOfStream
                        Zeile = objReader.ReadLine
                        ' Blank lines in the file are skipped. A file with "A", "", "B" gives two
                        ' rows, 0 and 1.
                        If Not String.IsNullOrEmpty(Zeile) Then
                            i += 1
                            .RowCount += 1
                            .Rows(i).Cells("Liste").Value = Zeile
                        End If
                    Loop
                End Using
                Catch exLesen As Exception
                    WriteError(exLesen.StackTrace, True, False)
                End Try
            End With
            MdlDGV.DgvFormat(grt_ProzesslisteEinrichtung)

            With FrmEinstellungen
                ' Takes the settings window's position, with a negative coordinate clamped to 0 so
                ' the dialog stays on screen. For example, Left -8 becomes 0.
                Me.Left = IIf(.Left < 0, 0, .Left)
                Me.Top = IIf(.Top < 0, 0, .Top)
                ' The settings window stays hidden until FormClosed shows it again at this
                ' dialog's position.
                .Hide()
            End With
            ListeWirdGeladen = False
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub Grt_ProzesslisteEinrichtung_CellMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles grt_ProzesslisteEinrichtung.CellMouseDown
        Try
            ' Cells stay non-editable, so names enter the grid only from the file list or through
            ' the file dialog.
            grt_ProzesslisteEinrichtung.ReadOnly = True
            ' Reads the mouse buttons held at the moment of the event, not e.Button. Only the
            ' right button starts adding a program.
            Select Case MouseButtons
                Case MouseButtons.Right
                    ProcessEinrichten(e.RowIndex)
            End Select
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Prozess zur Liste hinzufügen
    ''' </summary>
    Private Sub ProcessEinrichten(ByVal Zeile As Integer)
        Try
            Dim Datei As String = ""
            With ProzessAuswahl
                .Filter = Lng.ListeDerProzesseEinrichten(2) & " (*.exe)|*.EXE|" & Lng.SpeichernLadenMenu(9) & "|*.*"
                .FileName = ""
                .Multiselect = False
                .ShowDialog()
                Datei = .FileName

                If Datei <> "" AndAlso IO.File.Exists(Datei) Then
                    With grt_ProzesslisteEinrichtung
                        .RowCount += 1
                        ' A header click gives RowIndex -1, so the target becomes the second-last
                        ' row after the increment. For example, 4 rows grow to 5 and the name goes
                        ' into row 3. A click on a data row overwrites that row's name, and the
                        ' grid still grows by one empty row.
                        If Zeile < 0 Then Zeile = .RowCount - 2
                        ' Only the bare file name is stored, so C:\Tools\Foo.exe becomes "Foo".
                        .Rows(Zeile).Cells("Liste").Value = IO.Path.GetFileNameWithoutExtension(Datei)
                    End With
                End If
            End With
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Try
            Me.Close()
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Try
            With grt_ProzesslisteEinrichtung
                .Columns(0).Name = "Liste"
                .Columns("Liste").HeaderText = Lng.ListeDerProzesseEinrichten(2)

                .Columns("Liste").Width = .Width - .RowHeadersWidth - 2

                ' The False argument overwrites the file instead of appending to it, so the grid
                ' replaces the whole saved list.
                Using objWriter As New System.IO.StreamWriter(IO.Path.Combine(APPSetting.FolderAlleUserEinstellungen, "ProcessList.prl"), False)
                    For i As Integer = 0 To .RowCount - 1
                        ' In Visual Basic, an empty cell value compares equal to "", so cleared
                        ' and empty rows are left out of the file.
                        If Not .Rows(i).Cells("Liste").Value = "" Then
                            objWriter.WriteLine(.Rows(i).Cells("Liste").Value)
                        End If
                    Next
                End Using
            End With

            Me.Close()
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub Grt_ProzesslisteEinrichtung_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles grt_ProzesslisteEinrichtung.KeyDown
        Try
            If e.KeyData = Keys.Delete Then
                For Each cll As DataGridViewCell In grt_ProzesslisteEinrichtung.SelectedCells
                    Select Case cll.Value?.ToString()
                        ' These two names are protected. The empty branch leaves their cells
                        ' unchanged when Delete is pressed.
                        Case "PCDMIS_Ergebnis_Konverter", "PCDQDAS"

                        Case Else
                            ' Deletion only resets the cell's value; the grid never lets rows be
                            ' removed. The emptied row is dropped the next time OK saves.
                            cll.Value = cll.DefaultNewRowValue
                    End Select
                Next
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Runs after both OK and Cancel, so the settings window always reappears, moved to where this
    ''' dialog was closed.
    ''' </summary>
    Private Sub FrmListeDerProzesseEinrichten_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Try
            With FrmEinstellungen
                .Left = Me.Left
                .Top = Me.Top
                .Show()
            End With
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub
End Class
