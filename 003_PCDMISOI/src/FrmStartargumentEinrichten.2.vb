' Edits the list of start-argument commands, each pairing a command name with a list file, kept as
' semicolon-separated lines in CmdsList.set in the all-users settings folder. On load the grid
' gets its column names, headers and widths, then the saved entries are read into it, and the
' dialog moves to the main form's top-left corner. Right-clicking a list cell of a named row picks
' a file through the main form's file dialog. Accepting either rewrites the file from the grid or
' deletes it, and closing always brings the main form back.
Option Explicit On
Imports System.Windows.Forms
Imports System.IO

Public NotInheritable Class FrmStartargumentEinrichten

    ''' <summary>
    ''' Runs however the dialog closes, whether by Cancel, by a successful accept or by the window's
    ''' own close button.
    ''' </summary>
    Private Sub Frm_StartargumentEinrichten_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        Try

            FrmHaupt.Show()

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try

    End Sub

    Private Sub Frm_StartargumentEinrichten_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try

            ' Must run before EingestellteCommandosLesen, which addresses cells by the column
            ' names "Kommandoname" and "Liste" assigned here.
            GridFormatierung()

            Me.Text = Lng.Menu(29)
            Me.but_Uebernehmen.Text = Lng.Menu(32)
            Me.but_Abbrechen.Text = Lng.Menu(33)

            Me.grp_StartargumentEinrichtung.Text = Lng.Menu(34) & ":"

            Call EingestellteCommandosLesen()

            Dim FehlerFrei As Boolean = False

            FehlerFrei = DgvFormat(Me.dgvStartargumentEinrichtung)

            ' Negative coordinates are clamped, so a main form at Left -8 puts the dialog at 0.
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

            Me.Refresh()

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub GridFormatierung()
        Try
            With Me.dgvStartargumentEinrichtung
                .Columns(0).Name = "Kommandoname"
                .Columns(1).Name = "Liste"

                .Columns("Kommandoname").HeaderText = Lng.Menu(30)
                .Columns("Liste").HeaderText = Lng.Menu(31)

                ' 50 pixels are held back and the rest split 30/70, so a grid 550 wide gives
                ' columns of 150 and 350.
                .Columns("Kommandoname").Width = CInt((.Width - 50) * 0.3)
                .Columns("Liste").Width = CInt((.Width - 50) * 0.7)


            End With
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub DgvStartargumentEinrichtung_CellMouseDown(sender As Object, e As DataGridViewCellMouseEventArgs) Handles dgvStartargumentEinrichtung.CellMouseDown
        Try
            ' Header clicks carry row index -1 and are ignored.
            If e.RowIndex < 0 Then
                Exit Sub
            End If

            With Me.dgvStartargumentEinrichtung
                ' The name column is editable, while the list column stays read-only so its path
                ' can only come from the file dialog; a left click there does nothing.
                Select Case e.ColumnIndex
                    Case 0
                        .ReadOnly = False
                    Case 1
                        .ReadOnly = True
                        Select Case Control.MouseButtons
                            Case System.Windows.Forms.MouseButtons.Left
                            Case System.Windows.Forms.MouseButtons.Right
                                ' A cell that is unset or empty compares equal to "", so rows
                                ' without a name never open the dialog.
                                If Not .Rows(e.RowIndex).Cells("Kommandoname").Value = "" Then
                                    Call ListeEintragen(e)
                                End If
                        End Select
                End Select
            End With
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Reuses the main form's file dialog; the extension filter follows the main form's selected
    ''' tab, and if its text matches none of the three tab names the previous filter is kept.
    ''' </summary>
    Private Sub ListeEintragen(ByVal e)
        Try
            With FrmHaupt.MessauftragEinrichten
                Dim Dataienweiss As DialogResult
                Select Case FrmHaupt.RegisterKarten.SelectedTab.Text
                    Case Lng.Registerkarten(1)
                        .Filter = Lng.Menu(31) & " (*.SIN)|*.SIN||"
                    Case Lng.Registerkarten(2)
                        .Filter = Lng.Menu(31) & " (*.SIM)|*.SIM||"
                    Case Lng.Registerkarten(17)
                        .Filter = Lng.Menu(31) & " (*.SIP)|*.SIP||"
                End Select
                .FileName = ""
                .InitialDirectory = Listenpfad
                .Multiselect = False
                ' The dialog is hidden while choosing and shown again whatever the result; Cancel
                ' leaves the cell unchanged.
                Me.Hide()
                Dataienweiss = .ShowDialog
                If Dataienweiss = DialogResult.OK Then
                    Me.dgvStartargumentEinrichtung.Rows(e.RowIndex).Cells("Liste").Value = FrmHaupt.MessauftragEinrichten.FileName
                End If
                Me.Show()
            End With
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub But_Abbrechen_Click(sender As Object, e As EventArgs) Handles but_Abbrechen.Click
        Try

            Me.Close()

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub But_Uebernehmen_Click(sender As Object, e As EventArgs) Handles but_Uebernehmen.Click
        Try
            With Me.dgvStartargumentEinrichtung
                ' With at most one row the file is deleted instead of written.
                If .RowCount > 1 Then
                    Dim NetworkConObj As New Engine.UserAccessRights(APPSetting.FolderAlleUserEinstellungen & "CmdsList.set")
                    ' Without write permission nothing is written and the dialog stays open.
                    If NetworkConObj.DirectoryPermissionsExist(APPSetting.FolderAlleUserEinstellungen, APPSetting.FolderAlleUserEinstellungen & "CmdsList.set", "FileWrite", Nothing) Then
                        Dim CmdList As Integer
                        CmdList = FreeFile()
                        ' Output mode replaces the whole previous content.
                        FileOpen(CmdList, APPSetting.FolderAlleUserEinstellungen & "CmdsList.set", OpenMode.Output)
                        For i As Integer = 0 To .RowCount - 1
                            ' Rows missing either the name or the list are skipped.
                            If Not .Rows(i).Cells("Kommandoname").Value = "" And Not .Rows(i).Cells("Liste").Value = "" Then
                                ' Both fields are uppercased, so name "run" with "c:\a.sin" is
                                ' stored as "RUN;C:\A.SIN".
                                PrintLine(CmdList, .Rows(i).Cells("Kommandoname").Value.ToString.ToUpper & ";" & .Rows(i).Cells("Liste").Value.ToString.ToUpper)
                            End If
                        Next
                        FileClose(CmdList)
                        Me.Close()
                    End If
                Else
                    ' Unlike the write branch, this branch does not close the dialog.
                    If File.Exists(APPSetting.FolderAlleUserEinstellungen & "CmdsList.set") Then
                        Dim NetworkConObj As New Engine.UserAccessRights(APPSetting.FolderAlleUserEinstellungen & "CmdsList.set")
                        If NetworkConObj.DirectoryPermissionsExist(APPSetting.FolderAlleUserEinstellungen, APPSetting.FolderAlleUserEinstellungen & "CmdsList.set", "FileDelete", Nothing) Then
                            Kill(APPSetting.FolderAlleUserEinstellungen & "CmdsList.set")
                        End If
                    End If
                End If
            End With

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Each line fills one row with the text before the first semicolon as name and the text after
    ''' it as list.
    ''' </summary>
    Public Sub EingestellteCommandosLesen()
        Try

            Dim tmp As String = ""

            If File.Exists(APPSetting.FolderAlleUserEinstellungen & "CmdsList.set") Then
                Dim CmdList As Integer
                CmdList = FreeFile()
                FileOpen(CmdList, APPSetting.FolderAlleUserEinstellungen & "CmdsList.set", OpenMode.Input)
                With Me.dgvStartargumentEinrichtung
                    Do Until EOF(CmdList)
                        ' RowCount grows first, and the entry goes into index RowCount - 2, the
                        ' row that was last before growing; going from 1 to 2 rows, the line fills
                        ' row 0.
                        .RowCount += 1
                        tmp = LineInput(CmdList)
                        .Rows(.RowCount - 2).Cells("Kommandoname").Value = Split(tmp, ";")(0)
                        .Rows(.RowCount - 2).Cells("Liste").Value = Split(tmp, ";")(1)
                    Loop
                End With
                FileClose(CmdList)
            End If

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub


End Class
