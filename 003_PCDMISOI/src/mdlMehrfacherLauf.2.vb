' Builds and maintains the two grids on the main form for a multi-run measurement job.
' dgvMessauftragMehrfachlauf holds the program rows: number, program file name, and directory with
' a trailing backslash. Rows come from a multi-select file dialog, a folder scan, a QMA job file
' or a PLF import. A row's fore color doubles as its switch: FarbeNichtMessen excludes it, and
' LaufStatusFarbeEinschalten, AktuellesProgrammLesen and MessauftragEintragFormatieren all test
' for it. dgvMessauftragListen holds list rows that are saved and loaded as semicolon-separated
' lines. Both grids keep a trailing new row, so the last data row is RowCount - 2, and module
' fields such as curZeile are scratch state that each routine overwrites.
Imports System.IO

Friend Module mdlMehrfacherLauf
    Private Z As Integer
    ''' <summary>
    ''' Number of backslash-separated segments in the path last split into arrGesplittet.
    ''' </summary>
    Private iLaenge As Integer
    ''' <summary>
    ''' Scratch path shared by several routines; each one overwrites it, so its value never carries
    ''' meaning from one call to the next.
    ''' </summary>
    Private curZeile As String
    ''' <summary>
    ''' File name part of the path being added, i.e. the last backslash segment.
    ''' </summary>
    Private SPP As String
    ''' <summary>
    ''' Directory part of the path being added, i.e. the path minus SPP, ending in a backslash.
    ''' </summary>
    Private SAD As String
    Private arrGesplittet As Array
    ''' <summary>
    ''' Row text color chosen per line while loading the list file in SchaltflaecheListenListeLaden.
    ''' </summary>
    Private TextFarbe As Color


    ''' <summary>
    ''' Names the six list-grid columns by position, so the rest of the module can address them by
    ''' name; this must run before any of that code. It also gives the first row the Start.jpg
    ''' placeholder scaled to width 200. Any failure, such as too few columns, is only logged.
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

                .Columns("Nummer_Liste").Resizable = DataGridViewTriState.False
                .Columns("Nummer_Liste").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                .Columns("Grafik_Liste").Resizable = DataGridViewTriState.True
                .Columns("Grafik_Liste").DefaultCellStyle.NullValue = Nothing
                .Columns("Liste_Liste").Resizable = DataGridViewTriState.False
                .Columns("Pfad_Liste").Resizable = DataGridViewTriState.False
                .Columns("Pfad_Liste").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                .Columns("BildPfad_Liste").Resizable = DataGridViewTriState.False
                .Columns("Barcode_Liste").Resizable = DataGridViewTriState.False


                ' DirectCast throws if column 1 is not an image column; the catch then logs it and
                ' the remaining formatting steps are skipped.
                Dim cell As DataGridViewImageCell = DirectCast(.Item("Grafik_Liste", 0), DataGridViewImageCell)
                cell.Value = mdlFunktionenBerechnungen.PicResizeByWidth(APPAdresse & "Start.jpg", 200)

                .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
                ' Same row height that SchaltflaecheListenListeLaden applies, so the scaled
                ' picture fits.
                .Rows(0).Height = PictureSize.Mehrfachlauf.Hoehe
                .AllowUserToDeleteRows = False
            End With
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Names the six program-grid columns by position, including the check column ColCheck;
    ''' AblaufDateiOeffnen and the other loaders rely on these names.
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

                .Columns("Nummer_Mehrfach").Resizable = DataGridViewTriState.False
                .Columns("Nummer_Mehrfach").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                .Columns("Programm_Mehrfach").Resizable = DataGridViewTriState.False
                .Columns("Pfad_Mehrfach").Resizable = DataGridViewTriState.False
                .Columns("Pfad_Mehrfach").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                .Columns("Kommentar_Mehrfach").Resizable = DataGridViewTriState.False
                .Columns("Freigabe_Mehrfach").Resizable = DataGridViewTriState.False
                .Columns("ColCheck").Resizable = DataGridViewTriState.False
                .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
            End With
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Adds the selected PRG files as program rows. Returns True whenever the dialog is confirmed
    ''' and False on cancel or on a logged exception. The first selected file is held back and
    ''' appended after all the others. For example, FileNames A, B, C become rows B, C, A, and only
    ''' that last row gets the FarbeMessen fore color here.
    ''' </summary>
    Public Function PPHinzufuegen() As Boolean
        Try
            Dim OFD As New OpenFileDialog With {
                .Filter = Lng.SpeichernLadenMenu(3) & "  (*.PRG)|*.PRG|" & Lng.SpeichernLadenMenu(9) & "|*.*",
                .FileName = "",
                .InitialDirectory = PfadPPStarten,
                .Multiselect = True
            }

            Dim gewaehlteProgramme As Array
            Dim AnzGew As Integer

            If OFD.ShowDialog = Windows.Forms.DialogResult.OK Then
                gewaehlteProgramme = OFD.FileNames
                AnzGew = gewaehlteProgramme.Length

                Dim SPPerster As String = ""
                Dim SADerster As String = ""

                With FrmHaupt.dgvMessauftragMehrfachlauf

                    For i As Integer = 0 To AnzGew - 1
                        curZeile = gewaehlteProgramme(i)
                        ' Example: "C:\P\a.PRG" splits into C:, P, a.PRG, so SPP becomes "a.PRG"
                        ' and SAD becomes "C:\P\".
                        arrGesplittet = Strings.Split(curZeile, "\")
                        iLaenge = arrGesplittet.Length

                        If curZeile <> "" Then
                            FrmHaupt.but_MessungStarten.Enabled = True
                            SPP = arrGesplittet(iLaenge - 1)
                            SAD = Microsoft.VisualBasic.Left(curZeile, Len(curZeile) - Len(SPP))

                            ' Row count before growing; once the grid has grown by one, row Z - 1
                            ' is the row being filled and the new row stays last.
                            Z = .RowCount

                            ' The first file is only remembered here; it is written after the
                            ' loop.
                            If i = 0 Then
                                SPPerster = SPP
                                SADerster = SAD
                            Else
                                .RowCount += 1
                                ' A count of 2 after growing means this is the first data row, so
                                ' it is numbered 1. Otherwise it takes the previous number plus
                                ' one. Example: rows 1 and 2 plus the new row give Z = 3, and row
                                ' 2 gets 3.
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

                    ' curZeile still holds the last selected path from the loop, so this block
                    ' runs whenever the dialog returned at least one file name.
                    If curZeile <> "" Then
                        ' SPP and SAD are restored to the first selection, which becomes the final
                        ' row.
                        SPP = SPPerster
                        SAD = SADerster
                        Z = .RowCount
                        .RowCount += 1
                        If .RowCount = 2 Then
                            .Rows(Z - 1).Cells("Nummer_Mehrfach").Value = 1
                        Else
                            .Rows(Z - 1).Cells("Nummer_Mehrfach").Value = .Rows(Z - 2).Cells("Nummer_Mehrfach").Value + 1
                        End If

                        .Rows(Z - 1).Cells("Programm_Mehrfach").Value = SPP
                        .Rows(Z - 1).Cells("Pfad_Mehrfach").Value = SAD
                        .Rows(Z - 1).DefaultCellStyle.ForeColor = APPSetting.FarbeMessen

                        ' The next dialog opens in the directory of the last selected file,
                        ' including its trailing backslash.
                        Dim s() As String = Split(curZeile, "\")
                        PfadPPStarten = Left(curZeile, Len(curZeile) - Len(s(s.Length - 1)))

                        ' The grid no longer matches a saved job file, so the loaded job name is
                        ' cleared before the title is refreshed.
                        APPSetting.GeladeneListe.Mehrfachlauf.Messauftrag = Nothing
                        FrmHaupt.SchowTitle()
                        FrmHaupt.PPAuswahl.Enabled = True
                        ' Scrolls to the end so the trailing rows are visible.
                        .FirstDisplayedScrollingRowIndex = .RowCount - 1
                    End If
                End With
                Return True
            End If
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Reuses the form's shared dialog for QMA job files. The dialog result is not checked: on
    ''' cancel FileName stays "" and File.Exists("") is False, so AblaufDateiOeffnen does nothing.
    ''' </summary>
    Public Sub DefiniertenAblaufOeffnen()
        Try
            Dim OFD As OpenFileDialog = FrmHaupt.MessauftragEinrichten
            OFD.InitialDirectory = Listenpfad
            OFD.Filter = Lng.SpeichernLadenMenu(1) & " (*.QMA)|*.QMA|" & Lng.SpeichernLadenMenu(9) & "|*.*"
            OFD.FileName = ""
            OFD.Multiselect = False

            OFD.ShowDialog()
            curZeile = OFD.FileName

            AblaufDateiOeffnen(curZeile)
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the program grid with the contents of a QMA job file. A line "pic;path" sets the
    ''' group picture. Every other line is number;program;path;flag, optionally followed by a
    ''' comment or True/False and then a check value. The grid is cleared only when the file exists.
    ''' Numbers are taken from the file and not recomputed.
    ''' </summary>
    Public Sub AblaufDateiOeffnen(ByVal curZeile As String)
        ' Name of this method, taken from the current stack frame, passed along to GetFileContent.
        Dim curMethod = (New StackTrace()).GetFrame(0).GetMethod().Name
        Try
            If File.Exists(curZeile) Then
                GridEmpty()
                FrmHaupt.but_MessungStarten.Enabled = True

                Dim fileContent() As String = GetFileContent(curMethod, curZeile)
                ' An empty file leaves the grid cleared and records no job name.
                If fileContent.Length > 0 Then

                    With FrmHaupt.dgvMessauftragMehrfachlauf
                        .SuspendLayout()
                        For Each curContent In fileContent
                            Dim splittedLine As String() = curContent.Split(";")
                            ' "pic" is matched case-insensitively. A pic line without a second
                            ' field makes splittedLine(1) throw, and the catch ends the load.
                            If splittedLine(0).Equals("pic", StringComparison.InvariantCultureIgnoreCase) Then
                                ' The picture is only shown when the named file exists; otherwise
                                ' the line is ignored.
                                If Not String.IsNullOrEmpty(splittedLine(1)) AndAlso File.Exists(splittedLine(1)) Then
                                    BildGruppe = splittedLine(1)
                                    FrmHaupt.Pic_Gruppe.Image = GetImageFromFile(BildGruppe)
                                End If
                            Else
                                ' After growing, RowCount - 2 is the row just added, because the
                                ' new row stays last.
                                .RowCount += 1
                                .Item("Nummer_Mehrfach", .RowCount - 2).Value = splittedLine.GetValue(0)
                                .Item("Programm_Mehrfach", .RowCount - 2).Value = splittedLine.GetValue(1)
                                .Item("Pfad_Mehrfach", .RowCount - 2).Value = splittedLine.GetValue(2)
                                ' A flag of exactly 1 marks the row for measuring; any other
                                ' number gives FarbeNichtMessen. A non-numeric flag makes CDbl
                                ' throw, which stops reading the rest of the file.
                                If CDbl(splittedLine.GetValue(3)) = 1 Then
                                    .Rows(.RowCount - 2).DefaultCellStyle.ForeColor = APPSetting.FarbeMessen
                                Else
                                    .Rows(.RowCount - 2).DefaultCellStyle.ForeColor = APPSetting.FarbeNichtMessen
                                End If
                                If splittedLine.Length > 4 Then
                                    ' The fifth field is a check value only when it is exactly
                                    ' "True" or "False". Any other non-numeric text is taken as
                                    ' the comment, and a number is ignored.
                                    If splittedLine.GetValue(4).Equals("True") Or splittedLine.GetValue(4).Equals("False") Then
                                        .Rows(.RowCount - 2).Cells("ColCheck").Value = mdlFunktionenBerechnungen.StringToBoolean(splittedLine.GetValue(4))
                                    Else
                                        If Not IsNumeric(splittedLine.GetValue(4)) Then
                                            .Rows(.RowCount - 2).Cells("Kommentar_Mehrfach").Value = splittedLine.GetValue(4)
                                        End If
                                    End If
                                    ' A sixth field, when present, sets the check column, even if
                                    ' the fifth field was a comment.
                                    If splittedLine.Length > 5 Then
                                        .Rows(.RowCount - 2).Cells("ColCheck").Value = mdlFunktionenBerechnungen.StringToBoolean(splittedLine.GetValue(5))
                                    End If
                                End If
                            End If
                        Next
                        .ResumeLayout()
                    End With

                    ' Recorded only after all lines were read without an exception.
                    APPSetting.GeladeneListe.Mehrfachlauf.Messauftrag = curZeile
                    FrmHaupt.SchowTitle()
                End If
            End If
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Shrinks the program grid to just its new row and disables the start button. It also clears
    ''' the group picture and BildGruppe. Callers that fill the grid afterwards enable the button
    ''' again themselves.
    ''' </summary>
    Public Sub GridEmpty()
        Try
            With FrmHaupt
                .dgvMessauftragMehrfachlauf.RowCount = 1
                .but_MessungStarten.Enabled = False
                .Pic_Gruppe.Image = Nothing
                BildGruppe = ""
                .SchowTitle()
            End With
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the program grid with every PRG file in the chosen folder. Subfolders are not
    ''' searched, the extension is compared without regard to case, and rows follow the order
    ''' GetFiles returns without sorting. If no PRG file is found, the user is told and the start
    ''' button stays disabled.
    ''' </summary>
    Public Sub ProgrammeAusOrdnerLaden()
        Try
            Dim Pos As Integer
            Dim curProgramm As String
            Dim curPfad As String
            Dim OFD As New Engine.OpenFolderDialog()

            With FrmHaupt.dgvMessauftragMehrfachlauf

                If OFD.ShowDialog = Windows.Forms.DialogResult.OK Then
                    GridEmpty()
                    Dim info As New DirectoryInfo(OFD.SelectedPath)

                    For Each fInfo As FileInfo In info.GetFiles()
                        If fInfo.Extension.Equals(".PRG", StringComparison.OrdinalIgnoreCase) Then
                            curZeile = fInfo.FullName
                            ' InStrRev gives the 1-based position of the last backslash. Example:
                            ' "D:\Progs\x.prg" gives Pos = 9, curProgramm "x.prg" and curPfad
                            ' "D:\Progs\".
                            Pos = InStrRev(curZeile, "\")
                            curProgramm = Strings.Right(curZeile, Len(curZeile) - Pos)
                            curPfad = Strings.Left(curZeile, Pos)

                            .RowCount += 1
                            ' The grid was emptied first, so RowCount - 1 after growing is the
                            ' 1-based row number; the first file gets 1.
                            .Rows(.RowCount - 2).Cells("Nummer_Mehrfach").Value = .RowCount - 1
                            .Rows(.RowCount - 2).Cells("Programm_Mehrfach").Value = curProgramm
                            .Rows(.RowCount - 2).Cells("Pfad_Mehrfach").Value = curPfad
                        End If
                    Next

                    ' A count of 1 means only the new row is left, so no PRG file was found.
                    If .RowCount = 1 Then
                        MdlMessages.InfoKeineProgrammeImVerzeichnis()
                        FrmHaupt.but_MessungStarten.Enabled = False
                    Else
                        FrmHaupt.but_MessungStarten.Enabled = True
                    End If

                    APPSetting.GeladeneListe.Mehrfachlauf.Messauftrag = Nothing
                    FrmHaupt.SchowTitle()
                End If
            End With
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Cell event handler for the program grid. A click in the release column toggles the row
    ''' between FarbeMessen and FarbeNichtMessen. Any other color also counts as not excluded and
    ''' becomes FarbeNichtMessen. ReadOnly is set on the whole grid and stays until the next event:
    ''' editable for the comment and check columns, read-only elsewhere and on rows without a
    ''' program. Exceptions are swallowed without logging.
    ''' </summary>
    Public Sub MessauftragEintragFormatieren(sender As Object, e As DataGridViewCellEventArgs)
        Try
            With TryCast(sender, DataGridView)
                If Not .Rows(e.RowIndex).Cells("Programm_Mehrfach").Value = "" Then
                    Select Case .Columns.Item(e.ColumnIndex).Name
                        Case "Freigabe_Mehrfach"
                            Dim currentForeColor As Color = .Rows(e.RowIndex).DefaultCellStyle.ForeColor
                            If currentForeColor = APPSetting.FarbeNichtMessen Then
                                .Rows(e.RowIndex).DefaultCellStyle.ForeColor = APPSetting.FarbeMessen
                            Else
                                .Rows(e.RowIndex).DefaultCellStyle.ForeColor = APPSetting.FarbeNichtMessen
                            End If
                        Case "Kommentar_Mehrfach", "ColCheck"
                            ' Editing is allowed only while the current cell is in one of these
                            ' two columns; the next event in another column sets the grid back to
                            ' read-only.
                            .ReadOnly = False
                        Case Else
                            .ReadOnly = True
                    End Select
                Else
                    .ReadOnly = True
                End If
            End With
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Writes 1..n into the number column for every data row, skipping the trailing new row. For
    ''' example, after a deletion the rows 1, 3, 4 become 1, 2, 3.
    ''' </summary>
    Public Sub GridNummerieren()
        Try
            With FrmHaupt.dgvMessauftragMehrfachlauf

                For i As Integer = 0 To .RowCount - 2
                    .Rows(i).Cells("Nummer_Mehrfach").Value = i + 1
                Next

            End With
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Colors the program grid to show run progress. AktuellerLauf is the 0-based index of the
    ''' current row. When MessauftragLaeuft is 1, the previous row gets its result color and the
    ''' current row gets FarbeInMessung. When it is 0, every row is reset for an offline test. Rows
    ''' whose fore color is FarbeNichtMessen keep it in both cases, which keeps them excluded.
    ''' </summary>
    Public Sub LaufStatusFarbeEinschalten()
        Try
            With FrmHaupt.dgvMessauftragMehrfachlauf
                .SuspendLayout()

                If AktuellerLauf = 0 Then
                    ' At the start of a run, the grid-wide default background is reset to the same
                    ' RGB value the offline branch uses per row.
                    .DefaultCellStyle.BackColor = Color.FromArgb(31, 56, 63)
                End If

                Select Case MessauftragLaeuft
                    Case 1
                        'Messlauf:
                        If AktuellerLauf > 0 Then
                            ' The row just finished is only repainted when it was not excluded.
                            If Not .Rows.Item(AktuellerLauf - 1).DefaultCellStyle.ForeColor = APPSetting.FarbeNichtMessen Then
                                ' Without a warning limit, the result is two-state: any
                                ' out-of-tolerance feature gives NIO, otherwise IO. With a limit
                                ' set, APPSetting.Result chooses among IO, within-limit and
                                ' out-of-tolerance colors.
                                If String.IsNullOrEmpty(APPSetting.WarnGrenze) Then
                                    Select Case AnzahlDerOOTMerkmale > 0
                                        'NIO
                                        Case True
                                            .Rows.Item(AktuellerLauf - 1).DefaultCellStyle.BackColor = APPSetting.FarbeGemessen_NIO
                                        Case False
                                            'IO
                                            .Rows.Item(AktuellerLauf - 1).DefaultCellStyle.BackColor = APPSetting.FarbeGemessen_IO
                                    End Select
                                Else
                                    Select Case APPSetting.Result
                                        Case Result.IO
                                            .Rows.Item(AktuellerLauf - 1).DefaultCellStyle.BackColor = APPSetting.FarbeGemessen_IO
                                        Case Result.WITHINLIMIT
                                            .Rows.Item(AktuellerLauf - 1).DefaultCellStyle.BackColor = APPSetting.FarbeGemessen_Crit
                                        Case Result.OUTTOLERANCE
                                            .Rows.Item(AktuellerLauf - 1).DefaultCellStyle.BackColor = APPSetting.FarbeGemessen_NIO
                                    End Select
                                End If

                                ' The text color is derived from the new background by AdjustColor
                                ' rather than from the row's enable color.
                                .Rows.Item(AktuellerLauf - 1).DefaultCellStyle.ForeColor = AdjustColor(.Rows.Item(AktuellerLauf - 1).DefaultCellStyle.BackColor)
                            End If
                        End If
                        If AktuellerLauf > -1 Then
                            ' Holds when AktuellerLauf <= RowCount - 2, i.e. the index is a data
                            ' row and not the new row. Example: with three data rows RowCount is
                            ' 4, so indices 0 to 2 are highlighted, and 3 only finishes row 2
                            ' above.
                            If Not .RowCount - 2 < AktuellerLauf Then
                                If Not .Rows.Item(AktuellerLauf).DefaultCellStyle.ForeColor = APPSetting.FarbeNichtMessen Then
                                    .Rows.Item(AktuellerLauf).DefaultCellStyle.BackColor = APPSetting.FarbeInMessung
                                    .Rows.Item(AktuellerLauf).DefaultCellStyle.ForeColor = AdjustColor(.Rows.Item(AktuellerLauf).DefaultCellStyle.BackColor)
                                End If
                            End If
                        End If
                    Case 0
                        ' Nur ein Offline-Test
                        For i As Integer = 0 To .RowCount - 2
                            .Rows(i).DefaultCellStyle.BackColor = Color.FromArgb(31, 56, 63)
                            .FirstDisplayedScrollingRowIndex = 0
                            If .Rows(i).DefaultCellStyle.ForeColor = APPSetting.FarbeNichtMessen Then
                                Continue For
                            Else
                                .Rows(i).DefaultCellStyle.ForeColor = APPSetting.FarbeFrei
                            End If
                        Next
                End Select

                .ResumeLayout()
            End With

        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the program grid with the paths listed in a PLF file, one full path per non-empty
    ''' line. Rows are numbered from 1 and split into name and directory the same way as in
    ''' PPHinzufuegen. They get no fore color here, so the FarbeNichtMessen checks elsewhere treat
    ''' them as to be measured.
    ''' </summary>
    Public Sub MessauftragImportieren()
        Try
            Dim OFD As OpenFileDialog = FrmHaupt.MessauftragEinrichten
            OFD.InitialDirectory = PfadImportGUIMehrlauf
            OFD.Filter = Lng.SpeichernLadenMenu(1) & " (*.PLF)|*.plf|" & Lng.SpeichernLadenMenu(9) & "|*.*"
            OFD.FileName = ""
            OFD.Multiselect = False

            OFD.ShowDialog()
            curZeile = OFD.FileName

            If curZeile <> "" Then

                Dim s() As String = Split(curZeile, "\")
                ' Remembers the PLF file's directory for the next import dialog.
                PfadImportGUIMehrlauf = Left(curZeile, Len(curZeile) - Len(s(s.Length - 1)))

                GridEmpty()
                FrmHaupt.but_MessungStarten.Enabled = True
                APPSetting.GeladeneListe.Mehrfachlauf.Messauftrag = Nothing
                FrmHaupt.SchowTitle()

                Dim Zaehler As Integer
                ' Local iLaenge hides the module field of the same name inside this method.
                Dim iLaenge As Integer
                ' FreeFile supplies an unused file number for the FileOpen, LineInput, EOF and
                ' FileClose calls that follow.
                Dim FileNr As Integer = FreeFile()

                FileOpen(FileNr, curZeile, OpenMode.Input)
                Do Until EOF(FileNr)
                    curZeile = LineInput(FileNr)
                    If curZeile <> "" Then
                        Zaehler += 1
                        arrGesplittet = Split(curZeile, "\")
                        iLaenge = arrGesplittet.Length
                        With FrmHaupt.dgvMessauftragMehrfachlauf
                            .RowCount += 1
                            ' Because GridEmpty left only the new row, Zaehler - 1 is the row
                            ' added by this iteration; blank lines do not advance Zaehler.
                            FrmHaupt.dgvMessauftragMehrfachlauf.Rows(Zaehler - 1).Cells("Nummer_Mehrfach").Value = Zaehler
                            FrmHaupt.dgvMessauftragMehrfachlauf.Rows(Zaehler - 1).Cells("Programm_Mehrfach").Value = arrGesplittet(iLaenge - 1)
                            FrmHaupt.dgvMessauftragMehrfachlauf.Rows(Zaehler - 1).Cells("Pfad_Mehrfach").Value = Microsoft.VisualBasic.Left(curZeile, Len(curZeile) - Len(arrGesplittet(iLaenge - 1)))
                        End With
                    End If
                Loop
                FileClose(FileNr)
            End If

        Catch ex1 As UnauthorizedAccessException
            ' An owner form set to TopMost is created so the access error message is shown in
            ' front of other windows.
            Dim TMPForm As New Form()
            TMPForm.TopMost = True
            MessageBox.Show(TMPForm, ex1.Message, FullVersion, MessageBoxButtons.OK, MessageBoxIcon.Error)

        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Prepares the row at AktuellerLauf for execution. Its directory already ends in a backslash,
    ''' so appending the file name gives the full path, e.g. "C:\P\" &amp; "a.PRG". WirdGemessen is
    ''' False only for rows colored FarbeNichtMessen. AktuellerLauf must be a valid data row index,
    ''' otherwise the exception is logged and nothing is set.
    ''' </summary>
    Public Sub AktuellesProgrammLesen()
        Try
            With FrmHaupt.dgvMessauftragMehrfachlauf
                ProgrammVerzeichnis = .Rows(AktuellerLauf).Cells("Pfad_Mehrfach").Value & .Rows(AktuellerLauf).Cells("Programm_Mehrfach").Value
                APPSetting.ProgrammQuelle = ProgrammVerzeichnis

                If .Rows.Item(AktuellerLauf).DefaultCellStyle.ForeColor = APPSetting.FarbeNichtMessen Then
                    APPSetting.WirdGemessen = False
                Else
                    APPSetting.WirdGemessen = True
                End If
            End With
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Walks the commands of PCD.Part through 1-based indexes. For flow-control commands whose
    ''' left-hand side is CURRUN or CURCOMMENT, it passes a new value to DoIt. Each name is handled
    ''' at most once, and the loop stops as soon as both are done.
    ''' </summary>
    Public Sub VariableInsProgrammSchreiben()
        Try
            Dim Bezeichnung As String = ""
            Dim Wert As String = ""
            ' The flags start as the negated settings, so a variable whose update is switched off
            ' counts as already done and is never written.
            Dim ReadNow As Boolean = Not APPSetting.VariableCurRunImPPAktuallisieren()
            Dim ReadNowCMT As Boolean = Not APPSetting.KommentarVariableAktuallisieren()

            With PCD
                .Cmds = .Part.Commands

                For i As Integer = 1 To .Cmds.Count
                    .Cmd = .Cmds.Item(i)

                    If .Cmd.IsFlowControl Then
                        Bezeichnung = .Cmd.FlowControlCommand.GetLeftSideOfExpression()

                        Select Case Bezeichnung
                            Case "CURRUN"
                                If Not ReadNow Then
                                    ' The run number is 1-based; AktuellerLauf 2 gives "3" after
                                    ' implicit conversion to String.
                                    Wert = AktuellerLauf + 1
                                    DoIt(Bezeichnung, Wert)
                                    ReadNow = True
                                End If
                            Case "CURCOMMENT"
                                If Not ReadNowCMT Then
                                    ' The comment from the current row is wrapped in double
                                    ' quotes, Chr(34), before it is passed on.
                                    Wert = Chr(34) & FrmHaupt.dgvMessauftragMehrfachlauf.Rows(AktuellerLauf).Cells("Kommentar_Mehrfach").Value & Chr(34)
                                    DoIt(Bezeichnung, Wert)
                                    ReadNowCMT = True
                                End If
                        End Select
                    End If


                    If ReadNow And ReadNowCMT Then
                        Exit For
                    End If
                Next

            End With


        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Inserts an empty list row before index AktuelleZeile by rebuilding the grid. It copies the
    ''' list name, path and picture path of every row into ListeListe, ListePfadListe and
    ''' ListeBildListe. A blank entry goes in ahead of AktuelleZeile. Then the grid is refilled from
    ''' the arrays. Only those three columns, plus the picture loaded from the path, come through
    ''' the rebuild.
    ''' </summary>
    Public Sub ZeileListenListelaufHinzufügen(ByVal AktuelleZeile As Object)
        Try
            Dim listcount As Integer = 0

            With FrmHaupt.dgvMessauftragListen
                .SuspendLayout()

                ' The loop includes the trailing new row, so the arrays hold one extra entry.
                ' Example: rows a, b plus the new row with AktuelleZeile 1 give a, "", b, and the
                ' empty value from the new row (4 entries).
                For i As Integer = 0 To .RowCount - 1
                    ReDim Preserve ListeListe(listcount)
                    ReDim Preserve ListePfadListe(listcount)
                    ReDim Preserve ListeBildListe(listcount)
                    If i = AktuelleZeile Then
                        ListeListe(listcount) = ""
                        ListePfadListe(listcount) = ""
                        ListeBildListe(listcount) = ""
                        listcount += 1
                        ReDim Preserve ListeListe(listcount)
                        ReDim Preserve ListePfadListe(listcount)
                        ReDim Preserve ListeBildListe(listcount)
                    End If
                    ListeListe(listcount) = .Rows(i).Cells("Liste_Liste").Value
                    ListePfadListe(listcount) = .Rows(i).Cells("Pfad_Liste").Value
                    ListeBildListe(listcount) = .Rows(i).Cells("BildPfad_Liste").Value
                    listcount += 1
                Next

                ' Clears the grid down to the new row before refilling it from the arrays.
                .RowCount = 1

                For i As Integer = 0 To listcount - 1
                    .RowCount += 1
                    .Rows(i).Cells("Liste_Liste").Value = ListeListe(i)
                    .Rows(i).Cells("Pfad_Liste").Value = ListePfadListe(i)
                    .Rows(i).Cells("BildPfad_Liste").Value = ListeBildListe(i)
                    ' Rows without an existing picture file get Start.jpg loaded at full size
                    ' instead of the scaled picture.
                    If IO.File.Exists(ListeBildListe(i)) Then
                        Dim cell As DataGridViewImageCell = DirectCast(.Item("Grafik_Liste", i), DataGridViewImageCell)
                        cell.Value = mdlFunktionenBerechnungen.PicResizeByWidth(ListeBildListe(i), 200)
                        .Rows(i).Cells("BildPfad_Liste").Value = ListeBildListe(i)
                    Else
                        .Rows(i).Cells("Grafik_Liste").Value = Image.FromFile(APPAdresse & "Start.jpg")
                    End If
                Next

                ' Drops the surplus row that came from the copied new row; in the example the grid
                ' ends with a, blank, b and the new row.
                .RowCount -= 1
                .ResumeLayout()
            End With

            ' Arrays go back to one element so the next insert starts empty.
            ReDim ListeListe(0)
            ReDim ListePfadListe(0)
            ReDim ListeBildListe(0)

        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace)
        End Try
    End Sub


#Region "Listen"
    ''' <summary>
    ''' Dispatches a list-grid cell action. row_Col(0) is the row and row_Col(1) the column: 1 sets
    ''' the picture, 2 chooses the list or program file, 5 sets the barcode, and any other column
    ''' does nothing. Each of the three handlers catches its own exceptions, so the grid is always
    ''' set back to read-only afterwards.
    ''' </summary>
    Public Sub ListeEintragEinrichten(sender As Object, row_Col() As Integer, Optional insertRow As Boolean = False)
        Try
            Dim DGV As DataGridView = DirectCast(sender, DataGridView)
            DGV.ReadOnly = False

            Select Case row_Col(1)
                Case 1
                    BildEinrichten(sender, row_Col(0))
                Case 2
                    ListeEinrichten(sender, row_Col(0), insertRow)
                Case 5
                    BarCodeEinrichten(sender, row_Col(0))
            End Select

            DGV.ReadOnly = True
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the barcode form only when column 2 of the row has a value. Before showing it, the row
    ''' index is stored in mye.
    ''' </summary>
    Private Sub BarCodeEinrichten(sender As Object, row As Integer)
        Try
            Dim DGV As DataGridView = DirectCast(sender, DataGridView)
            If Not String.IsNullOrEmpty(DGV.Item(2, row).Value) Then
                mye = row
                FrmBarCodeEinrichten.Show()
            Else
                MdlMessages.InfoNochKeinProgrammEingerichtet()
            End If
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Chooses a file for a list row. In dgvMessauftragListen it is a QMA job, whose last valid
    ''' "pic" line supplies the row picture. In dgvMessauftragListenPalettenlauf it is a PRG
    ''' program. With insertRow, a row is first inserted at row. Choosing the trailing new row grows
    ''' the grid so a new row remains below it. The chosen directory is remembered for the next
    ''' dialog.
    ''' </summary>
    Private Sub ListeEinrichten(sender As Object, row As Integer, Optional insertRow As Boolean = False)
        Dim curMethod = (New StackTrace()).GetFrame(0).GetMethod().Name
        Try
            Dim curFile As String = ""
            Dim Filter As String = String.Empty
            Dim Directory As String = String.Empty

            Dim DGV As DataGridView = DirectCast(sender, DataGridView)
            'Liste als Mehrfachlauf

            Select Case True
                ' For any other grid, Filter and Directory stay empty and neither branch after the
                ' dialog fills a row.
                Case DGV Is FrmHaupt.dgvMessauftragListen
                    Directory = Listenpfad
                    Filter = Lng.SpeichernLadenMenu(2) & " (*.qma)|*.QMA|" & Lng.SpeichernLadenMenu(9) & "|*.*"

                Case DGV Is FrmHaupt.dgvMessauftragListenPalettenlauf
                    Directory = PfadPPStarten
                    Filter = Lng.SpeichernLadenMenu(3) & " (*.prg)|*.PRG|" & Lng.SpeichernLadenMenu(9) & "|*.*"

            End Select

            Using OFD As New OpenFileDialog With {
                .Filter = Filter,
                .InitialDirectory = Directory,
                .RestoreDirectory = True,
                .Multiselect = False,
                .FileName = ""
            }


                With OFD
                    If .ShowDialog = Windows.Forms.DialogResult.OK Then

                        Select Case True
                            Case DGV Is FrmHaupt.dgvMessauftragListen
                                curZeile = .FileName

                                Dim fileContent() As String = GetFileContent(curMethod, OFD.FileName)
                                ' A job file with no lines changes nothing in the row and does not
                                ' update Listenpfad.
                                If fileContent.Count > 0 Then

                                    With DGV
                                        .SuspendLayout()

                                        If insertRow Then
                                            InsertDgvRow(DGV, row)
                                        End If
                                        ' If several pic lines name existing files, the last one
                                        ' is used.
                                        For Each curContent In fileContent
                                            Dim splittedLine As String() = curContent.Split(";")
                                            If splittedLine(0).Equals("pic", StringComparison.InvariantCultureIgnoreCase) Then
                                                If Not String.IsNullOrEmpty(splittedLine(1)) AndAlso File.Exists(splittedLine(1)) Then
                                                    curFile = splittedLine(1)
                                                End If
                                            End If
                                        Next

                                        ' Fix for "manually" added Row
                                        If row + 1 = DGV.RowCount Then DGV.RowCount += 1

                                        .Item("Liste_Liste", row).Value = IO.Path.GetFileName(OFD.FileName)
                                        .Item("Pfad_Liste", row).Value = IO.Path.GetDirectoryName(OFD.FileName) & "\"
                                        ' This placeholder does not last: the cell is cleared just
                                        ' below and only refilled when the pic file exists.
                                        .Item("Grafik_Liste", row).Value = Image.FromFile(APPAdresse & "Start.jpg".ToString)

                                        .Rows.Item(row).DefaultCellStyle.ForeColor = APPSetting.FarbeFrei
                                        Dim cell As DataGridViewImageCell = DirectCast(.Item("Grafik_Liste", row), DataGridViewImageCell)
                                        cell.Value = Nothing

                                        If File.Exists(curFile) Then
                                            Dim finfo As New FileInfo(curFile)
                                            Dim tmpKb As String = (finfo.Length \ 1024)
                                            cell.Value = mdlFunktionenBerechnungen.PicResizeByWidth(curFile, 200)
                                            .Item("BildPfad_Liste", row).Value = curFile
                                        Else
                                            .Item("BildPfad_Liste", row).Value = ""
                                        End If

                                        .ResumeLayout()

                                    End With
                                    Listenpfad = IO.Path.GetDirectoryName(OFD.FileName) & "\"
                                End If
                            Case DGV Is FrmHaupt.dgvMessauftragListenPalettenlauf
                                With DGV
                                    ' Program rows get no picture; the placeholder is shown and
                                    ' the picture path is left empty.
                                    If insertRow Then InsertDgvRow(DGV, row)
                                    ' Fix for "manually" added Row
                                    If row + 1 = DGV.RowCount Then DGV.RowCount += 1

                                    .Item("Programm_Liste", row).Value = IO.Path.GetFileName(OFD.FileName)
                                    .Item("Pfad_Liste", row).Value = IO.Path.GetDirectoryName(OFD.FileName) & "\"
                                    .Item("Grafik_Liste", row).Value = Image.FromFile(APPAdresse & "Start.jpg")
                                    .Item("BildPfad_Liste", row).Value = ""
                                    .Rows.Item(row).DefaultCellStyle.ForeColor = APPSetting.FarbeFrei
                                    .ResumeLayout()
                                    PfadPPStarten = IO.Path.GetDirectoryName(OFD.FileName) & "\"
                                End With
                        End Select
                        ' Runs after any confirmed choice, whichever grid was used.
                        ResetLoadedList(DGV)
                    End If
                End With
            End Using

        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Sets a row picture chosen through MdlFiles.LoadImageByOFD. The row's name cell, Liste_Liste
    ''' or Programm_Liste depending on the grid, must already be filled, otherwise the user is told.
    ''' The picture is scaled to width 200, its path is stored in BildPfad_Liste and its directory
    ''' in PfadBildEinzelllauf. Other grids are ignored.
    ''' </summary>
    Private Sub BildEinrichten(sender As Object, row As Integer)
        Try
            Dim DGV As DataGridView = TryCast(sender, DataGridView)
            If DGV IsNot Nothing Then
                Dim column As String = Nothing
                Select Case True
                    Case DGV Is FrmHaupt.dgvMessauftragListen
                        column = "Liste_Liste"
                    Case DGV Is FrmHaupt.dgvMessauftragListenPalettenlauf
                        column = "Programm_Liste"
                End Select

                If column IsNot Nothing Then
                    If Not String.IsNullOrEmpty(DGV.Rows(row).Cells(column).FormattedValue) Then

                        Dim imgData As DlgResult = MdlFiles.LoadImageByOFD()

                        If imgData.Result = DialogResult.OK Then

                            curZeile = imgData.File

                            Dim cell As DataGridViewImageCell = DirectCast(DGV.Item("Grafik_Liste", row), DataGridViewImageCell)

                            Dim finfo As New FileInfo(curZeile)
                            Dim tmpKb As String = (finfo.Length \ 1024)

                            cell.Value = mdlFunktionenBerechnungen.PicResizeByWidth(imgData.File, 200)
                            DGV.Columns("BildPfad_Liste").HeaderText = "BildPfad"
                            DGV.Rows(row).Cells("BildPfad_Liste").Value = imgData.File

                            PfadBildEinzelllauf = IO.Path.GetDirectoryName(imgData.File) & "\"
                            ResetLoadedList(DGV)
                        End If
                    Else
                        MdlMessages.InfoNochKeineListeEingerichtet()
                    End If
                End If
            End If
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Saves the list grid to a chosen SIM file, one line per row that has a list name. Each line
    ''' is name;path;barcode;picture;flag, for example "L1.QMA;C:\L\;123;C:\L\p.jpg;0". The flag is
    ''' 0 for rows colored FarbeFrei or black and 1 otherwise. The file is written, and the loaded
    ''' list name recorded, only when at least one line results.
    ''' </summary>
    Public Sub ListenListeSpeichernMehrfachlauf()
        Dim curMethod = (New StackTrace()).GetFrame(0).GetMethod().Name
        Try
            Dim IsFreigegeben As Integer
            Using SFD As New SaveFileDialog With {
                    .Filter = Lng.SpeichernLadenMenu(2) & " (*.SIM)|*.SIM||",
                    .InitialDirectory = Listenpfad,
                    .RestoreDirectory = True,
                    .FileName = ""
            }

                If SFD.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    With FrmHaupt.dgvMessauftragListen
                        ' More than one row means at least one row besides the new row.
                        If .RowCount > 1 Then
                            Dim Lines As New List(Of String)
                            For Each curRow As DataGridViewRow In .Rows
                                If Not curRow.IsNewRow Then
                                    Dim rowCol = curRow.DefaultCellStyle.ForeColor
                                    If rowCol = APPSetting.FarbeFrei OrElse
                                       rowCol = Color.Black Then
                                        IsFreigegeben = 0
                                    Else
                                        IsFreigegeben = 1
                                    End If
                                    If Not String.IsNullOrEmpty(curRow.Cells("Liste_Liste").FormattedValue) Then
                                        Lines.Add(String.Join(New String({";"c}), curRow.Cells("Liste_Liste").FormattedValue, curRow.Cells("Pfad_Liste").FormattedValue, curRow.Cells("Barcode_Liste").FormattedValue, curRow.Cells("BildPfad_Liste").FormattedValue, IsFreigegeben))
                                    End If
                                End If
                            Next

                            If Lines.Count > 0 Then
                                WriteFileContent(curMethod, SFD.FileName, Lines)
                                APPSetting.GeladeneListe.Mehrfachlauf.Liste = SFD.FileName
                                FrmHaupt.SchowTitle()
                            End If
                        End If
                        ' Listenpfad follows the chosen file even when no line was written.
                        Listenpfad = IO.Path.GetDirectoryName(SFD.FileName) & "\"
                    End With
                End If
            End Using

        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Restores the list grid from ListenListe.ini: the per-user folder for False, the
    ''' common folder for True. Same field order as the save routines. When the file yields no
    ''' lines, the grid is left as it is.
    ''' </summary>
    Public Sub SchaltflaecheListenListeLaden()
        ' The method name from the current stack frame is passed to GetFileContent.
        Dim curMethod = (New StackTrace()).GetFrame(0).GetMethod().Name
        Try
            Dim FilePath As String = ""

            With FrmHaupt.dgvMessauftragListen
                ' Picture column width and first row height come from the same PictureSize entry
                ' used by GridMessauftragListeFormatierung.
                .Columns("Grafik_Liste").Width = PictureSize.Mehrfachlauf.Breite
                .Rows(0).Height = PictureSize.Mehrfachlauf.Hoehe

                Select Case APPSetting.APPEinstellungenPfadWaehlbar
                    Case False
                        FilePath = APPSetting.FolderAlleUserEinstellungen & "ListenListe.ini"
                    Case True
                        FilePath = APPSetting.FolderAlleEinstellungen & "ListenListe.ini"
                End Select

                Dim fileContent() As String = GetFileContent(curMethod, FilePath)
                If fileContent.Length > 0 Then
                    .SuspendLayout()
                    ' The grid is cleared only when the file yielded lines, so a missing or empty
                    ' file leaves it untouched.
                    .RowCount = 1
                    For Each curContent In fileContent
                        Dim splittedLine As String() = curContent.Split(";")
                        .RowCount += 1
                        ' A VB local declared without an initializer inside a loop keeps its value
                        ' between iterations, so i counts 1, 2, 3 … and i - 1 is the row just
                        ' added.
                        Dim i As Integer
                        i += 1
                        .Item("Liste_Liste", (i - 1)).Value = splittedLine(0)
                        .Item("Pfad_Liste", (i - 1)).Value = splittedLine(1)
                        ' Every line needs at least four fields; fewer make splittedLine(3) throw,
                        ' and the catch ends the load.
                        .Item("BildPfad_Liste", (i - 1)).Value = splittedLine(3)
                        ' Only five-field lines carry a barcode and a flag; a flag of 1 gives
                        ' FarbeGesperrt, anything else FarbeFrei. Lines of other lengths get
                        ' FarbeFrei and no barcode.
                        If splittedLine.Length = 5 Then
                            .Item("Barcode_Liste", (i - 1)).Value = splittedLine(2)
                            TextFarbe = IIf(CDbl(splittedLine(4)) = 1, APPSetting.FarbeGesperrt, APPSetting.FarbeFrei)
                        Else
                            TextFarbe = APPSetting.FarbeFrei
                        End If
                        .Rows.Item((i - 1)).DefaultCellStyle.ForeColor = TextFarbe
                        ' An existing picture file is shown scaled to width 200; otherwise the
                        ' Start.jpg placeholder is loaded.
                        If File.Exists(splittedLine(3)) Then
                            Dim cell As DataGridViewImageCell = DirectCast(.Item("Grafik_Liste", (i - 1)), DataGridViewImageCell)
                            cell.Value = mdlFunktionenBerechnungen.PicResizeByWidth(splittedLine(3), 200)
                            .Item("BildPfad_Liste", (i - 1)).Value = splittedLine(3)
                        Else
                            .Item("Grafik_Liste", (i - 1)).Value = Image.FromFile(APPAdresse & "Start.jpg")
                        End If
                    Next
                    .ResumeLayout()
                End If
            End With

        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the list grid to ListenListe.ini in the folder chosen by
    ''' APPEinstellungenPfadWaehlbar. It uses the same five-field line format and 0/1 flag rule as
    ''' ListenListeSpeichernMehrfachlauf, so SchaltflaecheListenListeLaden can read it back. Unlike
    ''' that routine, Lines is passed to WriteFileContent even when it is empty.
    ''' </summary>
    Public Sub SchaltflaecheListenListeSpeichern()
        Dim curMethod = (New StackTrace()).GetFrame(0).GetMethod().Name
        Try
            Dim IsFreigegeben As Integer
            With FrmHaupt.dgvMessauftragListen
                Dim Lines As New List(Of String)
                If .RowCount > 0 Then
                    For Each curRow As DataGridViewRow In .Rows
                        If Not curRow.IsNewRow AndAlso Not String.IsNullOrEmpty(curRow.Cells("Liste_Liste").FormattedValue) Then
                            ' Breaks into the debugger for a row whose fore color has all four
                            ' ARGB components zero; the row is still saved below.
                            If curRow.DefaultCellStyle.ForeColor = Color.FromArgb(0, 0, 0, 0) Then Debugger.Break()
                            Dim rowCol = curRow.DefaultCellStyle.ForeColor
                            If rowCol = APPSetting.FarbeFrei OrElse
                               rowCol = Color.Black Then
                                IsFreigegeben = 0
                            Else
                                IsFreigegeben = 1
                            End If
                            Lines.Add(String.Join(New String({";"c}), curRow.Cells("Liste_Liste").FormattedValue, curRow.Cells("Pfad_Liste").FormattedValue, curRow.Cells("Barcode_Liste").FormattedValue, curRow.Cells("BildPfad_Liste").FormattedValue, IsFreigegeben))
                        End If
                    Next
                End If

                Dim FilePath As String = Nothing

                ' Same path choice as SchaltflaecheListenListeLaden, so saving and loading use one
                ' file.
                Select Case APPSetting.APPEinstellungenPfadWaehlbar
                    Case False
                        FilePath = APPSetting.FolderAlleUserEinstellungen & "ListenListe.ini"
                    Case True
                        FilePath = APPSetting.FolderAlleEinstellungen & "ListenListe.ini"
                End Select

                WriteFileContent(curMethod, FilePath, Lines)
            End With

        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace)
        End Try
    End Sub


#End Region

End Module
