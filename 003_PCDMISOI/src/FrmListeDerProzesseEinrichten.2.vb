' Edits a list of program names kept one per line in ProcessList.prl in the all-users settings
' folder. Load fills the grid from the file's non-blank lines, then takes over the settings form's
' position and hides it. A right-click picks an executable whose name goes into a row, and Delete
' clears selected cells. OK writes the non-blank cells back, and closing puts the settings form
' back at this form's position.
Imports System.IO
Public Class FrmListeDerProzesseEinrichten
    Private Sub Frm_ListeDerProzesseEinrichten_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' Set while the grid is being filled and reset to False at the end of a successful
            ' load.
            ListeWirdGeladen = True

            ' Starts at -1 so the first kept line lands in row 0; blank lines are skipped, so
            ' lines "A", "", "B" give rows 0 and 1.
            Dim HöchsteZeile As Integer = -1
            Dim ProgrammName As String = ""

            Me.Text = Lng.ListeDerProzesseEinrichten(1)
            OK_Button.Text = Lng.ListeDerProzesseEinrichten(3)
            Cancel_Button.Text = Lng.ListeDerProzesseEinrichten(4)

            With grt_ProzesslisteEinrichtung
                .Columns(0).Name = "Liste"
                .Columns.Item("Liste").HeaderText = Lng.ListeDerProzesseEinrichten(2)
                ' Makes the single column fill the grid, less the row header and 2 pixels.
                .Columns.Item("Liste").Width = .Width - .RowHeadersWidth - 2
                Using SR As StreamReader = New StreamReader(Path.Combine(APPSetting.FolderAlleUserEinstellungen, "ProcessList.prl"))
                    Do While Not SR.EndOfStream
                        ProgrammName = SR.ReadLine
                        If ProgrammName = "" Then
                        Else
                            HöchsteZeile += 1
                            .RowCount += 1
                            .Rows(HöchsteZeile).Cells("Liste").Value = ProgrammName
                        End If
                    Loop
                End Using
            End With

            MdlDGV.DgvFormat(grt_ProzesslisteEinrichtung)
            With FrmEinstellungen
                ' Negative coordinates are clamped, so a settings form at Left -8 places this form
                ' at 0.
                Me.Left = IIf(.Left < 0, 0, .Left)
                Me.Top = IIf(.Top < 0, 0, .Top)
                ' The settings form stays hidden until FormClosed shows it again.
                .Hide()
            End With


            ListeWirdGeladen = False
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub Grt_ProzesslisteEinrichtung_CellMouseDown(sender As Object, e As DataGridViewCellMouseEventArgs) Handles grt_ProzesslisteEinrichtung.CellMouseDown
        Try
            With grt_ProzesslisteEinrichtung
                ' Set on every mouse-down, whatever the button.
                .ReadOnly = True
                Select Case MouseButtons
                    Case System.Windows.Forms.MouseButtons.Right
                        ' A click on the header passes a row index of -1, which ProcessEinrichten
                        ' handles.
                        ProcessEinrichten(e.RowIndex)
                End Select
            End With
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub ProcessEinrichten(Zeile As Integer)
        Try
            Dim Pfad As String = ""
            Dim Daten As String = ""

            With ProzessAuswahl
                .Filter = Lng.ListeDerProzesseEinrichten(2) & " (*.exe)|*.EXE|" & Lng.SpeichernLadenMenu(9) & "|*.*"
                .FileName = ""
                .Multiselect = False
                .ShowDialog()
                Pfad = .FileName
            End With

            ' A cancelled dialog leaves FileName empty, so the grid is not changed.
            If Pfad = "" Then
            Else
                If File.Exists(Pfad) = False Then
                Else
                    With grt_ProzesslisteEinrichtung

                        ' A row is added for every accepted file, even when an existing row is
                        ' overwritten.
                        .RowCount += 1

                        If Zeile < 0 Then
                            ' Counted after the increment, so RowCount 4 gives Zeile 2, the row
                            ' that was last before the add.
                            Zeile = .RowCount - 2
                        End If

                        ' Only the bare name is stored, so C:\Tools\Tool.exe becomes Tool.
                        .Rows(Zeile).Cells("Liste").Value = Path.GetFileNameWithoutExtension(Pfad)
                    End With
                End If
            End If
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub Cancel_Button_Click(sender As Object, e As EventArgs) Handles Cancel_Button.Click
        Try
            Me.Close()
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click
        Try
            With grt_ProzesslisteEinrichtung
                .Columns(0).Name = "Liste"
                .Columns.Item("Liste").HeaderText = Lng.ListeDerProzesseEinrichten(2)
                .Columns.Item("Liste").Width = .Width - .RowHeadersWidth - 2
                ' False overwrites the file, so the grid's contents replace the old list entirely.
                Using SW As StreamWriter = New StreamWriter(Path.Combine(APPSetting.FolderAlleUserEinstellungen, "ProcessList.prl"), False)

                    For i = 0 To .RowCount - 1
                        ' In VB a Nothing value compares equal to "", so new empty rows and cells
                        ' cleared with Delete are not written.
                        If Not .Rows(i).Cells("Liste").Value = "" Then
                            SW.WriteLine(.Rows(i).Cells("Liste").Value)
                        End If
                    Next
                End Using
            End With
            ' Closing raises FormClosed, which shows the settings form again.
            Me.Close()
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub Grt_ProzesslisteEinrichtung_KeyDown(sender As Object, e As KeyEventArgs) Handles grt_ProzesslisteEinrichtung.KeyDown
        Try
            If e.KeyData = Keys.Delete Then
                For Each Cell As DataGridViewCell In grt_ProzesslisteEinrichtung.SelectedCells
                    ' These two names survive Delete; every other selected cell gets its default
                    ' value and is dropped at the next save.
                    Select Case Cell.Value?.ToString()
                        Case "PCDMIS_Ergebnis_Konverter", "PCDQDAS"
                            Continue For
                    End Select
                    Cell.Value = Cell.DefaultNewRowValue
                Next
            End If
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub FrmListeDerProzesseEinrichten_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        Try
            With FrmEinstellungen
                ' Hands this form's final position back to the settings form, mirroring what Load
                ' did.
                .Left = Me.Left
                .Top = Me.Top
                .Show()
            End With
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub
End Class
