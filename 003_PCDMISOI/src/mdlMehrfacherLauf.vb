Partial Module mdlMehrfacherLauf

#Region "Declarations"
    ''' <summary>
    ''' Scratch state shared by several routines: curZeile holds the most recently chosen or read
    ''' path, SPP its file-name part and SAD its directory part including the trailing backslash,
    ''' and Z is a row counter. Every loader overwrites them, so between calls they carry nothing
    ''' beyond the last value written.
    ''' </summary>
    Dim Z%, iLaenge%, curZeile$, SPP$, SAD$
    ''' <summary>
    ''' Holds the last path split at backslashes; its final element is the file name.
    ''' </summary>
    Dim arrGesplittet As Array
    ''' <summary>
    ''' Foreground colour picked for a row while the list of lists is reloaded.
    ''' </summary>
    Dim TextFarbe As Color
#End Region


    ''' <summary>
    ''' Names the six columns of the list grid by position so the rest of the module can address
    ''' cells by name.
    ''' </summary>
    Public Sub GridMessauftragListeFormatierung()
        Try
            With FrmHaupt.dgvMessauftragListen
                .Columns(0).Name = "Nummer_Liste"
                .Columns(1).Name = "Grafik_Liste"
                .Columns(2).Name = "Liste_Liste"
                .Columns(3).Name = "Pfad_Liste"
                .Columns(4).Name = "BildPfad_Liste"
                .Columns(5).Name = "Barcode_Liste"
                ' Resizing is locked for every column except the picture column.
                .Columns(.Columns("Nummer_Liste").Index).Resizable = DataGridViewTriState.False
                .Columns(.Columns("Nummer_Liste").Index).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                .Columns(.Columns("Grafik_Liste").Index).Resizable = DataGridViewTriState.True
                ' NullValue Nothing keeps picture cells without an image blank instead of showing
                ' the grid's default placeholder image.
                .Columns(.Columns("Grafik_Liste").Index).DefaultCellStyle.NullValue = Nothing
                .Columns(.Columns("Liste_Liste").Index).Resizable = DataGridViewTriState.False
                .Columns(.Columns("Pfad_Liste").Index).Resizable = DataGridViewTriState.False
                .Columns(.Columns("Pfad_Liste").Index).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                .Columns(.Columns("BildPfad_Liste").Index).Resizable = DataGridViewTriState.False
                .Columns(.Columns("Barcode_Liste").Index).Resizable = DataGridViewTriState.False
                ' Row 0 must already exist here. It gets Start.jpg scaled to 200 pixels wide, and
                ' its height comes from the configured picture size.
                DirectCast(.Item("Grafik_Liste", 0), DataGridViewImageCell).Value = PicResizeByWidth(APPAdresse & "Start.jpg", 200)
                .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
                .Rows(0).Height = PictureSize.Mehrfachlauf.Hoehe
                .AllowUserToDeleteRows = False
            End With
        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Names the six columns of the run grid by position. Throughout this module the grid's last
    ''' row is an empty trailing row. RowCount 1 means no program is queued, and data rows run from
    ''' 0 to RowCount - 2. A row's release state is its ForeColor: FarbeNichtMessen means skip.
    ''' </summary>
    Public Sub GridMessauftragFormatierung()
        Try
            With FrmHaupt.dgvMessauftragMehrfachlauf
                .Columns(0).Name = "Nummer_Mehrfach"
                .Columns(1).Name = "Programm_Mehrfach"
                .Columns(2).Name = "Pfad_Mehrfach"
                .Columns(3).Name = "Kommentar_Mehrfach"
                .Columns(4).Name = "Freigabe_Mehrfach"
                .Columns(5).Name = "ColCheck"
                .Columns(.Columns("Nummer_Mehrfach").Index).Resizable = DataGridViewTriState.False
                .Columns(.Columns("Nummer_Mehrfach").Index).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                .Columns(.Columns("Programm_Mehrfach").Index).Resizable = DataGridViewTriState.False
                .Columns(.Columns("Pfad_Mehrfach").Index).Resizable = DataGridViewTriState.False
                .Columns(.Columns("Pfad_Mehrfach").Index).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                .Columns(.Columns("Kommentar_Mehrfach").Index).Resizable = DataGridViewTriState.False
                .Columns(.Columns("Freigabe_Mehrfach").Index).Resizable = DataGridViewTriState.False
                .Columns(.Columns("ColCheck").Index).Resizable = DataGridViewTriState.False
                .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
            End With
        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Appends one row per selected program file to the run grid. Returns True when the dialog was
    ''' confirmed, and False on cancel or error. Each path is cut at its last backslash: for
    ''' C:\Progs\A.PRG, SPP becomes A.PRG and SAD becomes C:\Progs\. The file at index 0 of
    ''' FileNames is held back and appended last. Only that row gets the FarbeMessen foreground, yet
    ''' every row whose foreground is not FarbeNichtMessen is still measured.
    ''' </summary>
    Public Function PPHinzufuegen() As Boolean
        Dim files As Array
        Try
            Dim ofd As New OpenFileDialog With {
                .Filter = Lng.SpeichernLadenMenu(3) & "  (*.PRG)|*.PRG|" & Lng.SpeichernLadenMenu(9) & "|*.*",
                .FileName = "",
                .InitialDirectory = PfadPPStarten,
                .Multiselect = True}

            If ofd.ShowDialog = DialogResult.OK Then
                files = ofd.FileNames

                Dim Anzahl% = files.Length
                Dim merkSPP$ = "", merkSAD$ = ""
                With FrmHaupt.dgvMessauftragMehrfachlauf
                    For i = 0 To Anzahl% - 1
                        curZeile = files(i)
                        arrGesplittet = Split(curZeile, "\")
                        iLaenge = arrGesplittet.Length
                        If curZeile <> "" Then
                            FrmHaupt.but_MessungStarten.Enabled = True
                            SPP = arrGesplittet(iLaenge - 1)
                            SAD = Left(curZeile, Len(curZeile) - Len(SPP))
                            Z = .RowCount
                            'Zeilen erzeugen
                            If i = 0 Then
                                merkSPP = SPP
                                merkSAD = SAD
                            Else
                                ' After the grid grows by one, row Z - 1 is the former trailing
                                ' row. A grid that reaches two rows had none queued, so numbering
                                ' starts at 1; otherwise it continues from the row above. Example:
                                ' with rows 1 and 2 queued, RowCount goes from 3 to 4, Z is 3, and
                                ' row 2 gets number 3.
                                .RowCount += 1
                                If .RowCount = 2 Then
                                    .Rows(Z - 1).Cells("Nummer_Mehrfach").Value = 1
                                Else
                                    .Rows(Z - 1).Cells("Nummer_Mehrfach").Value = .Rows(Z - 2).Cells("Nummer_Mehrfach").Value + 1
                                End If
                                .Rows(Z - 1).Cells("Programm_Mehrfach").Value = SPP
                                .Rows(Z - 1).Cells("Pfad_Mehrfach").Value = SAD
                            End If
                        End If
                    Next

                    'Letzter Lauf ist die erste Messung
                    'darf nicht in der Schleife berechnet werden, da sonst der path der ersten Zeile aus dem gleichen Verzeichnis wie die letzte eingelesene Datei waere
                    If curZeile <> "" Then
                        ' curZeile still holds the last file of the loop, so this block runs only
                        ' when a non-empty name was returned. The held-back first selection is
                        ' restored into SPP and SAD before its row is added, using the same
                        ' numbering as in the loop.
                        SPP = merkSPP
                        SAD = merkSAD
                        Z = .RowCount

                        .RowCount += 1
                        If .RowCount = 2 Then
                            .Rows(Z - 1).Cells("Nummer_Mehrfach").Value = 1
                        Else
                            .Rows(Z - 1).Cells("Nummer_Mehrfach").Value = .Rows(Z - 2).Cells("Nummer_Mehrfach").Value + 1
                        End If
                        .Rows(Z - 1).Cells("Programm_Mehrfach").Value = SPP$
                        .Rows(Z - 1).Cells("Pfad_Mehrfach").Value = SAD$

                        .Rows(Z - 1).DefaultCellStyle.ForeColor = APPSetting.FarbeMessen

                        ' The start directory for the next dialog is taken from the last file in
                        ' the loop by removing its file-name part.
                        files = Split(curZeile, "\")
                        PfadPPStarten = Left(curZeile, Len(curZeile) - Len(files(files.Length - 1)))
                        ' The queue was changed by hand, so the recorded job-list file is cleared.
                        APPSetting.GeladeneListe.Mehrfachlauf.Messauftrag = Nothing
                        FrmHaupt.SchowTitle()

                        FrmHaupt.PPAuswahl.Enabled = True
                        ' Scrolls to the trailing row so the newest entries are in view.
                        .FirstDisplayedScrollingRowIndex = .RowCount - 1
                    End If
                End With
                Return True
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Lets the user pick a saved .QMA sequence, starting in Listenpfad, and hands the chosen name
    ''' to AblaufDateiOeffnen. After a cancel the name stays empty, and that routine's File.Exists
    ''' check then does nothing.
    ''' </summary>
    Public Sub DefiniertenAblaufOeffnen()
        Try
            With FrmHaupt.MessauftragEinrichten
                .InitialDirectory = Listenpfad
                .Filter = Lng.SpeichernLadenMenu(1) & " (*.QMA)|*.QMA|" & Lng.SpeichernLadenMenu(9) & "|*.*"
                .FileName = ""
                .Multiselect = False
                .ShowDialog()
                curZeile = .FileName

                AblaufDateiOeffnen(curZeile)
            End With
        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the run queue with the contents of a sequence file split at semicolons. A line
    ''' starting with pic, in any case, names the group picture, which is shown only if that file
    ''' exists. Every other line needs at least four fields: number;program;directory;flag. It may
    ''' be followed by a comment or a True/False check value, and then by a check value.
    ''' </summary>
    Public Sub AblaufDateiOeffnen(curZeile As String)
        ' The method's own name is passed to GetFileContent together with the path.
        Dim thisMethod = (New Diagnostics.StackTrace).GetFrame(0).GetMethod.Name
        Try
            If IO.File.Exists(curZeile) Then

                ' The queue is cleared only after the file is known to exist, so a missing file
                ' leaves the old queue untouched.
                GridEmpty()

                FrmHaupt.but_MessungStarten.Enabled = True

                Dim _textLesen As String() = GetFileContent(thisMethod, curZeile)

                If _textLesen.Length > 0 Then
                    With FrmHaupt.dgvMessauftragMehrfachlauf
                        .SuspendLayout()

                        For Each elem As String In _textLesen
                            Dim _split = elem.Split(";"c)
                            If _split(0).Equals("pic", StringComparison.InvariantCultureIgnoreCase) Then
                                If Not String.IsNullOrEmpty(_split(1)) AndAlso IO.File.Exists(_split(1)) Then
                                    BildGruppe = _split(1)
                                    FrmHaupt.Pic_Gruppe.Image = GetImageFromFile(BildGruppe)
                                End If
                            Else
                                ' Growing the grid turns the former trailing row, index RowCount -
                                ' 2, into the new data row. The run number is taken from the file
                                ' as written, not recounted.
                                .RowCount += 1
                                .Item("Nummer_Mehrfach", .RowCount - 2).Value = _split(0)
                                .Item("Programm_Mehrfach", .RowCount - 2).Value = _split(1)
                                .Item("Pfad_Mehrfach", .RowCount - 2).Value = _split(2)
                                ' Flag 1 marks the run as released (FarbeMessen); any other number
                                ' marks it as skipped. Example: 3;A.PRG;C:\P\;0;Spindle;True
                                ' yields run 3, skipped, with comment Spindle and the box checked.
                                If CDbl(_split(3)) = 1 Then
                                    .Rows(.RowCount - 2).DefaultCellStyle.ForeColor = APPSetting.FarbeMessen
                                Else
                                    .Rows(.RowCount - 2).DefaultCellStyle.ForeColor = APPSetting.FarbeNichtMessen
                                End If
                                If _split.Length > 4 Then
                                    ' A fifth field of exactly True or False is the check value.
                                    ' Any other non-numeric text is the comment, and a numeric
                                    ' fifth field is ignored.
                                    If _split(4).Equals("True") Or _split(4).Equals("False") Then
                                        .Rows(.RowCount - 2).Cells("ColCheck").Value = StringToBoolean(_split(4))
                                    Else
                                        If IsNumeric(_split(4)) = False Then
                                            .Rows(.RowCount - 2).Cells("Kommentar_Mehrfach").Value = _split(4)
                                        End If
                                    End If
                                    If _split.Length > 5 Then
                                        .Rows(.RowCount - 2).Cells("ColCheck").Value = StringToBoolean(_split(5))
                                    End If
                                End If

                            End If
                        Next
                        .ResumeLayout()
                        ' The file is recorded as the loaded sequence only after every line has
                        ' been read.
                        APPSetting.GeladeneListe.Mehrfachlauf.Messauftrag = curZeile
                        FrmHaupt.SchowTitle()
                    End With
                End If
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Leaves only the trailing empty row, which is how every loader represents an empty queue, and
    ''' resets the start button and group picture with it.
    ''' </summary>
    Public Sub GridEmpty()
        Try
            FrmHaupt.dgvMessauftragMehrfachlauf.RowCount = 1
            FrmHaupt.but_MessungStarten.Enabled = False
            FrmHaupt.Pic_Gruppe.Image = Nothing
            BildGruppe = ""
            FrmHaupt.SchowTitle()
        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the queue with every file of one chosen folder whose extension is .PRG in any case.
    ''' GetFiles is called without a search option, so subfolders are not searched.
    ''' </summary>
    Public Sub ProgrammeAusOrdnerLaden()
        Try
            Dim Lauf As Integer, Name$, Path$
            Dim Ordner As New Engine.OpenFolderDialog
            With FrmHaupt.dgvMessauftragMehrfachlauf
                If Ordner.ShowDialog = DialogResult.OK Then
                    GridEmpty()
                    Dim di As New IO.DirectoryInfo(Ordner.SelectedPath)
                    For Each fi As IO.FileInfo In di.GetFiles()
                        If fi.Extension.Equals(".PRG", StringComparison.OrdinalIgnoreCase) Then
                            curZeile = fi.FullName

                            ' InStrRev gives the 1-based position of the last backslash. Example:
                            ' for D:\Teile\X1.PRG it is 9, so Name is the 6 characters X1.PRG and
                            ' Path is D:\Teile\ with its trailing backslash.
                            ' AktuellesProgrammLesen relies on that backslash when joining the
                            ' two.
                            Lauf = InStrRev(curZeile, "\")
                            Name = Right(curZeile, Len(curZeile) - Lauf)
                            Path = Left(curZeile, Lauf)

                            .RowCount += 1
                            ' After the increment, RowCount - 1 is the one-based position of the
                            ' new row, so numbers run 1, 2, 3 in the order the files are returned.
                            .Rows(.RowCount - 2).Cells("Nummer_Mehrfach").Value = .RowCount - 1
                            .Rows(.RowCount - 2).Cells("Programm_Mehrfach").Value = Name
                            .Rows(.RowCount - 2).Cells("Pfad_Mehrfach").Value = Path
                        End If
                    Next
                    ' RowCount still 1 means no .PRG file was found.
                    If .RowCount = 1 Then
                        InfoKeineProgrammeImVerzeichnis()
                        FrmHaupt.but_MessungStarten.Enabled = False
                    Else
                        FrmHaupt.but_MessungStarten.Enabled = True
                    End If
                    ' The queue no longer comes from a saved sequence, so the recorded file is
                    ' cleared.
                    APPSetting.GeladeneListe.Mehrfachlauf.Messauftrag = Nothing
                    FrmHaupt.SchowTitle()
                End If
            End With
        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Cell handler for the run grid. Cells become editable only in rows that hold a program, and
    ''' then only in the comment and check columns. A click in the Freigabe column toggles release
    ''' by swapping the row foreground between FarbeNichtMessen and FarbeMessen. A row in any other
    ''' colour, such as FarbeFrei, is switched to FarbeNichtMessen. Exceptions are swallowed without
    ''' logging.
    ''' </summary>
    Public Sub MessauftragEintragFormatieren(sender As Object, e As DataGridViewCellEventArgs)
        Try
            Dim _sender = TryCast(sender, DataGridView)
            ' ReadOnly applies to the whole grid, so it reflects only the last cell this handler
            ' handled.
            If Not _sender.Rows(e.RowIndex).Cells("Programm_Mehrfach").Value = "" Then 'nur wenn ein Pgm eingereiht ist Zellen beschreibbar
                Select Case _sender.Columns(e.ColumnIndex).Name
                    Case "Freigabe_Mehrfach"
                        If _sender.Rows(e.RowIndex).DefaultCellStyle.ForeColor = APPSetting.FarbeNichtMessen Then
                            _sender.Rows(e.RowIndex).DefaultCellStyle.ForeColor = APPSetting.FarbeMessen
                        Else
                            _sender.Rows(e.RowIndex).DefaultCellStyle.ForeColor = APPSetting.FarbeNichtMessen
                        End If
                    Case "Kommentar_Mehrfach", "ColCheck"
                        _sender.ReadOnly = False
                    Case Else
                        _sender.ReadOnly = True
                End Select
            Else
                _sender.ReadOnly = True
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Renumbers the data rows 1..n in grid order and leaves the trailing row unnumbered. Numbers
    ''' then follow display order regardless of what a loaded file contained.
    ''' </summary>
    Public Sub GridNummerieren()
        Try
            With FrmHaupt.dgvMessauftragMehrfachlauf
                For i% = 0 To .RowCount - 2
                    .Rows(i).Cells("Nummer_Mehrfach").Value = i + 1
                Next
            End With
        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Colours the run grid by progress. AktuellerLauf is the zero-based index of the run in
    ''' progress. While a job runs, the row just finished is painted by its result and the current
    ''' row gets FarbeInMessung. Rows in FarbeNichtMessen are never repainted, so they stay
    ''' recognisable as skipped. When no job runs, all data rows return to the base background and
    ''' released rows return to FarbeFrei.
    ''' </summary>
    Public Sub LaufStatusFarbeEinschalten()
        Try
            With FrmHaupt.dgvMessauftragMehrfachlauf
                .SuspendLayout()

                ' Restores the grid's base background at the first run.
                If AktuellerLauf = 0 Then .DefaultCellStyle.BackColor = Color.FromArgb(31, 56, 63)

                Select Case MessauftragLaeuft
                    Case True
                        If AktuellerLauf% > 0 AndAlso Not .Rows(AktuellerLauf - 1).DefaultCellStyle.ForeColor = APPSetting.FarbeNichtMessen Then
                            ' Without a warning limit, the previous row is judged only by its
                            ' out-of-tolerance count: any such feature means NIO, and none means
                            ' IO. With a limit set, APPSetting.Result chooses among IO, the
                            ' critical IO_NIO colour and NIO.
                            If String.IsNullOrEmpty(APPSetting.WarnGrenze) Then
                                Select Case AnzahlDerOOTMerkmale > 0
                                    Case True
                                        .Rows(AktuellerLauf - 1).DefaultCellStyle.BackColor = APPSetting.FarbeGemessen_NIO 'Farbe Teil gemessen NIO
                                    Case False
                                        .Rows(AktuellerLauf - 1).DefaultCellStyle.BackColor = APPSetting.FarbeGemessen_IO 'Farbe Teil gemessen IO
                                End Select
                            Else
                                Select Case APPSetting.Result
                                    Case EnumResult.Good
                                        .Rows(AktuellerLauf - 1).DefaultCellStyle.BackColor = APPSetting.FarbeGemessen_IO 'Farbe Teil gemessen IO
                                    Case EnumResult.Critical
                                        .Rows(AktuellerLauf - 1).DefaultCellStyle.BackColor = APPSetting.FarbeGemessen_Crit
                                    Case EnumResult.OOT
                                        .Rows(AktuellerLauf - 1).DefaultCellStyle.BackColor = APPSetting.FarbeGemessen_NIO 'Farbe Teil gemessen NIO
                                End Select
                            End If
                            ' AdjustColor derives the text colour from the background just set.
                            .Rows(AktuellerLauf - 1).DefaultCellStyle.ForeColor = AdjustColor(.Rows(AktuellerLauf - 1).DefaultCellStyle.BackColor) 'Schreibfarbe checken und ggf. Ändern
                        End If
                        ' The current row is highlighted only while its index is still a data row.
                        ' Example: with three queued runs RowCount is 4. At AktuellerLauf 3, row 2
                        ' gets its result colour, but 4 - 2 >= 3 fails, so nothing is highlighted
                        ' after the last run.
                        If AktuellerLauf% > -1 AndAlso .RowCount - 2 >= AktuellerLauf AndAlso Not .Rows(AktuellerLauf).DefaultCellStyle.ForeColor = APPSetting.FarbeNichtMessen Then
                            .Rows(AktuellerLauf).DefaultCellStyle.BackColor = APPSetting.FarbeInMessung 'Farbe Teil wird gemessen
                            .Rows(AktuellerLauf).DefaultCellStyle.ForeColor = AdjustColor(.Rows(AktuellerLauf).DefaultCellStyle.BackColor) 'Schreibfarbe checken und ggf. Ändern
                        End If
                    Case Else
                        ' Foregrounds other than FarbeNichtMessen become FarbeFrei. The release
                        ' state is only ever read as "not FarbeNichtMessen", so it survives this
                        ' reset.
                        For iRow = 0 To .RowCount - 2
                            .Rows(iRow).DefaultCellStyle.BackColor = Color.FromArgb(31, 56, 63)
                            .FirstDisplayedScrollingRowIndex = 0
                            If Not .Rows(iRow).DefaultCellStyle.ForeColor = APPSetting.FarbeNichtMessen Then
                                .Rows(iRow).DefaultCellStyle.ForeColor = APPSetting.FarbeFrei
                            End If
                        Next
                End Select
                .ResumeLayout()
            End With
        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the queue with an imported .PLF list in which every non-empty line is one full
    ''' program path, numbered in line order. The chosen file's directory becomes the start
    ''' directory of the next import. An access-denied error is shown to the operator in a topmost
    ''' message box; every other error is only logged.
    ''' </summary>
    Public Sub MessauftragImportieren()
        Try
            Dim txt As Array, AnzZeilen%, Nummer%
            Dim iRow% = 0
            With FrmHaupt.MessauftragEinrichten
                .InitialDirectory = PfadImportGUIMehrlauf
                .Filter = Lng.SpeichernLadenMenu(1) & " (*.PLF)|*.plf|" & Lng.SpeichernLadenMenu(9) & "|*.*"
                .FileName = ""
                .Multiselect = False
                FrmHaupt.MessauftragEinrichten.ShowDialog()
                curZeile = FrmHaupt.MessauftragEinrichten.FileName

                If curZeile <> "" Then
                    txt = Split(curZeile, "\")
                    ' Removes the file name after the last backslash and keeps the trailing
                    ' backslash.
                    PfadImportGUIMehrlauf = Left(curZeile, Len(curZeile) - Len(txt(txt.Length - 1)))

                    GridEmpty()
                    FrmHaupt.but_MessungStarten.Enabled = True
                    ' The queue no longer comes from a saved sequence, so the recorded file is
                    ' cleared.
                    APPSetting.GeladeneListe.Mehrfachlauf.Messauftrag = Nothing
                    FrmHaupt.SchowTitle()

                    ' FreeFile supplies an unused file number for the FileOpen, LineInput and EOF
                    ' calls. curZeile is reused for each line read.
                    Nummer = FreeFile()
                    FileOpen(Nummer, curZeile, OpenMode.Input)
                    Do While Not EOF(Nummer)
                        curZeile = LineInput(Nummer)
                        If Not curZeile = "" Then
                            iRow = iRow + 1
                            arrGesplittet = Split(curZeile, "\")
                            AnzZeilen% = arrGesplittet.Length
                            FrmHaupt.dgvMessauftragMehrfachlauf.RowCount += 1
                            ' iRow counts only non-empty lines, so blank lines leave no gap in row
                            ' indices or run numbers.
                            FrmHaupt.dgvMessauftragMehrfachlauf.Rows(iRow - 1).Cells("Nummer_Mehrfach").Value = iRow
                            FrmHaupt.dgvMessauftragMehrfachlauf.Rows(iRow - 1).Cells("Programm_Mehrfach").Value = arrGesplittet(AnzZeilen% - 1)
                            FrmHaupt.dgvMessauftragMehrfachlauf.Rows(iRow - 1).Cells("Pfad_Mehrfach").Value = Left(curZeile, Len(curZeile) - Len(arrGesplittet(AnzZeilen% - 1)))
                        End If
                    Loop
                    FileClose(Nummer)
                End If
            End With
        Catch ex As UnauthorizedAccessException
            MessageBox.Show(New Form With {.TopMost = True}, ex.Message, FullVersion, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the row of the run in progress. Directory and file name are concatenated into the full
    ''' program path, which relies on the directory cell ending in a backslash as every loader
    ''' stores it. Only a FarbeNichtMessen foreground marks the run as not to be measured.
    ''' </summary>
    Public Sub AktuellesProgrammLesen()
        Try
            With FrmHaupt.dgvMessauftragMehrfachlauf
                ProgrammVerzeichnis = .Rows(AktuellerLauf).Cells("Pfad_Mehrfach").Value & .Rows(AktuellerLauf).Cells("Programm_Mehrfach").Value
                APPSetting.ProgrammQuelle = ProgrammVerzeichnis
                If .Rows(AktuellerLauf).DefaultCellStyle.ForeColor = APPSetting.FarbeNichtMessen Then
                    APPSetting.WirdGemessen = False
                Else
                    APPSetting.WirdGemessen = True
                End If
            End With
        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Writes run data into assignments of the open part program. The first flow-control command
    ''' whose left side is CURRUN receives the one-based run number. The first whose left side is
    ''' CURCOMMENT receives the row's comment wrapped in double quotes. Example: at AktuellerLauf 2,
    ''' CURRUN is set to 3.
    ''' </summary>
    Public Sub VariableInsProgrammSchreiben()
        Try
            Dim variable$ = "", variableWert$ = ""
            ' Each flag starts True when its setting is off, so that variable counts as already
            ' written and is skipped. With both settings off, the loop stops after the first
            ' command.
            Dim bCurRunDone As Boolean = Not APPSetting.VariableCurRunImPPAktuallisieren, bKommentarDone = Not APPSetting.KommentarVariableAktuallisieren
            PCD.Cmds = PCD.Part.Commands
            ' The command collection is indexed from 1.
            For i = 1 To PCD.Cmds.Count
                PCD.Cmd = PCD.Cmds.Item(i)
                If PCD.Cmd.IsFlowControl Then
                    Dim flowCmd = PCD.Cmd.FlowControlCommand
                    variable = PCD.Cmd.FlowControlCommand.GetLeftSideOfExpression()
                    Select Case variable
                        Case "CURRUN"
                            If Not bCurRunDone Then
                                variableWert = AktuellerLauf + 1
                                DoIt(flowCmd, variable, variableWert)
                                bCurRunDone = True
                            End If
                        Case "CURCOMMENT"
                            If Not bKommentarDone Then
                                variableWert = """" & FrmHaupt.dgvMessauftragMehrfachlauf.Rows(AktuellerLauf).Cells("Kommentar_Mehrfach").Value & """"
                                DoIt(flowCmd, variable, variableWert)
                                bKommentarDone = True
                            End If
                    End Select
                End If
                ' Scanning stops once both variables are written, so later assignments to the same
                ' names keep their values.
                If bCurRunDone And bKommentarDone Then Exit For
            Next
        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Inserts an empty row at index AktuelleZeile in the list grid. Every row's list name, path
    ''' and picture path is copied into ListeListe, ListePfadListe and ListeBildListe, with a blank
    ''' entry placed before that row. The grid is then rebuilt from the arrays. Example: rows A and
    ''' B plus the trailing row, with AktuelleZeile 1, give the arrays A, blank, B, blank.
    ''' </summary>
    Public Sub ZeileListenListelaufHinzufügen(AktuelleZeile)
        Try
            Dim iTemp = 0
            With FrmHaupt.dgvMessauftragListen
                .SuspendLayout()

                For iRow = 0 To .RowCount - 1
                    ' The arrays grow one element per copied row. iTemp is the next free index and
                    ' runs one ahead of iRow after the insertion point.
                    ReDim Preserve ListeListe(iTemp)
                    ReDim Preserve ListePfadListe(iTemp)
                    ReDim Preserve ListeBildListe(iTemp)

                    If iRow = AktuelleZeile Then
                        ListeListe(iTemp) = ""
                        ListePfadListe(iTemp) = ""
                        ListeBildListe(iTemp) = ""
                        iTemp = iTemp + 1
                        ReDim Preserve ListeListe(iTemp)
                        ReDim Preserve ListePfadListe(iTemp)
                        ReDim Preserve ListeBildListe(iTemp)
                    End If
                    ListeListe(iTemp) = .Rows(iRow).Cells("Liste_Liste").Value
                    ListePfadListe(iTemp) = .Rows(iRow).Cells("Pfad_Liste").Value
                    ListeBildListe(iTemp) = .Rows(iRow).Cells("BildPfad_Liste").Value
                    iTemp = iTemp + 1
                Next
                ' The grid is rebuilt from the single trailing row. Each increment turns the
                ' former trailing row, at index iRow, into the row being filled.
                .RowCount = 1
                For iRow% = 0 To iTemp - 1
                    .RowCount += 1
                    .Rows(iRow).Cells("Liste_Liste").Value = ListeListe(iRow)
                    .Rows(iRow).Cells("Pfad_Liste").Value = ListePfadListe(iRow)
                    .Rows(iRow).Cells("BildPfad_Liste").Value = ListeBildListe(iRow)
                    ' Rows whose picture file exists get it scaled to 200 pixels wide. All others,
                    ' the inserted one included, get Start.jpg.
                    If IO.File.Exists(ListeBildListe(iRow)) Then
                        DirectCast(.Item("Grafik_Liste", iRow), DataGridViewImageCell).Value = PicResizeByWidth(ListeBildListe(iRow), 200)
                        .Rows(iRow).Cells("BildPfad_Liste").Value = ListeBildListe(iRow)
                    Else
                        .Rows(iRow).Cells("Grafik_Liste").Value = Image.FromFile(APPAdresse & "Start.jpg")
                    End If
                Next
                ' Removes the surplus row that comes from copying the trailing row as an entry.
                .RowCount -= 1
                .ResumeLayout()
                ' The arrays are shrunk back to one element until the next insertion.
                ReDim ListeListe(0)
                ReDim ListePfadListe(0)
                ReDim ListeBildListe(0)
            End With
        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Dispatches an edit request for a list-grid cell. row_Col(0) is the row and row_Col(1) the
    ''' column index: 1 sets the picture, 2 chooses the list or program file, and 5 sets up the
    ''' barcode. Other columns do nothing. The grid is writable only for the duration of the call.
    ''' </summary>
    Public Sub ListeEintragEinrichten(sender As Object, row_Col() As Integer, Optional insertRow As Boolean = False)
        Try
            Dim _sender = DirectCast(sender, DataGridView)
            _sender.ReadOnly = False
            Select Case row_Col(1)
                Case 1
                    BildEinrichten(sender, row_Col(0))
                Case 2
                    ListeEinrichten(sender, row_Col(0), insertRow)
                Case 5
                    BarCodeEinrichten(sender, row_Col(0))
            End Select
            _sender.ReadOnly = True
        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try
    End Sub

    Private Sub BarCodeEinrichten(sender As Object, row As Integer)
        Try
            ' Barcode setup needs a file name in column 2 of the row. The row index is handed on
            ' through mye before FrmBarCodeEinrichten is shown.
            If Not String.IsNullOrEmpty(DirectCast(sender, DataGridView).Item(2, row).Value) Then
                mye = row
                FrmBarCodeEinrichten.Show()
            Else
                InfoNochKeinProgrammEingerichtet()
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Fills a row of either list grid from a chosen file. The grid decides the dialog: the list
    ''' grid opens .QMA sequences from Listenpfad, and the pallet grid opens .PRG programs from
    ''' PfadPPStarten. With insertRow, InsertDgvRow is called for that row before it is filled. A
    ''' grid that is neither gets an empty filter, and a confirmed choice then only reaches
    ''' ResetLoadedList.
    ''' </summary>
    Private Sub ListeEinrichten(sender As Object, row%, Optional insertRow As Boolean = False)
        Dim thisMethod = (New Diagnostics.StackTrace).GetFrame(0).GetMethod.Name
        Try
            Dim dateityp$ = "", strStartdirectory$ = String.Empty, strFilter$ = String.Empty

            Dim _sender = DirectCast(sender, DataGridView)
            Select Case True
                Case _sender Is FrmHaupt.dgvMessauftragListen
                    strStartdirectory = Listenpfad
                    strFilter = Lng.SpeichernLadenMenu(2) & " (*.qma)|*.QMA|" & Lng.SpeichernLadenMenu(9) & "|*.*"
                Case _sender Is FrmHaupt.dgvMessauftragListenPalettenlauf
                    strStartdirectory = PfadPPStarten
                    strFilter = Lng.SpeichernLadenMenu(3) & " (*.prg)|*.PRG|" & Lng.SpeichernLadenMenu(9) & "|*.*"
            End Select

            Using OpenFileDialog1 As OpenFileDialog = New OpenFileDialog With
                    {
                        .Filter = strFilter,
                        .InitialDirectory = strStartdirectory,
                        .RestoreDirectory = True,
                        .Multiselect = False,
                        .FileName = ""
                    }
                If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
                    Select Case True
                        Case _sender Is FrmHaupt.dgvMessauftragListen
                            ' The chosen sequence is read so its picture can be shown in the row.
                            ' If the file has no lines, the row is left unchanged.
                            curZeile = OpenFileDialog1.FileName: Dim _textLesen As String() = GetFileContent(thisMethod, OpenFileDialog1.FileName)
                            If _textLesen.Count > 0 Then
                                With _sender
                                    .SuspendLayout()

                                    If insertRow Then
                                        InsertDgvRow(_sender, row)
                                    End If
                                    ' Keeps in dateityp the path from the last pic line that
                                    ' names an existing file.
                                    For Each elem As String In _textLesen
                                        Dim _split = elem.Split(";"c)
                                        If _split(0).Equals("pic", StringComparison.InvariantCultureIgnoreCase) Then
                                            If Not String.IsNullOrEmpty(_split(1)) AndAlso IO.File.Exists(_split(1)) Then
                                                dateityp = _split(1)
                                            End If
                                        End If
                                    Next

                                    'Zeile erzeugen
                                    If row + 1 = .RowCount Then .RowCount += 1
                                    ' row + 1 equal to RowCount means the trailing row was chosen,
                                    ' so the grid was grown to keep a trailing row. The directory
                                    ' is stored with a trailing backslash.
                                    .Item("Liste_Liste", row).Value = System.IO.Path.GetFileName(OpenFileDialog1.FileName)
                                    .Item("Pfad_Liste", row).Value = System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName) & "\"
                                    .Item("Grafik_Liste", row).Value = Image.FromFile(APPAdresse & "Start.jpg".ToString)
                                    ' FarbeFrei marks the row as not locked; saving writes it as
                                    ' 0.
                                    .Rows(row).DefaultCellStyle.ForeColor = APPSetting.FarbeFrei

                                    ' Start.jpg, set just above, is replaced: the cell is cleared
                                    ' and then gets the sequence's picture scaled to 200 pixels
                                    ' wide, if one was found.
                                    Dim zeichnung As DataGridViewImageCell = DirectCast(_sender.Item("Grafik_Liste", row), DataGridViewImageCell)
                                    zeichnung.Value = Nothing
                                    If IO.File.Exists(dateityp) Then
                                        Dim infoPic As New IO.FileInfo(dateityp)
                                        Dim _Groesse = CStr(infoPic.Length \ 1024)
                                        zeichnung.Value = PicResizeByWidth(dateityp, 200)
                                        .Item("BildPfad_Liste", row).Value = dateityp
                                    Else
                                        .Item("BildPfad_Liste", row).Value = ""
                                    End If

                                    _sender.ResumeLayout()
                                    ' The folder of the chosen file becomes the next dialog's
                                    ' start directory.
                                    Listenpfad = System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName) & "\"
                                End With
                            End If
                        Case _sender Is FrmHaupt.dgvMessauftragListenPalettenlauf
                            If insertRow Then
                                InsertDgvRow(_sender, row)
                            End If

                            'Zeile erzeugen
                            With _sender
                                ' In the pallet grid the file name goes to Programm_Liste, and the
                                ' row never gets a picture path.
                                If row + 1 = .RowCount Then .RowCount += 1
                                .Item("Programm_Liste", row).Value = System.IO.Path.GetFileName(OpenFileDialog1.FileName)
                                .Item("Pfad_Liste", row).Value = System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName) & "\"
                                .Item("Grafik_Liste", row).Value = Image.FromFile(APPAdresse & "Start.jpg")
                                .Item("BildPfad_Liste", row).Value = ""
                                .Rows(row).DefaultCellStyle.ForeColor = APPSetting.FarbeFrei
                            End With

                            _sender.ResumeLayout()

                            PfadPPStarten = System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName) & "\"
                    End Select

                    ' Runs after every confirmed choice, including a sequence file without lines.
                    ResetLoadedList(_sender)
                End If
            End Using
        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the picture of a row in either list grid from an image the user picks. A row without a
    ''' name only gets an info message.
    ''' </summary>
    Private Sub BildEinrichten(sender As Object, row%)
        Try
            'Hier wird das dgv ermittelt und auch festgestellt, ob es sich um die Pallette = "dgvMessauftragListen" oder den Palettenlauf = "dgvMessauftragListenPalettenlauf" handelt:
            Dim _sender = TryCast(sender, DataGridView)
            If _sender IsNot Nothing Then
                'Damit später klar ist in welcher Spalte des dgv wir den Header übernehmen sollen, definieren wir dazu hier erst einmal die Varsubiable 'Spalte', welche dann von 2 möglichen Inhalten immer einen erhält. Entweder den Header der Spalte "Liste_Liste" falls es die Pallette ist, oder den Header der Spalte "Programm_Liste" falls es sich um den Palettenlauf handelt.
                Dim Spalte$ = Nothing
                Select Case True
                    Case _sender Is FrmHaupt.dgvMessauftragListen
                        Spalte = "Liste_Liste"
                    Case _sender Is FrmHaupt.dgvMessauftragListenPalettenlauf
                        Spalte = "Programm_Liste"
                End Select
                If Spalte IsNot Nothing Then
                    'Hier prüfen wir ob eine Zelle gefüllt ist. Das ist in dgvMessauftragListen die Spalte "Liste_Liste" und beim Palettenlauf "Programm_Liste":
                    If Not String.IsNullOrEmpty(_sender.Rows(row).Cells(Spalte).FormattedValue) Then
                        'Pfad und Dateiname der zu lesenden Zeichnung festlegen:
                        Dim dirResult As DlgResult = LoadImageByOFD()
                        ' On confirmation, the image is scaled to 200 pixels wide for the cell,
                        ' its full path goes to BildPfad_Liste, and its folder becomes
                        ' PfadBildEinzelllauf.
                        If dirResult.Result = DialogResult.OK Then
                            curZeile = dirResult.File
                            Dim zeichnung As DataGridViewImageCell = DirectCast(_sender.Item("Grafik_Liste", row), DataGridViewImageCell)
                            Dim infoPic = New IO.FileInfo(curZeile)
                            Dim _Groesse = CStr(infoPic.Length \ 1024)
                            zeichnung.Value = PicResizeByWidth(dirResult.File, 200)
                            With _sender
                                .Columns("BildPfad_Liste").HeaderText = "BildPfad"
                                ' Hiermit setzten wir den Zellenwert in Spalte Bildpfad, welcher dann auch die Bilddatei referenziert wird in der Checkin und OrderOfInspection XML Datei speichern:
                                .Rows(row).Cells("BildPfad_Liste").Value = dirResult.File

                                PfadBildEinzelllauf = System.IO.Path.GetDirectoryName(dirResult.File) & "\"
                            End With

                            ' ResetLoadedList runs only when a picture was actually set.
                            ResetLoadedList(_sender)
                        End If
                    Else
                        InfoNochKeineListeEingerichtet()
                    End If
                End If
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Saves the list grid to a .SIM file the user chooses. Each row with a list name becomes one
    ''' line: name;path;barcode;picture path;lock flag. The flag is 0 for a FarbeFrei or black
    ''' foreground and 1 for any other. Example: L1.QMA;C:\L\;BC1;C:\B\p.jpg;0. Nothing is written
    ''' when no row qualifies, yet Listenpfad always moves to the chosen folder.
    ''' </summary>
    Public Sub ListenListeSpeichernMehrfachlauf()
        Dim thisMethod = (New Diagnostics.StackTrace).GetFrame(0).GetMethod.Name
        Dim pos As Integer
        Try
            Using sfd = New SaveFileDialog With
                {
                    .Filter = Lng.SpeichernLadenMenu(2) & " (*.SIM)|*.SIM||",
                    .InitialDirectory = Listenpfad,
                    .RestoreDirectory = True,
                    .FileName = ""
                }
                If sfd.ShowDialog() = DialogResult.OK Then

                    With FrmHaupt.dgvMessauftragListen
                        ' More than one row means at least one row besides the trailing row.
                        If .RowCount > 1 Then

                            Dim _LinesToSave As New List(Of String)
                            For Each row As DataGridViewRow In .Rows
                                If Not row.IsNewRow Then
                                    Select Case row.DefaultCellStyle.ForeColor
                                        Case APPSetting.FarbeFrei, Color.Black
                                            pos = 0
                                        Case Else
                                            pos = 1
                                    End Select
                                    If Not String.IsNullOrEmpty(row.Cells("Liste_Liste").FormattedValue) Then _
                                        _LinesToSave.Add(String.Join(New String({";"c}), row.Cells("Liste_Liste").FormattedValue, row.Cells("Pfad_Liste").FormattedValue, row.Cells("Barcode_Liste").FormattedValue, row.Cells("BildPfad_Liste").FormattedValue, pos))
                                End If
                            Next

                            If _LinesToSave.Count > 0 Then
                                WriteFileContent(thisMethod, sfd.FileName, _LinesToSave)
                                ' The saved file is recorded as the loaded list.
                                APPSetting.GeladeneListe.Mehrfachlauf.Liste = sfd.FileName
                                FrmHaupt.SchowTitle()
                            End If
                        End If
                    End With

                    Listenpfad = System.IO.Path.GetDirectoryName(sfd.FileName) & "\"
                End If
            End Using
        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Reloads the list grid from ListenListe.ini in the all-users settings folder, the file
    ''' SchaltflaecheListenListeSpeichern writes. Fields are name;path;barcode;picture path;flag.
    ''' Only a line with exactly five fields sets the barcode and lock state, with flag 1 giving
    ''' FarbeGesperrt; shorter lines count as unlocked. An empty file leaves the grid as it was.
    ''' </summary>
    Public Sub SchaltflaecheListenListeLaden()
        Dim thisMethod = (New Diagnostics.StackTrace).GetFrame(0).GetMethod.Name
        Dim Z%
        Try
            Dim Listeliste$ = IO.Path.Combine(APPSetting.FolderAlleUserEinstellungen, "ListenListe.ini")
            With FrmHaupt.dgvMessauftragListen
                ' Column width and first-row height are set before reading, whether or not the
                ' file has lines.
                .Columns("Grafik_Liste").Width = PictureSize.Mehrfachlauf.Breite
                .Rows(0).Height = PictureSize.Mehrfachlauf.Hoehe

                Dim _textLesen As String() = GetFileContent(thisMethod, Listeliste)
                If _textLesen.Length > 0 Then
                    .SuspendLayout()
                    .RowCount = 1
                    For Each elem As String In _textLesen
                        Dim _split = elem.Split(";"c)
                        .RowCount += 1
                        ' Z counts loaded lines, so Z - 1 is the row just added, the former
                        ' trailing row.
                        Z = Z + 1
                        .Item("Liste_Liste", Z - 1).Value = _split(0)
                        .Item("Pfad_Liste", Z - 1).Value = _split(1)
                        .Item("BildPfad_Liste", Z - 1).Value = _split(3)
                        If _split.Length = 5 Then
                            .Item("Barcode_Liste", Z - 1).Value = _split(2)
                            ' Round trip: saving writes 1 for any foreground other than FarbeFrei
                            ' or black, and loading maps 1 to FarbeGesperrt.
                            TextFarbe = IIf(_split(4) = 1, APPSetting.FarbeGesperrt, APPSetting.FarbeFrei)
                        Else
                            TextFarbe = APPSetting.FarbeFrei
                        End If

                        .Rows(Z - 1).DefaultCellStyle.ForeColor = TextFarbe
                        ' Rows whose picture file is missing get Start.jpg instead.
                        If System.IO.File.Exists(_split(3)) Then
                            DirectCast(.Item("Grafik_Liste", Z - 1), DataGridViewImageCell).Value = PicResizeByWidth(_split(3), 200)
                            .Item("BildPfad_Liste", Z - 1).Value = _split(3)
                        Else
                            .Item("Grafik_Liste", Z - 1).Value = Image.FromFile(APPAdresse & "Start.jpg")
                        End If
                    Next
                    .ResumeLayout()
                End If
            End With
        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the list grid to ListenListe.ini in the same line format as the .SIM export. It skips
    ''' the trailing row and rows without a list name. The file is written even when no row
    ''' qualifies, with an empty line list.
    ''' </summary>
    Public Sub SchaltflaecheListenListeSpeichern()
        Dim thisMethod = (New Diagnostics.StackTrace).GetFrame(0).GetMethod.Name
        Dim pos As Integer
        Try
            With FrmHaupt.dgvMessauftragListen
                Dim _LinesToSave As New List(Of String)
                If .RowCount > 0 Then
                    For Each row As DataGridViewRow In .Rows
                        If Not row.IsNewRow AndAlso Not String.IsNullOrEmpty(row.Cells("Liste_Liste").FormattedValue) Then
                            If row.DefaultCellStyle.ForeColor = Color.FromArgb(0, 0, 0, 0) Then Debugger.Break()
                            Select Case row.DefaultCellStyle.ForeColor
                                Case APPSetting.FarbeFrei, Color.Black
                                    pos = 0
                                Case Else
                                    pos = 1
                            End Select
                            _LinesToSave.Add(String.Join(New String({";"c}), row.Cells("Liste_Liste").FormattedValue, row.Cells("Pfad_Liste").FormattedValue, row.Cells("Barcode_Liste").FormattedValue, row.Cells("BildPfad_Liste").FormattedValue, pos))
                        End If
                    Next
                End If
                Dim Listeliste$ = IO.Path.Combine(APPSetting.FolderAlleUserEinstellungen, "ListenListe.ini")
                WriteFileContent(thisMethod, Listeliste, _LinesToSave)
            End With
        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try
    End Sub

End Module
