' Sets up, fills, saves and runs the single-run DataGridView on FrmHaupt. Cells are filled through
' dialogs (picture, program file, barcode), from a semicolon-separated settings file, from a
' comma-separated import file, and by inserting a blank row. Each row keeps program name,
' directory with trailing backslash, barcode and picture path in named cells. The lock state
' exists only as the row ForeColor: FarbeFrei or Black means free, anything else locked. The save
' methods turn that colour into a trailing 0/1 field, and the loader turns a 1 back into
' FarbeGesperrt. Most methods look columns up by the names GridMessauftragEinzellFormatierung
' assigns.
Imports System.IO
Imports PCDMIS_OI.MdlDeclarations

Module mdlEinzelllauf

    ''' <summary>
    ''' Scratch colour for the row currently being written, shared by the loader and the row-insert
    ''' rebuild.
    ''' </summary>
    Private TextFarbe As Color
    ''' <summary>
    ''' Lock flag parsed from the fifth field of the last loaded settings line; only read right
    ''' after it is set.
    ''' </summary>
    Private Gesperrt As Integer


    ''' <summary>
    ''' Assigns names to the first six columns by index, so the grid must already have at least six
    ''' columns and one row. Any exception, such as a missing column, is only logged through
    ''' WriteError.
    ''' </summary>
    Public Sub GridMessauftragEinzellFormatierung()
        Try

            With FrmHaupt.dgvMessauftragEinzell
                .Columns(0).Name = "Nummer_Einzell"
                .Columns(1).Name = "Grafik_Einzell"
                .Columns(2).Name = "Programm_Einzell"
                .Columns(3).Name = "Pfad_Einzell"
                .Columns(4).Name = "BildPfad_Einzell"
                .Columns(5).Name = "Barcode_Einzell"

                .Columns("Nummer_Einzell").Resizable = DataGridViewTriState.[False]
                .Columns("Nummer_Einzell").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                .Columns("Grafik_Einzell").Resizable = DataGridViewTriState.[True]
                .Columns("Grafik_Einzell").DefaultCellStyle.NullValue = Nothing
                .Columns("Programm_Einzell").Resizable = DataGridViewTriState.[False]
                .Columns("Pfad_Einzell").Resizable = DataGridViewTriState.[False]
                .Columns("Pfad_Einzell").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                .Columns("Barcode_Einzell").Resizable = DataGridViewTriState.[False]
                .Columns("BildPfad_Einzell").Resizable = DataGridViewTriState.[False]
                ' Row 0 gets the picture height and a start image scaled to width 200, so the
                ' empty first row already shows a clickable picture.
                .Rows(0).Height = PictureSize.Einzellauf.Hoehe
                .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
                Dim dgvic As DataGridViewImageCell = .Item("Grafik_Einzell", 0)
                dgvic.Value = PicResizeByWidth(APPAdresse & "Start.jpg", 200)

                .AllowUserToDeleteRows = False
            End With

        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try

    End Sub


    ''' <summary>
    ''' row_Col(0) is the row index and row_Col(1) the column index, both as strings. Select Case
    ''' compares them to integers by implicit conversion. For example, {"3","2"} opens the program
    ''' dialog for row 3. Columns other than 1, 2 and 5 do nothing. The grid is editable only while
    ''' the chosen action runs.
    ''' </summary>
    Public Sub DgvSingleRunSetup(sender As Object, row_Col() As String, Optional insertRow As Boolean = False)
        Try
            Dim dgv As DataGridView = DirectCast(sender, DataGridView)
            dgv.ReadOnly = False

            Select Case row_Col(1)

                Case 1
                    BildEinrichten(sender, row_Col(0))
                Case 2
                    ProgrammEinrichten(sender, row_Col(0), insertRow)
                Case 5
                    BarCodeEinrichten(sender, row_Col(0))
            End Select

            dgv.ReadOnly = True
        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try
    End Sub


    ''' <summary>
    ''' A picture may only be attached once the row has a program. Otherwise the user gets the
    ''' no-program info.
    ''' </summary>
    Private Sub BildEinrichten(ByVal sender As Object, ByVal row As Integer)
        Try
            With CType(sender, DataGridView)
                ' The null-conditional ?.Value yields Nothing for a missing cell, which
                ' IsNullOrEmpty treats like an empty program.
                If String.IsNullOrEmpty(.Rows(row).Cells("Programm_Einzell")?.Value) = False Then
                    Dim Result As DlgResult = LoadImageByOFD()
                    If Result.Result = DialogResult.OK Then
                        Dim dgvic As DataGridViewImageCell = .Item("Grafik_Einzell", row)
                        dgvic.Value = PicResizeByWidth(Result.File, 200)
                        .Columns("BildPfad_Einzell").HeaderText = "BildPfad"
                        .Rows(row).Cells("BildPfad_Einzell").Value = Result.File
                        ' The picture's directory is remembered with a trailing backslash, and
                        ' ResetLoadedList is told about the grid change.
                        PfadBildEinzelllauf = Path.GetDirectoryName(Result.File) & "\"
                        ResetLoadedList((sender))
                    End If
                Else
                    InfoNochKeinProgrammEingerichtet()
                End If
            End With

        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Lets the user choose a .prg file, starting in PfadPPStarten, and writes it into the given
    ''' row. When insertRow is set, InsertDgvRow runs first with the same index, so the new program
    ''' lands in the inserted row.
    ''' </summary>
    Private Sub ProgrammEinrichten(sender As Object, row As Integer, Optional insertRow As Boolean = False)
        Try
            With CType(sender, DataGridView)
                Using ofdProgramm As New OpenFileDialog With {
                    .Filter = Lng.SpeichernLadenMenu(3) & " (*.prg)|*.PRG|" & Lng.SpeichernLadenMenu(9) & "|*.*",
                    .InitialDirectory = PfadPPStarten,
                    .RestoreDirectory = True,
                    .Multiselect = False,
                    .FileName = ""}

                If ofdProgramm.ShowDialog = DialogResult.OK Then
                    If insertRow Then
                        InsertDgvRow((sender), row)
                    End If
                    ' Choosing a program in the last row appends another row, keeping an empty row
                    ' at the end. Example: RowCount 4, row 3 gives RowCount 5.
                    If row + 1 = .RowCount Then .RowCount += 1
                    .Rows(row).Cells("Programm_Einzell").Value = Path.GetFileName(ofdProgramm.FileName)
                    .Rows(row).Cells("Pfad_Einzell").Value = Path.GetDirectoryName(ofdProgramm.FileName) & "\"
                    ' A newly chosen program always starts unlocked, with the default start image
                    ' and an empty picture path, because the previous picture no longer applies.
                    .Rows(row).DefaultCellStyle.ForeColor = APPSetting.FarbeFrei
                    .Rows(row).Cells("Grafik_Einzell").Value = Image.FromFile(APPAdresse & "Start.jpg".ToString)
                    .Rows(row).Cells("BildPfad_Einzell").Value = ""
                    ' The next program dialog opens in the directory of this choice.
                    PfadPPStarten = Path.GetDirectoryName(ofdProgramm.FileName) & "\"
                    ResetLoadedList((sender))
                End If
                End Using
            End With

        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Column index 2 is Programm_Einzell, so a barcode can only be set up once the row has a
    ''' program. The row index is handed over through mye before the non-modal barcode form opens.
    ''' </summary>
    Private Sub BarCodeEinrichten(ByVal sender As Object, ByVal row As Integer)
        Try
            With CType(sender, DataGridView)
                If String.IsNullOrEmpty(.Item(2, row).Value) = False Then
                    mye = row
                    FrmBarCodeEinrichten.Show()
                Else
                    InfoNochKeinProgrammEingerichtet()
                End If
            End With

        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try
    End Sub


    ''' <summary>
    ''' Rebuilds the grid from EinzellaufEinrichtung.ini, choosing the folder by
    ''' APPEinstellungenPfadWaehlbar the same way SchaltflaecheEinzelllaufSpeichern does. Each line
    ''' holds program;path;barcode;picture path, optionally followed by a lock flag.
    ''' </summary>
    Public Sub SchaltflaecheEinzelllaufLaden()
        ' Frame 0 of a fresh StackTrace is this method, so its name is passed to GetFileContent
        ' for its own use.
        Dim MethodenName As String = (New StackTrace).GetFrame(0).GetMethod.Name
        Dim dgvRowCount As Integer

        Try
            With FrmHaupt.dgvMessauftragEinzell
                Dim strCSVLines() As String
                Dim strCSVfields() As String
                .SuspendLayout()

                .Columns("Grafik_Einzell").Width = PictureSize.Einzellauf.Breite
                .Rows(0).Height = PictureSize.Einzellauf.Hoehe
                ' FilterGestartet stays True for the whole rebuild and is cleared in Finally, even
                ' when loading fails.
                FilterGestartet = True
                Dim strPfad As String = ""

                Select Case APPSetting.APPEinstellungenPfadWaehlbar
                    Case False
                        strPfad = APPSetting.FolderAlleUserEinstellungen & "EinzellaufEinrichtung.ini"

                    Case True
                        strPfad = APPSetting.FolderAlleEinstellungen & "EinzellaufEinrichtung.ini"
                End Select

                strCSVLines = GetFileContent(MethodenName, strPfad)

                ' An empty file leaves the grid untouched. Otherwise the grid is cut to one row,
                ' and each accepted line adds a row and is written into the row before the newest
                ' one, so an empty row stays at the end.
                If strCSVLines.Length > 0 Then
                    .RowCount = 1

                    For Each strLine As String In strCSVLines
                        strCSVfields = strLine.Split(";")

                        Dim strTitle As String = String.Empty
                        ' With text in tbx_PPFilter, a line is kept only if the chosen field
                        ' contains FilterKrit, ignoring case. Mode 3 tests the path, mode 4 the
                        ' barcode, and any other mode the program name. Example: FilterKrit "abc"
                        ' with name "ABC12.prg" is kept. If APP_Open is False, strTitle stays
                        ' empty, so every line is skipped unless FilterKrit is empty.
                        If Not String.IsNullOrEmpty(FrmHaupt.tbx_PPFilter.Text) Then
                            If APPSetting.APP_Open = True Then
                                Select Case APPSetting.ProgrammeFilternNach
                                    Case 3
                                        strTitle = strCSVfields(1)
                                    Case 4
                                        strTitle = strCSVfields(2)
                                    Case Else
                                        strTitle = strCSVfields(0)
                                End Select
                            End If
                            If Not strTitle.ToUpper.Contains(FilterKrit.ToUpper) Then Continue For
                        End If

                        .RowCount += 1
                        dgvRowCount += 1

                        ' A line with fewer than four fields throws here. That ends the whole load
                        ' in the catch, and rows added before it remain.
                        .Item("Programm_Einzell", dgvRowCount - 1).Value = strCSVfields(0)
                        .Item("Pfad_Einzell", dgvRowCount - 1).Value = strCSVfields(1)
                        .Item("Barcode_Einzell", dgvRowCount - 1).Value = strCSVfields(2)
                        .Item("BildPfad_Einzell", dgvRowCount - 1).Value = strCSVfields(3)

                        ' Only a line with exactly five fields carries a lock flag. A value of 1
                        ' gives FarbeGesperrt; any other number, or a four-field line, gives
                        ' FarbeFrei. A non-numeric flag throws and ends the load.
                        If strCSVfields.Length = 5 Then
                            Gesperrt = CType(strCSVfields(4), Integer)
                            ' IIf returns Object, hence the CType back to Color.
                            TextFarbe = CType(IIf(Gesperrt = 1, APPSetting.FarbeGesperrt, APPSetting.FarbeFrei), Color)
                        Else
                            TextFarbe = APPSetting.FarbeFrei
                        End If

                        .Rows(dgvRowCount - 1).DefaultCellStyle.ForeColor = TextFarbe

                        ' A missing picture file falls back to the unscaled start image. Its path
                        ' still stays in BildPfad_Einzell from the earlier assignment.
                        If File.Exists(strCSVfields(3)) Then

                            Dim dgvic As DataGridViewImageCell = .Item("Grafik_Einzell", dgvRowCount - 1)
                            dgvic.Value = PicResizeByWidth(strCSVfields(3), 200)
                            .Item("BildPfad_Einzell", dgvRowCount - 1).Value = strCSVfields(3)
                        Else
                            .Item("Grafik_Einzell", dgvRowCount - 1).Value = Image.FromFile(APPAdresse & "Start.jpg")
                        End If

                    Next
                End If
            End With

        Catch ex As Exception
            WriteError(ex.StackTrace)
        Finally
            FrmHaupt.dgvMessauftragEinzell.ResumeLayout()
            FilterGestartet = False
        End Try

    End Sub

    ''' <summary>
    ''' Appends rows from a user-chosen text file, read with the legacy FileOpen/LineInput API. The
    ''' first line is read and discarded. Each following line is "full program path,picture path",
    ''' and lines whose first field is "leer" (trimmed, any case) are skipped.
    ''' </summary>
    Public Sub GuiDateiImport()
        Try
            Dim strPfad As String
            Dim strZeilen As Array
            Dim strFelder As Array
            Dim strFelderProgramm As Array
            Dim intAnzahlFelder As Integer
            Dim lngZeile As Integer
            Dim intDatei As Integer

            With FrmHaupt.MessauftragEinrichten
                .InitialDirectory = PfadImportGUIEinzelllauf
                .Filter = Lng.SpeichernLadenMenu(2) & "  |*.*|" & Lng.SpeichernLadenMenu(9) & "|*.*"
                .FileName = ""
                .Multiselect = False
            End With

            FrmHaupt.MessauftragEinrichten.ShowDialog()
            strPfad = FrmHaupt.MessauftragEinrichten.FileName
            ' An empty FileName means no file was chosen, because FileName was cleared before the
            ' dialog.
            If Not (strPfad = "") Then
                intDatei = FreeFile()
                Try
                    strFelderProgramm = Split(strPfad, "\")
                    ' Cuts the file name off the chosen path, so the next import opens in the same
                    ' directory, with trailing backslash.
                    PfadImportGUIEinzelllauf = (Left(strPfad, (Len(strPfad) - (Len(strFelderProgramm(strFelderProgramm.Length - 1))))))
                    ' The main form is hidden while importing and shown again after the loop. On a
                    ' failure opening the file it is shown again before the exception is rethrown
                    ' to the outer handler.
                    FrmHaupt.Visible = False
                    FrmHaupt.tbx_PPFilter.Text = ""
                    FileOpen(intDatei, strPfad, OpenMode.Input)
                    strPfad = LineInput(intDatei)

                Catch ex As EndOfStreamException

                Catch ex As Exception
                    FrmHaupt.Visible = True
                    Throw
                End Try
                ' Every step inside a line has its own empty catch, so a bad line or a missing
                ' picture only leaves that row partly filled and the import continues.
                Do While Not EOF(intDatei)
                    Try
                        strPfad = LineInput(intDatei)

                    Catch ex As Exception

                    End Try
                    Try
                        strZeilen = Split(strPfad, ",")
                        intAnzahlFelder = strZeilen.Length
                        Try
                            If Not Trim(strZeilen(0)).ToLower = "leer" Then
                                ' The new data goes into the current last row, and one more row is
                                ' appended behind it. The number cell shows lngZeile + 1.
                                lngZeile = FrmHaupt.dgvMessauftragEinzell.RowCount - 1
                                FrmHaupt.dgvMessauftragEinzell.RowCount += 1
                                Try
                                    strFelder = Split(strZeilen(0), "\")
                                    Dim strDatei As String = strFelder(strFelder.Length - 1)
                                    ' The directory keeps its trailing backslash. Example:
                                    ' "C:\m\a.prg" gives program "a.prg" and path "C:\m\".
                                    Dim strVerzeichnis As String = Left(strZeilen(0), (strZeilen(0).Length - (strDatei.Length)))
                                    FrmHaupt.dgvMessauftragEinzell.Rows(lngZeile).DefaultCellStyle.ForeColor = APPSetting.FarbeFrei
                                    FrmHaupt.dgvMessauftragEinzell.Rows(lngZeile).Cells("Nummer_Einzell").Value = (lngZeile + 1)
                                    FrmHaupt.dgvMessauftragEinzell.Rows(lngZeile).Cells("Programm_Einzell").Value = strDatei
                                    FrmHaupt.dgvMessauftragEinzell.Rows(lngZeile).Cells("Pfad_Einzell").Value = strVerzeichnis

                                Catch ex As Exception

                                End Try
                                Try
                                    ' A line without a second field throws inside this try, so the
                                    ' row keeps no picture.
                                    If File.Exists(strZeilen(1)) Then

                                        Dim dgvic As DataGridViewImageCell = FrmHaupt.dgvMessauftragEinzell.Item("Grafik_Einzell", lngZeile)
                                        dgvic.Value = PicResizeByWidth(strZeilen(1).ToString, 200)
                                        FrmHaupt.dgvMessauftragEinzell.Rows(lngZeile).Cells("BildPfad_Einzell").Value = strZeilen(1)
                                    End If
                                Catch ex As Exception

                                End Try
                            End If
                        Catch ex As Exception

                        End Try
                    Catch ex As Exception

                    End Try
                Loop
                FileClose(intDatei)
                FrmHaupt.Visible = True
            End If

        Catch ex As UnauthorizedAccessException
            ' Access errors are shown in a message box owned by a new topmost form, so it appears
            ' above other windows, with FullVersion as caption. Other errors are only logged.
            MessageBox.Show(New Form With {.TopMost = True}, ex.Message, FullVersion, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try

    End Sub


    ''' <summary>
    ''' Saves the grid to a user-chosen .SIN file in the same semicolon format the settings loader
    ''' reads. The lock field is 0 for FarbeFrei or Black and 1 for any other colour. Rows with an
    ''' empty program and the new-row placeholder are left out.
    ''' </summary>
    Public Sub ListeSpeichernEinzell()
        Dim MethodenName As String = (New StackTrace).GetFrame(0).GetMethod.Name

        Try
            Dim fs As New SaveFileDialog With {
                .Filter = Lng.SpeichernLadenMenu(2) & " (*.SIN)|*.SIN||",
                .InitialDirectory = Listenpfad,
                .RestoreDirectory = True,
                .FileName = ""
                }
            Using dlg = fs
                If dlg.ShowDialog = DialogResult.OK Then
                    With FrmHaupt.dgvMessauftragEinzell
                        If (.RowCount > 0) Then

                            Dim saveZeilen As New List(Of String)
                            For Each row As DataGridViewRow In .Rows
                                Dim iStatus As Integer
                                If Not row.IsNewRow Then
                                    Select Case row.DefaultCellStyle.ForeColor
                                        Case APPSetting.FarbeFrei, Color.Black
                                            iStatus = 0
                                        Case Else
                                            iStatus = 1
                                    End Select
                                    If Not String.IsNullOrEmpty(row.Cells("Programm_Einzell").FormattedValue) Then saveZeilen.Add(String.Join(";", row.Cells("Programm_Einzell").FormattedValue, row.Cells("Pfad_Einzell").FormattedValue, row.Cells("Barcode_Einzell").FormattedValue, row.Cells("BildPfad_Einzell").FormattedValue, iStatus))

                                End If
                            Next
                            ' Only a non-empty list is written and recorded as the loaded list.
                            ' The window title is refreshed either way.
                            If saveZeilen.Count > 0 Then
                                WriteFileContent(MethodenName, dlg.FileName, saveZeilen)
                                'AuftragsListe in Zwischenspeicher zur Laufzeit des PRogrammes auch mit neuem speichern aktuallisieren
                                APPSetting.GeladeneListe.Einzellauf = dlg.FileName
                            End If

                            FrmHaupt.SchowTitle()
                        End If
                    End With
                End If
            End Using
        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Runs when the picture cell of a row with a program is clicked. Header cells (index -1) and
    ''' other columns are ignored, as is an empty program cell.
    ''' </summary>
    Public Sub ProgrammEinzellStarten(e As DataGridViewCellMouseEventArgs)
        Try
            Try
                Dim hitTestInfo As DataGridView.HitTestInfo = Nothing
                Dim dataGridViewCell As DataGridViewCell = Nothing
                With FrmHaupt.dgvMessauftragEinzell
                    hitTestInfo = .HitTest(e.Location.X, e.Location.Y)
                    If e.ColumnIndex > -1 And e.RowIndex > -1 Then
                        If .Columns(e.ColumnIndex).Name = "Grafik_Einzell" Then
                            If Not .Rows(e.RowIndex).Cells("Programm_Einzell").Value = "" Then
                                ' Rows in FarbeFrei or Black start a measurement; any other colour
                                ' counts as locked and only shows the locked info.
                                Select Case .Rows(e.RowIndex).DefaultCellStyle.ForeColor
                                    Case APPSetting.FarbeFrei, Color.Black

                                        If APPSetting.BestaetigungBeiPPStartManuellOhneBestaetigungEinfachlauf = True Then
                                            ' Disposing first makes the default FrmBildanzeige
                                            ' instance start fresh for each confirmation. intX
                                            ' carries the clicked row to it. Any result other than
                                            ' OK cancels, and the Finally below still runs.
                                            FrmBildanzeige.Dispose()
                                            intX = e.RowIndex
                                            FrmBildanzeige.ShowDialog()
                                            If Not FrmBildanzeige.DialogResult = DialogResult.OK Then
                                                Use_WaitCursor(False)
                                                Exit Sub
                                            End If
                                        End If

                                        PP_Geöffnet = True
                                        ' The path cell already ends in a backslash, so
                                        ' concatenating path and name gives the full program file
                                        ' path used by MessungVorbereiten.
                                        ProgrammVerzeichnis = .Rows(e.RowIndex).Cells("Pfad_Einzell").Value & .Rows(e.RowIndex).Cells("Programm_Einzell").Value
                                        APPSetting.WirdGemessen = True
                                        FrmHaupt.MessungVorbereiten()
                                    Case Else
                                        InfoProgrammWurdeGesperrt()
                                        Use_WaitCursor(False)
                                End Select
                            End If
                        End If
                    End If
                End With

            Catch ex As Exception
                WriteError(ex.StackTrace)
            End Try
        Finally
            ' Unless PcdWillRestart is set, the wait form is closed after every click outcome,
            ' including errors, but only if its window was created.
            If Not PcdWillRestart Then If FrmWarten?.IsHandleCreated Then FrmWarten.Close()
        End Try
    End Sub


    ''' <summary>
    ''' Inserts an empty row before index AktuelleZeile by copying every row into the module lists
    ''' ListeProgramm, ListePfadProgramm, ListeBC, ListeBild and ListStatus, with a blank entry at
    ''' that position, then rebuilding the grid from them. Example: rows A, B, empty with
    ''' AktuelleZeile 1 give A, blank, B, empty.
    ''' </summary>
    Public Sub ZeileEinzelllaufHinzufügen(ByVal AktuelleZeile)

        Try
            Dim Index As Integer = 0

            With FrmHaupt.dgvMessauftragEinzell
                For Zeile As Integer = 0 To .RowCount - 1

                    ' The lists grow by one slot per copied row, and by one more at the insertion
                    ' point, with Preserve keeping earlier entries. An AktuelleZeile at or beyond
                    ' RowCount inserts nothing.
                    ReDim Preserve ListeProgramm(Index)
                    ReDim Preserve ListePfadProgramm(Index)
                    ReDim Preserve ListeBC(Index)
                    ReDim Preserve ListeBild(Index)
                    ReDim Preserve ListStatus(Index)

                    If Zeile = AktuelleZeile Then

                        ListeProgramm(Index) = ""
                        ListePfadProgramm(Index) = ""
                        ListeBC(Index) = ""
                        ListeBild(Index) = ""
                        ListStatus(Index) = 0
                        Index = Index + 1
                        ReDim Preserve ListeProgramm(Index)
                        ReDim Preserve ListePfadProgramm(Index)
                        ReDim Preserve ListeBC(Index)
                        ReDim Preserve ListeBild(Index)
                        ReDim Preserve ListStatus(Index)

                    End If

                    ListeProgramm(Index) = .Rows(Zeile).Cells("Programm_Einzell").Value
                    ListePfadProgramm(Index) = .Rows(Zeile).Cells("Pfad_Einzell").Value
                    ListeBC(Index) = .Rows(Zeile).Cells("Barcode_Einzell").Value
                    ListeBild(Index) = .Rows(Zeile).Cells("BildPfad_Einzell").Value

                    ' The lock state is taken from the row colour the same way the save methods
                    ' do, so a custom colour becomes FarbeGesperrt after the rebuild.
                    Select Case .Rows(Zeile).DefaultCellStyle.ForeColor
                        Case APPSetting.FarbeFrei, Color.Black
                            ListStatus(Index) = 0
                        Case Else
                            ListStatus(Index) = 1
                    End Select
                    Index = Index + 1
                Next

                ' Starting from one row, each entry adds a row, and the final decrement leaves
                ' exactly Index rows. The copied trailing empty row stays last.
                .RowCount = 1

                For Zeile As Integer = 0 To Index - 1
                    .RowCount += 1
                    .Rows(Zeile).Cells("Programm_Einzell").Value = ListeProgramm(Zeile)
                    .Rows(Zeile).Cells("Pfad_Einzell").Value = ListePfadProgramm(Zeile)
                    .Rows(Zeile).Cells("Barcode_Einzell").Value = ListeBC(Zeile)
                    .Rows(Zeile).Cells("BildPfad_Einzell").Value = ListeBild(Zeile)

                    If ListStatus(Zeile) = 0 Then

                        TextFarbe = APPSetting.FarbeFrei
                    Else

                        TextFarbe = APPSetting.FarbeGesperrt
                    End If

                    .Rows(Zeile).DefaultCellStyle.ForeColor = TextFarbe
                    ' The blank inserted row has no picture path, so it gets the start image.
                    If File.Exists(ListeBild(Zeile)) Then

                        Dim dgvic As DataGridViewImageCell = .Item("Grafik_Einzell", Zeile)
                        dgvic.Value = PicResizeByWidth(ListeBild(Zeile), 200)
                        .Rows(Zeile).Cells("BildPfad_Einzell").Value = ListeBild(Zeile)
                    Else
                        .Rows(Zeile).Cells("Grafik_Einzell").Value = Image.FromFile(APPAdresse & "Start.jpg")
                    End If

                Next
                .RowCount -= 1
                ' ListeProgramm, ListePfadProgramm, ListeBC and ListeBild shrink back to one
                ' element after the rebuild.
                ReDim ListeProgramm(0)
                ReDim ListePfadProgramm(0)
                ReDim ListeBC(0)
                ReDim ListeBild(0)
            End With
        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try


    End Sub

    ''' <summary>
    ''' Writes the grid to EinzellaufEinrichtung.ini, choosing the folder by
    ''' APPEinstellungenPfadWaehlbar exactly as the loader does, in the same five-field format as
    ''' ListeSpeichernEinzell. An empty grid still hands an empty list to WriteFileContent.
    ''' </summary>
    Public Sub SchaltflaecheEinzelllaufSpeichern()
        Dim MethodenName As String = (New StackTrace).GetFrame(0).GetMethod.Name

        Try
            Dim iStatus As Integer
            With FrmHaupt.dgvMessauftragEinzell
                Dim saveZeilen As New List(Of String)
                If (.RowCount > 0) Then
                    For Each row As DataGridViewRow In .Rows
                        If Not row.IsNewRow Then
                            If Not String.IsNullOrEmpty(row.Cells("Programm_Einzell").FormattedValue) Then
                                Select Case row.DefaultCellStyle.ForeColor
                                    Case APPSetting.FarbeFrei, Color.Black
                                        iStatus = 0
                                    Case Else
                                        iStatus = 1
                                End Select
                                saveZeilen.Add(String.Join(";", row.Cells("Programm_Einzell").FormattedValue, row.Cells("Pfad_Einzell").FormattedValue, row.Cells("Barcode_Einzell").FormattedValue, row.Cells("BildPfad_Einzell").FormattedValue, iStatus))
                            End If
                        End If
                    Next
                End If
                Dim Pfad As String = Nothing
                Select Case APPSetting.APPEinstellungenPfadWaehlbar
                    Case True
                        Pfad = (APPSetting.FolderAlleEinstellungen & "EinzellaufEinrichtung.ini")
                    Case False
                        Pfad = (APPSetting.FolderAlleUserEinstellungen & "EinzellaufEinrichtung.ini")
                End Select
                WriteFileContent(MethodenName, Pfad, saveZeilen)
            End With
        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try
    End Sub

End Module
