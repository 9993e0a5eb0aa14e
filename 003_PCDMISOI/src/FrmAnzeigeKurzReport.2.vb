' Shows a short report of measurement runs read from the file given by
' mdlFunktionenBerechnungen.GetErKoFile, one grid row per part program with its OK, critical and
' out-of-tolerance counts. On load, the file's key=value lines are grouped into records separated
' by "New Part" lines, and each finished record is stored in ListeLaeufe as a semicolon-joined
' string. The grid rows are then filled and coloured from that list in the same order, so a grid
' row index equals its list index. The double-click handler relies on this to find the report
' files stored in fields 4 and 5. The window position is restored from FPosX/FPosY on load and
' written back on closing.
Partial Public Class FrmAnzeigeKurzReport
    ''' <summary>
    ''' Each entry holds six fields: 0 name, 1 OK count, 2 critical count, 3 OOT count, 4 "File OK"
    ''' path, 5 "File OOT" path or "no file".
    ''' </summary>
    Private ListeLaeufe As New List(Of String)

    Private Sub Frm_AnzeigeKurzReport_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Dim ErKoFile As String = mdlFunktionenBerechnungen.GetErKoFile()
            Dim iDateiNr As Integer = FreeFile()
            If IO.File.Exists(ErKoFile) Then

                Dim MaxHoehe As Integer = mdlFunktionenBerechnungen.MaxGroesse("Hoehe")
                Me.Text = Lng.Einstellungen(39)

                Dim Dateizeile,
                AktPPName,
                AktGut,
                AktKritisch,
                AktSchlecht,
                AktEKPlus,
                AktgeprPath As String
                Dim ErsterDatensatz As Boolean = False
                AktPPName = "" : AktGut = "" : AktKritisch = "" : AktSchlecht = "" : AktEKPlus = "" : AktgeprPath = ""

                FileOpen(iDateiNr, ErKoFile, OpenMode.Input)

                ' Example: the lines Name=P1, OK=5, Critical=0, OOT=2, File OK=C:\a.xls and File
                ' OOT=C:\b.xls give the entry "P1;5;0;2;C:\a.xls;C:\b.xls".
                While Not EOF(iDateiNr)
                    Dateizeile = LineInput(iDateiNr)
                    ' A record that reached "File OK" but never got a "File OOT" is closed here,
                    ' when the next "New Part" line arrives, with "no file" as its last field. A
                    ' record that already had "File OOT" was stored below when its last field
                    ' arrived.
                    If ErsterDatensatz = True And Split(Dateizeile, "=")(0) = "New Part" And AktgeprPath = "" Then
                        AktgeprPath = "no file"
                        ListeLaeufe.Add(AktPPName & ";" & AktGut & ";" & AktKritisch & ";" & AktSchlecht & ";" & AktEKPlus & ";" & AktgeprPath)
                    End If
                    ' The separator only resets the fields. The Continue skips the key lookup
                    ' because "New Part" holds no value.
                    If Dateizeile = "New Part" Then
                        ErsterDatensatz = False : AktPPName = "" : AktGut = "" : AktKritisch = "" : AktSchlecht = "" : AktEKPlus = "" : AktgeprPath = ""
                        Continue While
                    End If

                    Select Case Split(Dateizeile, "=")(0)
                        Case "Name"
                            AktPPName = Split(Dateizeile, "=")(1)
                        Case "OOT"
                            AktSchlecht = Split(Dateizeile, "=")(1)
                        Case "OK"
                            AktGut = Split(Dateizeile, "=")(1)
                        Case "Critical"
                            AktKritisch = Split(Dateizeile, "=")(1)
                        Case "File OK"
                            AktEKPlus = Split(Dateizeile, "=")(1)
                            ' The flag marks that the current record is complete enough to be
                            ' stored with "no file" if "File OOT" never follows.
                            ErsterDatensatz = True
                        Case "File OOT"
                            AktgeprPath = Split(Dateizeile, "=")(1)
                    End Select

                    ' The entry is added on the line that fills the last empty field. Key order
                    ' within a record does not matter.
                    If AktPPName <> "" And AktGut <> "" And AktKritisch <> "" And AktSchlecht <> "" And AktEKPlus <> "" And AktgeprPath <> "" Then
                        ListeLaeufe.Add(AktPPName & ";" & AktGut & ";" & AktKritisch & ";" & AktSchlecht & ";" & AktEKPlus & ";" & AktgeprPath)
                    End If
                End While

                FileClose(iDateiNr)
                ' Handles the last record in the file, which has no following "New Part" line to
                ' close it. Unlike the check inside the loop, this one also requires a name.
                If ErsterDatensatz = True And AktPPName <> "" And AktgeprPath = "" Then
                    AktgeprPath = "no file"
                    ListeLaeufe.Add(AktPPName & ";" & AktGut & ";" & AktKritisch & ";" & AktSchlecht & ";" & AktEKPlus & ";" & AktgeprPath)
                End If

                ErsterDatensatz = False : AktPPName = "" : AktGut = "" : AktKritisch = "" : AktSchlecht = "" : AktEKPlus = "" : AktgeprPath = ""


                Dim DGVFormatted As Boolean = False 'Variable zum Merken, ob nur einataliges Formatieren
                DGVFormatted = MdlDGV.DgvFormat(Me.dgvAuflistung)

                With Me.dgvAuflistung
                    .BackgroundColor = Me.BackColor
                    .ForeColor = mdlFunktionenBerechnungen.AdjustColor(.BackgroundColor, Color.Black, Color.White)
                    ' The first four columns get fixed names so the cells and the double-click
                    ' handler can address them by name. Their header texts come from
                    ' Lng.Einstellungen.
                    .Columns.Item(0).Name = "PPName"
                    .Columns.Item(1).Name = "Gut"
                    .Columns.Item(2).Name = "Kritisch"
                    .Columns.Item(3).Name = "Schlecht"
                    .Columns.Item("PPName").HeaderText = Lng.Einstellungen(40) '"Programmname"
                    .Columns.Item("Gut").HeaderText = Lng.Einstellungen(41) '"Gut"
                    .Columns.Item("Schlecht").HeaderText = Lng.Einstellungen(42) '"Schlecht"
                    .Columns.Item("Kritisch").HeaderText = Lng.Einstellungen(43) '"Kritisch"

                    Dim iRow As New DataGridViewRow
                    For i As Integer = 0 To ListeLaeufe.Count - 1
                        iRow = New DataGridViewRow()
                        .Rows.Add(iRow)
                        ' The row header shows a 1-based running number.
                        .Rows(i).HeaderCell.Value = String.Format("{0}", i + 1)
                        .Rows(i).Cells("PPName").Value = Split(ListeLaeufe(i), ";")(0)
                        .Rows(i).Cells("Gut").Value = Split(ListeLaeufe(i), ";")(1)
                        .Rows(i).Cells("Kritisch").Value = Split(ListeLaeufe(i), ";")(2)
                        .Rows(i).Cells("Schlecht").Value = Split(ListeLaeufe(i), ";")(3)
                        ' The count strings are compared with 0 as numbers. OOT takes priority:
                        ' any OOT gives red, else any critical gives yellow, else any OK gives
                        ' yellow-green, else white. Example: "P1;5;0;2;…" is red because OOT is 2.
                        Select Case Split(ListeLaeufe(i), ";")(3) <> 0
                            Case True
                                .Rows(i).DefaultCellStyle.BackColor = Color.Red
                            Case False
                                Select Case Split(ListeLaeufe(i), ";")(2) <> 0
                                    Case True
                                        .Rows(i).DefaultCellStyle.BackColor = Color.Yellow
                                    Case False
                                        Select Case Split(ListeLaeufe(i), ";")(1) <> 0
                                            Case True
                                                .Rows(i).DefaultCellStyle.BackColor = Color.YellowGreen
                                            Case False
                                                .Rows(i).DefaultCellStyle.BackColor = Color.White
                                        End Select

                                End Select
                        End Select
                        ' The text colour is chosen by AdjustColor from the row's background, so
                        ' it is set after the background.
                        .Rows(i).DefaultCellStyle.ForeColor = mdlFunktionenBerechnungen.AdjustColor(.Rows(i).DefaultCellStyle.BackColor, Color.Black, Color.White)
                    Next

                    ' Negative saved coordinates are clamped to 0 so the window does not open off
                    ' the top or left edge.
                    Me.Top = If(FPosY < 0, 0, FPosY)
                    Me.Left = If(FPosX < 0, 0, FPosX)
                    ' Selects the last data row. When AllowUserToAddRows is on, the final grid row
                    ' is the empty new-row placeholder, so the row before it is used.
                    If .RowCount > 1 Then
                        .CurrentCell = If(.AllowUserToAddRows, dgvAuflistung(0, (dgvAuflistung.Rows.Count() - 2)), dgvAuflistung(0, (dgvAuflistung.Rows.Count() - 1)))
                    End If
                    Me.Refresh()

                End With
            End If
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the report files of the double-clicked run, looked up in ListeLaeufe by the same row
    ''' index as the grid.
    ''' </summary>
    Private Sub DgvAuflistung_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvAuflistung.CellDoubleClick
        Try
            ' Header cells report index -1 and are ignored.
            If e.RowIndex >= 0 And e.ColumnIndex >= 0 Then
                Dim xlsApp As Microsoft.Office.Interop.Excel.Application = Nothing
                Dim xlsWorkbook As Microsoft.Office.Interop.Excel.Workbook
                Select Case Me.dgvAuflistung.Columns.Item(e.ColumnIndex).Name
                    Case "PPName"
                        If Split(ListeLaeufe.Item(e.RowIndex), ";")(4) <> "no file" Then
                            ' A path containing ".xls" anywhere splits into more than one part, so
                            ' ".xlsx" paths also open in Excel. Any other file opens in Notepad.
                            Select Case Split(Split(ListeLaeufe.Item(e.RowIndex), ";")(4), ".xls").Length > 1
                                Case True
                                    If System.IO.File.Exists(Split(ListeLaeufe.Item(e.RowIndex), ";")(4)) Then
                                        If IsNothing(xlsApp) Then xlsApp = CreateObject("Excel.Application")
                                        xlsWorkbook = xlsApp.Workbooks.Open(Split(ListeLaeufe.Item(e.RowIndex), ";")(4))
                                        xlsApp.Visible = True
                                        ' Excel is left open and visible for the user. Only this
                                        ' method's reference to it is dropped.
                                        xlsApp = Nothing
                                    End If
                                Case False
                                    ' The path is wrapped in quotes so paths with spaces reach
                                    ' Notepad as one argument.
                                    Shell("notepad.exe """ & Split(ListeLaeufe.Item(e.RowIndex), ";")(4) & """", AppWinStyle.NormalFocus)
                            End Select
                        End If
                    Case "Schlecht"
                        ' Double-clicking the OOT count opens the "File OOT" workbook. Runs stored
                        ' with "no file" do nothing.
                        If Split(ListeLaeufe.Item(e.RowIndex), ";")(5) <> "no file" Then
                            If System.IO.File.Exists(Split(ListeLaeufe.Item(e.RowIndex), ";")(5)) Then
                                If IsNothing(xlsApp) Then xlsApp = CreateObject("Excel.Application")
                                xlsWorkbook = xlsApp.Workbooks.Open(Split(ListeLaeufe.Item(e.RowIndex), ";")(5))
                                xlsApp.Visible = True
                                xlsApp = Nothing
                            End If
                        End If
                End Select
            End If
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub Frm_AnzeigeKurzReport_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' The position stored here is read again by the load handler the next time the form
            ' opens.
            FPosX = Me.Left
            FPosY = Me.Top
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub
End Class
