Imports System.ComponentModel
Imports System.IO

Partial Public NotInheritable Class FrmStartargumentEinrichten

    ''' <summary>
    ''' Every way of closing this dialog ends here, whether by Abbrechen, by Übernehmen after a save
    ''' or by the window's close box, so the main window is shown again in each case.
    ''' </summary>
    Private Sub Frm_StartargumentEinrichten_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Try
            'Hauptfenster wieder anzeigen
            FrmHaupt.Show()
        Catch ex As Exception
            ' Log the exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' GridFormatierung must run before EingestellteCommandosLesen, because the reader addresses
    ''' the column as "Kommandoname". That name exists only after GridFormatierung renames column 0,
    ''' which is created as "Kommando".
    ''' </summary>
    Private Sub Frm_StartargumentEinrichten_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            'Gridformatierung
            GridFormatierung()

            'Texte Laden
            Me.Text = Lng.Menu(29)
            but_Uebernehmen.Text = Lng.Menu(32)
            but_Abbrechen.Text = Lng.Menu(33)
            grp_StartargumentEinrichtung.Text = Lng.Menu(34) & ":"

            'Grid befüllen
            EingestellteCommandosLesen()

            'Formatierung Dgv
            DgvFormat(dgvStartargumentEinrichtung)

            'Screen positionieren
            If FrmHaupt.Left < 0 Then
                ' The dialog opens at the main window's top-left corner. A negative coordinate, as
                ' on a monitor left of or above the primary one, is clamped to 0.
                Me.Left = 0
            Else
                Me.Left = FrmHaupt.Left
            End If
            If FrmHaupt.Top < 0 Then
                Me.Top = 0
            Else
                Me.Top = FrmHaupt.Top
            End If
            Me.Refresh()
        Catch ex As Exception
            ' Log the exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Renames the two columns to the keys every other method uses, then splits the grid width
    ''' minus 50 in a 30/70 ratio. For example, a width of 608 leaves 558, giving 167 for the
    ''' command column and 391 for the list column after CInt rounding.
    ''' </summary>
    Private Sub GridFormatierung()
        Try
            With dgvStartargumentEinrichtung
                'Name der Spalten für Codierung
                .Columns(0).Name = "Kommandoname"
                .Columns(1).Name = "Liste"

                'Beschriftung der Spalten
                .Columns("Kommandoname").HeaderText = Lng.Menu(30)
                .Columns("Liste").HeaderText = Lng.Menu(31)

                'Größe Anpassen
                .Columns("Kommandoname").Width = CInt((.Width - 50) * 0.3)
                .Columns("Liste").Width = CInt((.Width - 50) * 0.7)
            End With

        Catch ex As Exception
            ' Log the exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

#Region "DataGridView"
    ''' <summary>
    ''' Header clicks have RowIndex -1 and are ignored. A click in column 0 makes the grid editable
    ''' so a command can be typed. A click in column 1 makes it read-only, so a list path can only
    ''' come from the file dialog on a right click.
    ''' </summary>
    Private Sub DgvStartargumentEinrichtung_CellMouseDown(sender As Object, e As DataGridViewCellMouseEventArgs) Handles dgvStartargumentEinrichtung.CellMouseDown
        Try
            If e.RowIndex >= 0 Then
                With dgvStartargumentEinrichtung
                    Select Case e.ColumnIndex
                        Case 0 'Befehlszeile 
                            .ReadOnly = False
                        Case 1 'Liste
                            .ReadOnly = True
                            ' Check the mouse button that was pressed
                            Select Case System.Windows.Forms.Control.MouseButtons
                                Case Windows.Forms.MouseButtons.Left

                                Case Windows.Forms.MouseButtons.Right
                                    ' The cell value is compared late-bound with "", and Nothing
                                    ' compares equal to "" in Visual Basic. So the blank new row,
                                    ' or a row without a command, never opens the file dialog.
                                    If Not .Rows(e.RowIndex).Cells("Kommandoname").Value = "" Then
                                        ListeEintragen(e)
                                    Else
                                        'Keine Neue Liste Eintragen
                                    End If
                            End Select
                    End Select
                End With
            End If
        Catch ex As Exception
            ' Log the exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

#End Region
#Region "Procedures"
    ''' <summary>
    ''' Reuses the main window's file dialog and picks the extension filter from the main window's
    ''' selected tab. If no listed tab matches, the filter from the previous use of the dialog stays
    ''' in place. The parameter is read late-bound for RowIndex.
    ''' </summary>
    Private Sub ListeEintragen(e As Object)
        Try
            With FrmHaupt.MessauftragEinrichten
                'Filter anpassen
                Select Case FrmHaupt.RegisterKarten.SelectedTab.Text
                    Case Lng.Registerkarten(1) '"Gesamtwerkzeugliste"
                        .Filter = Lng.Menu(31) & " (*.SIN)|*.SIN||"
                    Case Lng.Registerkarten(2) '"Temp Tool"
                        .Filter = Lng.Menu(31) & " (*.SIM)|*.SIM||"
                    Case Lng.Registerkarten(17) '"Teileliste"
                        .Filter = Lng.Menu(31) & " (*.SIP)|*.SIP||"
                End Select
                .FileName = ""
                .InitialDirectory = Listenpfad
                .Multiselect = False

                'Dialog öffnen und anzeigen
                Me.Hide()

                ' On OK the chosen full path goes into the clicked row's list cell. Cancelling
                ' leaves the cell unchanged, and the form is shown again either way.
                If .ShowDialog() = DialogResult.OK Then
                    dgvStartargumentEinrichtung.Rows(e.RowIndex).Cells("Liste").Value = FrmHaupt.MessauftragEinrichten.FileName
                End If
                Me.Show()
            End With

        Catch ex As Exception
            ' Log the exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

#End Region
#Region "Buttons"
    Private Sub But_Abbrechen_Click(sender As Object, e As EventArgs) Handles but_Abbrechen.Click
        Try
            Me.Close()
        Catch ex As Exception
            ' Log the exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' The grid keeps a trailing blank new row, so RowCount &gt; 1 means at least one real row
    ''' exists. With only the blank row, the saved file is deleted instead and the dialog stays
    ''' open. If permission is refused in either branch, nothing changes and the dialog stays open.
    ''' </summary>
    Private Sub But_Uebernehmen_Click(sender As Object, e As EventArgs) Handles but_Uebernehmen.Click
        Try
            Dim fileName As String = System.IO.Path.Combine(APPSetting.FolderAlleUserEinstellungen, "CmdsList.set")

            With dgvStartargumentEinrichtung
                If .RowCount > 1 Then
                    If UserPermission(fileName, "FileWrite", 5000) Then
                        Dim fNr1 = FreeFile()
                        ' Output mode replaces the whole file, so it ends up holding exactly the
                        ' rows written below.
                        FileOpen(fNr1, fileName, OpenMode.Output)

                        For i = 0 To .RowCount - 1
                            ' Rows missing either value are dropped, including the blank new row.
                            ' Both values are upper-cased and joined by ";", for example
                            ' "START;C:\LISTEN\A.SIN".
                            If Not .Rows(i).Cells("Kommandoname").Value = "" And Not .Rows(i).Cells("Liste").Value = "" Then
                                PrintLine(fNr1, .Rows(i).Cells("Kommandoname").Value.ToString.ToUpper & ";" & .Rows(i).Cells("Liste").Value.ToString.ToUpper)
                            End If
                        Next i
                        FileClose(fNr1)
                        Me.Close()
                    Else

                    End If
                Else
                    'Die Eigenschaften zurücksetzen
                    If System.IO.File.Exists(fileName) Then
                        If UserPermission(fileName, "FileDelete", 5000) Then
                            System.IO.File.Delete(fileName)
                        Else

                        End If
                    End If

                End If

            End With
        Catch ex As Exception
            ' Log the exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Sub EingestellteCommandosLesen()
        Try
            Dim lescommand = ""

            ' Each line of the settings file is split at ";". The first part becomes the command
            ' and the second the list path.
            If System.IO.File.Exists(APPSetting.FolderAlleUserEinstellungen & "CmdsList.set") Then
                Dim fNr = FreeFile()
                FileOpen(fNr, APPSetting.FolderAlleUserEinstellungen & "CmdsList.set", OpenMode.Input)
                With dgvStartargumentEinrichtung
                    Do Until EOF(fNr)
                        ' Raising RowCount inserts the new row before the trailing blank row, so
                        ' the fresh data row sits at RowCount - 2. For example, on an empty grid
                        ' RowCount goes from 1 to 2 and the line fills row 0.
                        .RowCount += 1
                        lescommand = LineInput(fNr)
                        .Rows(.RowCount - 2).Cells("Kommandoname").Value = Split(lescommand, ";")(0)
                        .Rows(.RowCount - 2).Cells("Liste").Value = Split(lescommand, ";")(1)
                    Loop
                End With
                FileClose(fNr)
            End If
        Catch ex As Exception
            ' Log the exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

#End Region
End Class
