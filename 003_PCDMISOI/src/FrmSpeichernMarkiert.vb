''' <summary>
''' Writes the rows of the main form's multi-run grid to a semicolon-separated measurement-order
''' file, either every row or only the rows marked for measuring, and can add a group image path.
''' The Load handler sets the captions from the language table. It places the dialog at the main
''' form's top-left corner and shows the current group image path in a label. The image button only
''' changes that label and the single-run image folder. OK reads the label at save time, so a chosen
''' image is stored in the file, becomes the shared group image and appears on the main form.
''' </summary>
Public Class FrmSpeichernMarkiert
    Private PPPrint As String
    Private Messen As String
    Private BildAdresse As String = ""


    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click

        'Mich selbst ermitteln für Fehler
        Dim StrMethode As String = New StackTrace().GetFrame(0).GetMethod().Name

        Try
            With FrmHaupt.dgvMessauftragMehrfachlauf

                ' A grid with at most one row counts as not set up, so an info message is shown
                ' and no save dialog opens.
                If .RowCount <= 1 Then
                    InfoKonfigurationFehlerhaftOderProgrammeNichtEingerichtet()
                    Exit Sub
                End If

                ' The filter offers QMA files first and all files second. RestoreDirectory puts
                ' the process's current directory back after the dialog closes.
                Using MessauftragSpeichern As New SaveFileDialog With {
                    .Filter = Lng.SpeichernLadenMenu(1) & " (*.QMA)|*.QMA|" & Lng.SpeichernLadenMenu(9) & "|*.*",
                    .InitialDirectory = Listenpfad,
                    .RestoreDirectory = True,
                    .FileName = ""
                }

                    If MessauftragSpeichern.ShowDialog = DialogResult.OK Then

                        If Not .RowCount > 0 Then Return

                        Dim Messauftrag As New List(Of String)
                        Dim LfdNr As Integer

                        For Each row As DataGridViewRow In .Rows

                            If row.IsNewRow Then Continue For

                            ' The row colour holds the measure flag: rows in the configured
                            ' not-measure colour give 0, all others give 1. IIf returns an Object,
                            ' which is stored in the string field.
                            Messen = IIf(row.DefaultCellStyle.ForeColor.Equals(APPSetting.FarbeNichtMessen), 0, 1)

                            ' Unless "all" is chosen, flag-0 rows are skipped, so they are not
                            ' written and do not use up a sequence number.
                            If RbAll.Checked = False Then
                                If (Not (Messen = 1)) Then
                                    Continue For
                                End If
                            End If

                            'Nicht messen herausfiltern der Rest wird gemessen
                            'sonst wird der MEsslauf unterbrochen
                            LfdNr += 1


                            Dim chk As DataGridViewCheckBoxCell = DirectCast(row.Cells("ColCheck"), DataGridViewCheckBoxCell)
                            Dim CheckSelected As String = IIf(chk.Value = True, "True", "False")

                            ' One record per row: number;program;path;flag;comment;check. For
                            ' example, the second kept row with program A, path C:\P, flag 1, an
                            ' empty comment and the box ticked gives "2;A;C:\P;1;;True".
                            Messauftrag.Add(String.Join(";", LfdNr,
                                                                  row.Cells("Programm_Mehrfach").FormattedValue,
                                                                  row.Cells("Pfad_Mehrfach").FormattedValue,
                                                                  Messen,
                                                                  row.Cells("Kommentar_Mehrfach").FormattedValue,
                                                                  CheckSelected))

                        Next

                        'Bildinformationen hinzufügen
                        If Not String.IsNullOrEmpty(lbl_BildPfad.Text) Then
                            ' The image line is added after all the rows, and only if the file
                            ' exists.
                            If IO.File.Exists(lbl_BildPfad.Text) Then
                                BildGruppe = lbl_BildPfad.Text
                                Messauftrag.Add("pic;" & BildGruppe)
                                FrmHaupt.Pic_Gruppe.Image = GetImageFromFile(BildGruppe)
                            End If
                        End If

                        ' If no rows were kept and there is no image, nothing is written and the
                        ' loaded list stays the same, but the dialog still closes.
                        If Messauftrag.Count > 0 Then

                            WriteFileContent(StrMethode, MessauftragSpeichern.FileName, Messauftrag, Nothing)
                            ' Keeping the trailing backslash lets the next file dialog open in
                            ' this folder.
                            Listenpfad = IO.Path.GetDirectoryName(MessauftragSpeichern.FileName) & "\"

                            APPSetting.GeladeneListe.Mehrfachlauf.Messauftrag = MessauftragSpeichern.FileName
                            FrmHaupt.SchowTitle()

                        End If

                        Me.Close()
                    End If
                End Using
            End With

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub


    Private Sub Cancel_Button_Click(sender As Object, e As EventArgs) Handles Cancel_Button.Click
        Try
            Me.Close()
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub Frm_SpeichernMarkiert_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Me.Text = Lng.SpeichernMarkiert(1)
            grp_AuswachSpeichern.Text = Lng.SpeichernMarkiert(2)
            RbAll.Text = Lng.SpeichernMarkiert(3)
            RbSelectedOnly.Text = Lng.SpeichernMarkiert(4)
            OK_Button.Text = Lng.SpeichernMarkiert(5)
            Cancel_Button.Text = Lng.SpeichernMarkiert(6)
            but_BildZuweisen.Text = Lng.SpeichernMarkiert(7)

            ' Negative coordinates, as when the main form sits on a monitor to the left, are
            ' clamped to zero.
            If FrmHaupt.Left < 0 Then
                Me.Left = 0
            Else
                Me.Left = FrmHaupt.Left
            End If

            If FrmHaupt.Top < 0 Then
                Me.Top = 0
            Else
                Me.Top = FrmHaupt.Top
            End If

            lbl_BildPfad.Text = BildGruppe
            Me.Refresh()
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub But_BildZuweisen_Click(sender As Object, e As EventArgs) Handles but_BildZuweisen.Click
        Try

            Dim dlgr As DlgResult = LoadImageByOFD()
            If dlgr.Result = DialogResult.OK Then
                lbl_BildPfad.Text = dlgr.File
                ' BildGruppe stays unchanged here; only saving makes the chosen image the group
                ' image.
                PfadBildEinzelllauf = IO.Path.GetDirectoryName(dlgr.File) & "\"
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub


End Class
