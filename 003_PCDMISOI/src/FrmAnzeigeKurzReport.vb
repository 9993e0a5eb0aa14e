Imports Microsoft.Office.Interop
Imports System.IO

Public Class FrmAnzeigeKurzReport
    ''' <summary>
    ''' One record per measured part, stored as "name;ok;critical;oot;fileOK;fileOOT". Entry n
    ''' becomes grid row n, and the double-click handler reads this list again through the clicked
    ''' row index.
    ''' </summary>
    Dim ListeLaeufe As New List(Of String)

    ''' <summary>
    ''' Reads the run summary line by line. The summary is a sequence of blocks, each opened by a
    ''' "New Part" line and followed by key=value lines. The values collected for each block are
    ''' turned into records, and the records are then shown as coloured grid rows.
    ''' </summary>
    Private Sub Frm_AnzeigeKurzReport_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        Try
            Dim strSpeicherFile As String
            Dim zKanal As Integer

            strSpeicherFile = GetErKoFile()

            '---------Dim Free File--------'
            zKanal = FreeFile()

            ' When the file is missing, nothing below runs: the grid stays empty and no caption or
            ' position is applied.
            If System.IO.File.Exists(strSpeicherFile) = True Then
                Call MaxGroesse("Hoehe")
                Me.Text = Lng.Einstellungen.Item(39)
                Dim strZeile As String

                ' Set only by a "File OK" line. It marks a block that has an OK report and may
                ' therefore be saved without an OOT report.
                Dim fileVarPassed As Boolean = False
                Dim strWertName As String = ""
                Dim fileValueOK As String = ""
                Dim fileValueCRT As String = ""
                Dim fileValueOOT As String = ""
                Dim fileNameOK As String = ""
                Dim fileNameOOT As String = ""
                Dim fileVarName As String


                FileOpen(zKanal, strSpeicherFile, OpenMode.Input)

                Do While EOF(zKanal) = False
                    strZeile = LineInput(zKanal)
                    'Reihenfolge !!!!!!!

                    '-------------bisherige Variablen speichern--------'
                    If fileVarPassed = True And Split(strZeile, "=")(0) = "New Part" And fileNameOOT = "" Then
                        ' Saves the previous block before the "New Part" reset below clears its
                        ' fields. For example, a block with Name=P1, OK=5, Critical=0, OOT=1 and
                        ' File OK=C:\r.xls but no File OOT line is added as "P1;5;0;1;C:\r.xls;no
                        ' file".
                        fileNameOOT = "no file"
                        ListeLaeufe.Add(strWertName & ";" & fileValueOK & ";" & fileValueCRT & ";" & fileValueOOT & ";" & fileNameOK & ";" & fileNameOOT)
                    End If


                    If strZeile = "New Part" Then
                        fileVarPassed = False
                        strWertName = ""
                        fileValueOK = ""
                        fileValueCRT = ""
                        fileValueOOT = ""
                        fileNameOK = ""
                        fileNameOOT = ""

                    Else

                        ' Only the text between the first and second "=" is kept as the value, so
                        ' a value that contains "=" is cut at that point.
                        fileVarName = Split(strZeile, "=")(0)
                        Select Case fileVarName
                            Case Is = "Name"
                                strWertName = Split(strZeile, "=")(1)
                            Case Is = "OOT"
                                fileValueOOT = Split(strZeile, "=")(1)
                            Case Is = "OK"
                                fileValueOK = Split(strZeile, "=")(1)
                            Case Is = "Critical"
                                fileValueCRT = Split(strZeile, "=")(1)
                            Case Is = "File OK"
                                fileNameOK = Split(strZeile, "=")(1)
                                ' Enables the "no file" fallback used when a new block starts or
                                ' the file ends.
                                fileVarPassed = True
                            Case Is = "File OOT"
                                fileNameOOT = Split(strZeile, "=")(1)
                        End Select

                        ' A record is added here when, after this line, all six fields are
                        ' non-empty. A block that has a File OOT line is stored this way.
                        If strWertName <> "" And fileValueOK <> "" And fileValueCRT <> "" And fileValueOOT <> "" And fileNameOK <> "" And fileNameOOT <> "" Then
                            ListeLaeufe.Add(strWertName & ";" & fileValueOK & ";" & fileValueCRT & ";" & fileValueOOT & ";" & fileNameOK & ";" & fileNameOOT)
                        End If
                    End If

                Loop


                FileClose(zKanal)


                '-------------letzte Variablen speichern--------'
                If fileVarPassed = True And strWertName <> "" And fileNameOOT = "" Then
                    ' The last block has no following "New Part" line, so the same fallback is
                    ' applied here. In this case it also requires that a name was read.
                    fileNameOOT = "no file"
                    ListeLaeufe.Add(strWertName & ";" & fileValueOK & ";" & fileValueCRT & ";" & fileValueOOT & ";" & fileNameOK & ";" & fileNameOOT)
                End If

                fileVarPassed = False
                strWertName = ""
                fileValueOK = ""
                fileValueCRT = ""
                fileValueOOT = ""
                fileNameOK = ""
                fileNameOOT = ""

                'dieser DataGridView hat keine Datenbindung, ist wegen Formatierung trotzdem
                'in die Funktion mit aufgenommen
                Dim _error As Boolean = DgvFormat(dgvAuflistung)

                'Datagridview selbst:
                With dgvAuflistung
                    .BackgroundColor = Me.BackColor

                    '---------------Foreground adapt to BackColor---------'
                    .ForeColor = AdjustColor(.BackgroundColor, Color.Black, Color.White)


                    '-----------Variables preparation-----------------
                    .Columns(0).Name = "PPName"
                    ' Column 0 was just renamed from the designer's "Programmname" to "PPName";
                    ' the other three columns already carry these names. Both this method and the
                    ' double-click handler look up columns by these names.
                    .Columns(1).Name = "Gut"
                    .Columns(2).Name = "Kritisch"
                    .Columns(3).Name = "Schlecht"


                    .Columns("PPName").HeaderText = Lng.Einstellungen.Item(40)
                    .Columns("Gut").HeaderText = Lng.Einstellungen.Item(41)
                    .Columns("Schlecht").HeaderText = Lng.Einstellungen.Item(42)
                    .Columns("Kritisch").HeaderText = Lng.Einstellungen.Item(43)

                    Dim _row As New DataGridViewRow


                    ' Rows are added in list order, and AllowUserToAddRows is off, so row index
                    ' and list index stay equal.
                    For _count = 0 To ListeLaeufe.Count - 1
                        '-----------Row fuellen----------------------
                        _row = New DataGridViewRow
                        .Rows.Add(_row)

                        ' The row header shows the 1-based position, so row 0 shows "1".
                        .Rows(_count).HeaderCell.Value = String.Format(_count + 1)

                        .Rows(_count).Cells("PPName").Value = Split(ListeLaeufe(_count), ";")(0)
                        .Rows(_count).Cells("Gut").Value = Split(ListeLaeufe(_count), ";")(1)
                        .Rows(_count).Cells("Kritisch").Value = Split(ListeLaeufe(_count), ";")(2)
                        .Rows(_count).Cells("Schlecht").Value = Split(ListeLaeufe(_count), ";")(3)

                        ' The first true case wins, so out-of-tolerance outranks critical, which
                        ' outranks good. For example, "P1;5;2;0" gives OOT 0 and Critical 2, so
                        ' the row is yellow. A non-numeric count throws, the Catch logs it, and
                        ' the remaining rows stay unfilled.
                        Select Case True
                            Case Is = CDbl(Split(ListeLaeufe(_count), ";")(3)) <> 0
                                .Rows(_count).DefaultCellStyle.BackColor = Color.Red
                            Case Is = CDbl(Split(ListeLaeufe(_count), ";")(2)) <> 0
                                .Rows(_count).DefaultCellStyle.BackColor = Color.Yellow
                            Case Is = CDbl(Split(ListeLaeufe(_count), ";")(1)) <> 0
                                .Rows(_count).DefaultCellStyle.BackColor = Color.YellowGreen
                            Case Else
                                .Rows(_count).DefaultCellStyle.BackColor = Color.White
                        End Select

                        ' AdjustColor picks black or white text against the colour just set for
                        ' the row.
                        .Rows(_count).DefaultCellStyle.ForeColor = AdjustColor(.Rows(_count).DefaultCellStyle.BackColor, Color.Black, Color.White)
                    Next


                    ' Restores the position saved at closing; negative values are clamped, so -20
                    ' becomes 0.
                    Me.Top = If(FPosY < 0, 0, FPosY)
                    Me.Left = If(FPosX < 0, 0, FPosX)


                    ' Makes the last record current. The first branch skips the empty new-row line
                    ' that exists only when AllowUserToAddRows is on.
                    If .RowCount > 1 Then
                        If .AllowUserToAddRows = True Then
                            .CurrentCell = dgvAuflistung(0, dgvAuflistung.Rows.Count - 2)
                        Else
                            .CurrentCell = dgvAuflistung(0, dgvAuflistung.Rows.Count - 1)
                        End If
                    End If

                    Me.Refresh()

                End With
            End If

        Catch ex As Exception
            ' Only the stack trace is passed on; the exception message is not logged.
            WriteError(ex.StackTrace, True, False)

        End Try
    End Sub

    ''' <summary>
    ''' Opens the report file for the clicked record. A click on a header has index -1 and is
    ''' ignored.
    ''' </summary>
    Private Sub DgvAuflistung_CellDoubleClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvAuflistung.CellDoubleClick
        Try
            If e.RowIndex >= 0 And e.ColumnIndex >= 0 Then
                ' This is Nothing on every call, so each double-click starts its own late-bound
                ' Excel instance.
                Dim _ExVerb As Excel.Application = Nothing

                ' Only the name and out-of-tolerance columns react; double-clicks on the good and
                ' critical columns do nothing.
                Select Case dgvAuflistung.Columns(e.ColumnIndex).Name
                    Case Is = "PPName"
                        If Split(ListeLaeufe(e.RowIndex), ";")(4) <> "no file" Then
                            ' Any path that contains ".xls", such as ".xlsx" or ".xlsm", goes to
                            ' Excel; the match is case-sensitive. Other paths, such as
                            ' "C:\r\P1.txt", open in Notepad.
                            If Split(Split(ListeLaeufe(e.RowIndex), ";")(4), ".xls").Length > 1 Then
                                ' If the workbook does not exist, nothing is shown.
                                If System.IO.File.Exists(Split(ListeLaeufe(e.RowIndex), ";")(4)) = True Then
                                    If IsNothing(_ExVerb) Then
                                        _ExVerb = CreateObject("Excel.Application")
                                    End If
                                    _ExVerb.Workbooks.Open(Split(ListeLaeufe(e.RowIndex), ";")(4))
                                    _ExVerb.Visible = True
                                    ' Only the reference is dropped; Excel stays open and visible
                                    ' for the user.
                                    _ExVerb = Nothing
                                End If
                            Else
                                ' The path is wrapped in quotes so that spaces in it survive the
                                ' command line.
                                Shell("notepad.exe """ & Split(ListeLaeufe(e.RowIndex), ";")(4) & """", AppWinStyle.NormalFocus)
                            End If
                        End If

                    Case Is = "Schlecht"
                        ' Field 5 is the OOT report. The "no file" placeholder from the parser is
                        ' skipped, and any existing file is opened in Excel whatever its
                        ' extension.
                        If Split(ListeLaeufe(e.RowIndex), ";")(5) <> "no file" Then
                            If System.IO.File.Exists(Split(ListeLaeufe(e.RowIndex), ";")(5)) = True Then
                                If IsNothing(_ExVerb) Then
                                    _ExVerb = CreateObject("Excel.Application")
                                End If
                                _ExVerb.Workbooks.Open(Split(ListeLaeufe(e.RowIndex), ";")(5))
                                _ExVerb.Visible = True
                                _ExVerb = Nothing
                            End If
                        End If


                End Select
            End If


        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)

        End Try
    End Sub

    ''' <summary>
    ''' Stores the window position in FPosX/FPosY, which Load reads back on the next opening.
    ''' </summary>
    Private Sub Frm_AnzeigeKurzReport_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            FPosX = Me.Left
            FPosY = Me.Top

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub


End Class
