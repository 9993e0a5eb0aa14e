' Sizes, fills, styles and edits the DataGridView grids on the main form's run tabs, choosing the
' grid by comparing the selected tab's text with the localized entries 1, 2 and 17 of
' Lng.Registerkarten. BildGroesseBerechnen stores a picture size per tab in PictureSize when an
' image column changes width, and GridBreiteHoeheSetzen and the column-width handler read it back
' to set row heights and split the remaining width. List files are read into a grid line by line.
' Drag-and-drop adds .PRG routines or a row picture, and row insert, remove and picture changes
' renumber rows and call ResetLoadedList. The remaining Public subs have grid event-handler
' signatures for formatting, painting, mouse, data-error and key input.
Imports System.IO
Imports System.Windows.Forms
Imports PCDMIS_OI.MdlFiles
Imports PCDMIS_OI.MdlMessages
Module MdlDGV

#Region "Deklarationen"
    ''' <summary>
    ''' Fixed pixel width used as the width of the ColCheck column and, four times over, in the
    ''' width formula of the picture grids, where 4 * 22 + 33 = 121 pixels are held back for margins
    ''' and the vertical scrollbar.
    ''' </summary>
    Private Const Rand As Integer = 22
    ''' <summary>
    ''' Scratch values shared by the three import loops in SchaltflaecheImportieren. TextFarbe is
    ''' set again for every row before it is read, and Gesperrt is read only right after it is set,
    ''' so nothing carries over from one row to the next.
    ''' </summary>
    Private TextFarbe As Color
    Private Gesperrt As Integer
#End Region

#Region "Größe Bilder und Datagridview"
    ''' <summary>
    ''' Lays out only the grids of the currently selected tab, so the other tabs keep their old
    ''' sizes until this runs while they are selected. Widths come from the tab page width minus a
    ''' 9-pixel side margin, and picture columns and row heights come from PictureSize as filled by
    ''' BildGroesseBerechnen. Any exception is logged and swallowed.
    ''' </summary>
    Public Sub GridBreiteHoeheSetzen()
        Try
            ' The default form instance is checked before any FrmHaupt member is touched.
            If My.Forms.m_FrmHaupt Is Nothing Then
                Exit Sub
            End If
            Dim dgv As DataGridView = Nothing
            Dim colSumme As Integer
            Dim colNummer As Integer
            Dim colGroesse As Integer

            'Rand Links und Rechts
            Dim rlR As Integer = 9
            Dim BreiteGes As Integer

            ' The tab texts come from the localization table, so a tab whose text matches none of
            ' the entries 1, 2 and 17 leaves every grid untouched.
            Select Case FrmHaupt.RegisterKarten.SelectedTab.Text
                Case Lng.Registerkarten(1) 'Einzellauf
                    BreiteGes = FrmHaupt.EinzelllaufRegister.Width
                    ' A tab width of 0 skips the sizing; with it, the formulas below would give a
                    ' negative grid width of -9.
                    If BreiteGes > 0 Then
                        dgv = FrmHaupt.dgvMessauftragEinzell
                        With dgv
                            .SuspendLayout()
                            .Width = BreiteGes - rlR
                            .Columns("Nummer_Einzell").Width = 30
                            .Columns("Nummer_Einzell").Visible = False
                            .Columns("Grafik_Einzell").MinimumWidth = 150
                            .Columns("Grafik_Einzell").Width = PictureSize.Einzellauf.Breite
                            'Breite dgv
                            'Rand Spalte Programm, Pfad, Barcode
                            'Rand für senkrechte Scrollbar
                            Dim restBreite As Double = (.Width + 70 - PictureSize.Einzellauf.Breite) - (4 * Rand + 33.0)
                            ' Worked example: a grid width of 800 and a picture width of 200 give
                            ' (800 + 70 - 200) - 121 = 549. Programm and Barcode get 549 / 4 =
                            ' 137.25, which becomes 137 when stored in the Integer width. Pfad
                            ' gets 274.5, which banker's rounding turns into 274.
                            .Columns("Programm_Einzell").Width = restBreite / 4
                            .Columns("Pfad_Einzell").Width = restBreite / 2
                            .Columns("Barcode_Einzell").Width = restBreite / 4

                            ' The row-header width is set on every pass, and the last pass wins.
                            ' It measures the zero-based index i plus 30 pixels, so with 12 rows
                            ' the text "11" decides the width. With no rows, AnzZeilen is -1 and
                            ' the loop does not run.
                            Dim AnzZeilen As Integer = .RowCount - 1
                            For i As Integer = 0 To AnzZeilen
                                .Rows(i).Height = PictureSize.Einzellauf.Hoehe
                                .RowHeadersWidth = (TextRenderer.MeasureText(i, .Font).Width + 30)
                            Next
                            .ResumeLayout()
                        End With

                    End If

                Case Lng.Registerkarten(2) 'Mehrfachlauf
                    BreiteGes = FrmHaupt.MehrfacheLaufRegister.Width
                    If BreiteGes > 0 Then
                        dgv = FrmHaupt.dgvMessauftragMehrfachlauf
                        With dgv
                            .SuspendLayout()
                            .Width = BreiteGes - rlR
                            ' rlR / 2 is 4.5, which banker's rounding stores as 4 in the Integer
                            ' property, leaving 4 pixels on the left and 5 on the right of a grid
                            ' that is 9 pixels narrower than the tab.
                            .Left = rlR / 2
                            .Columns("Nummer_Mehrfach").Width = 30
                            .Columns("Nummer_Mehrfach").Visible = False
                            .Columns("Freigabe_Mehrfach").Width = 80
                            .Columns("Kommentar_Mehrfach").Width = 200
                            ' ColCheck takes exactly Rand pixels, and the same 22 is subtracted
                            ' again below when the remaining width is split.
                            .Columns("ColCheck").Width = Rand
                            'Kommentar vorhanden
                            colNummer = .Columns("Nummer_Mehrfach").Width
                            ' The hidden Nummer column still counts with its 30 pixels in the
                            ' subtraction below.
                            colGroesse = .Columns("Freigabe_Mehrfach").Width
                            colSumme = .Columns("Kommentar_Mehrfach").Width

                            '44 Breite für senkrechte Scrollbar
                            .Columns("Programm_Mehrfach").Width = ((((.Width) - colNummer - colGroesse - colSumme - Rand - 44) * 0.35) - .Margin.Right)
                            ' Program and path share what is left after the fixed columns and 44
                            ' scrollbar pixels, at 35 to 65 percent. A width of 800 leaves 800 -
                            ' 30 - 80 - 200 - 22 - 44 = 424, so Programm gets 148.4 minus the
                            ' right margin (145.4, stored as 145 with a margin of 3), and Pfad
                            ' gets 275.6, stored as 276.
                            .Columns("Pfad_Mehrfach").Width = (((.Width) - colNummer - colGroesse - colSumme - Rand - 44) * 0.65)
                            .ResumeLayout()
                        End With
                        'Programmliste
                        dgv = FrmHaupt.dgvMessauftragListen
                        ' The program-list grid on the same tab uses the same 1:2:1 split as the
                        ' single-run grid, but with the multiple-run picture size.
                        With dgv
                            .SuspendLayout()
                            .Width = BreiteGes - rlR
                            .Left = rlR / 2
                            .Columns("Nummer_Liste").Width = 30
                            .Columns("Nummer_Liste").Visible = False
                            .Columns("Grafik_Liste").MinimumWidth = 150
                            .Columns("Grafik_Liste").Width = PictureSize.Mehrfachlauf.Breite
                            'Breite dgv
                            'Rand Spalte Programm, Pfad, Barcode
                            'Rand für senkrechte Scrollbar
                            Dim restBreite As Double = (.Width + 70 - PictureSize.Mehrfachlauf.Breite) - (4 * Rand + 33.0)
                            .Columns("Liste_Liste").Width = restBreite / 4
                            .Columns("Pfad_Liste").Width = restBreite / 2
                            .Columns("Barcode_Liste").Width = restBreite / 4

                            Dim AnzZeilen As Integer = .RowCount - 1
                            For i As Integer = 0 To AnzZeilen
                                .Rows(i).Height = PictureSize.Mehrfachlauf.Hoehe
                                .RowHeadersWidth = (TextRenderer.MeasureText(i, .Font).Width + 30)
                            Next
                            .ResumeLayout()
                        End With
                    End If
                Case Lng.Registerkarten(17) 'Palettenlauf
                    Dim palettenlaufRegister As TabPage = FrmHaupt.PalettenLaufRegister
                    Dim StartOffsets As GroupBox = FrmHaupt.grb_StartOffsets
                    Dim rdbMultiPallet As RadioButton = FrmHaupt.RbMultiPallet

                    BreiteGes = palettenlaufRegister.Width
                    If BreiteGes > 0 Then
                        Dim TlpMultiPallet As TableLayoutPanel = FrmHaupt.TlpMultiPallet
                        TlpMultiPallet.Left = rlR / 2
                        ' The multi-pallet table sits directly under the start-offset group box,
                        ' with twice its own top margin as the gap.
                        TlpMultiPallet.Top = StartOffsets.Bottom + (TlpMultiPallet.Margin.Top * 2)
                        TlpMultiPallet.Width = BreiteGes - rlR
                        ' The table height is set by the helper only in multi-pallet mode. The
                        ' fixture grid below then starts under the table, and otherwise under the
                        ' group box.
                        If rdbMultiPallet.Checked = True Then PalletRun.Mdl_MultiPalletHelper.TlpMultiPalletHeight(TlpMultiPallet, FrmHaupt.DgvMultiPallet)


                        'Liste Offsets
                        dgv = FrmHaupt.dgvFictureAssignment
                        With dgv
                            .SuspendLayout()
                            .Left = rlR / 2
                            If rdbMultiPallet.Checked = True Then
                                .Top = TlpMultiPallet.Bottom + (.Margin.Top * 2)
                            Else
                                .Top = StartOffsets.Bottom + (.Margin.Top * 2)
                            End If
                            .Width = BreiteGes - rlR
                            ' The fixture grid takes the rest of the tab height down to 10 pixels
                            ' above the tab page's Bottom.
                            .Height = palettenlaufRegister.Bottom - .Top - 10
                            .ResumeLayout()
                        End With

                        'Programmliste
                        dgv = FrmHaupt.dgvMessauftragListenPalettenlauf
                        ' The pallet program list is placed under the display-mode group box and
                        ' stretched down to the tab page's Bottom minus its bottom margin. It is
                        ' sized on its own, independent of the fixture grid above.
                        With dgv
                            .SuspendLayout()
                            .Left = rlR / 2
                            .Top = FrmHaupt.grpAnzeigemodusPalettenlauf.Bottom + (.Margin.Top * 2)
                            .Width = BreiteGes - rlR
                            .Height = palettenlaufRegister.Bottom - .Top - .Margin.Bottom
                            .Columns("Nummer_Liste").Width = 30
                            .Columns("Nummer_Liste").Visible = False
                            .Columns("Grafik_Liste").MinimumWidth = 150
                            .Columns("Grafik_Liste").Width = PictureSize.Palettenlauf.Breite
                            'Breite dgv
                            'Rand Spalte Programm, Pfad, Barcode
                            'Rand für senkrechte Scrollbar
                            Dim restBreite As Double = (.Width + 70 - PictureSize.Palettenlauf.Breite) - (4 * Rand + 33.0)
                            .Columns("Programm_Liste").Width = restBreite / 4
                            .Columns("Pfad_Liste").Width = restBreite / 2
                            .Columns("Barcode_Liste").Width = restBreite / 4
                            ' Only on this tab is the path column explicitly aligned middle-left.
                            .Columns("Pfad_Liste").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft

                            Dim AnzZeilen As Integer = .RowCount - 1
                            For i As Integer = 0 To AnzZeilen
                                .Rows(i).Height = PictureSize.Palettenlauf.Hoehe
                                .RowHeadersWidth = (TextRenderer.MeasureText(i, .Font).Width + 30)
                            Next
                            .ResumeLayout()
                        End With
                    End If

            End Select
        Catch ex As Exception
            ' Only the stack trace is passed to WriteError, not the exception message.
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

#End Region

#Region "Messauftrag laden, Liste laden / löschen"

    ''' <summary>
    ''' Lets the user pick a saved list file for the selected tab (.SIN single run, .SIM multiple
    ''' run, .SIP pallet run) and rebuilds that tab's grid from it, one row per line. Each line is
    ''' split at ';' into program, path, barcode, picture path and an optional fifth lock flag. A
    ''' line with fewer than four fields throws, and the Catch then ends the import, keeping the
    ''' rows already added.
    ''' </summary>
    Public Sub SchaltflaecheImportieren()
        Dim ut As New StackTrace
        ' Frame 0 of a new StackTrace is this method itself, so fName holds this method's own
        ' name, which is passed on to GetFileContent.
        Dim fName As String = ut.GetFrame(0).GetMethod.Name

        Try
            ' The main form stays hidden while the file dialog is open and is shown again at the
            ' end, also after an error.
            FrmHaupt.Visible = False
            Dim dgv As DataGridView = Nothing
            Dim filter As String = String.Empty
            Dim rowCnt As Integer = 0

            Select Case FrmHaupt.RegisterKarten.SelectedTab.Text
                Case Lng.Registerkarten(1) 'Einzellauf
                    ' The filter pairs a localized description with one extension, for example
                    ' "<text> (*.SIN)|*.SIN".
                    filter = Lng.SpeichernLadenMenu(2) & " (*.SIN)|*.SIN||"
                    dgv = FrmHaupt.dgvMessauftragEinzell
                Case Lng.Registerkarten(2) 'Mehrfachlauf
                    filter = Lng.SpeichernLadenMenu(2) & " (*.SIM)|*.SIM||"
                    dgv = FrmHaupt.dgvMessauftragListen
                Case Lng.Registerkarten(17) 'Palettenlauf
                    dgv = FrmHaupt.dgvMessauftragListenPalettenlauf
                    filter = Lng.SpeichernLadenMenu(2) & " (*.SIP)|*.SIP||"
            End Select

            ' When no tab matches, the filter stays empty and dgv stays Nothing. The dialog still
            ' opens, but the second Select then loads nothing.
            Using dlg As New OpenFileDialog() With {
                .InitialDirectory = Listenpfad,
                .RestoreDirectory = True,
                .Filter = filter,
                .FileName = "",
                .Multiselect = False
            }
            With dlg

                ' The tab text is compared again after the dialog closes, to choose the columns,
                ' change flag and loaded-list setting to update.
                If .ShowDialog() = DialogResult.OK Then
                    Select Case FrmHaupt.RegisterKarten.SelectedTab.Text
                        Case Lng.Registerkarten(1) 'Einzellauf
                            ' Clearing the change flag marks the grid as matching the file that is
                            ' about to be loaded.
                            GeladeneListeGeaendert = False
                            FrmHaupt.tbx_PPFilter.Text = ""

                            'Datei einlesen
                            Dim fileContent() As String = GetFileContent(fName, .FileName, Nothing)
                            'Datagrid wieder beschreiben
                            If fileContent.Count > 0 Then
                                ' Only non-empty content replaces the grid. An empty file leaves
                                ' the grid, the loaded-list name and the title as they were.
                                dgv.SuspendLayout()
                                ' RowCount = 1 drops all rows but one. Each line then adds a row
                                ' and fills the row before the last one, so after 3 lines the grid
                                ' has 4 rows, with rows 0 to 2 filled and row 3 empty.
                                dgv.RowCount = 1

                                For Each zeile As String In fileContent
                                    Dim splits As String() = zeile.Split(";"c)
                                    'Neue Zeile hinzufügen
                                    dgv.RowCount += 1
                                    rowCnt += 1
                                    ' rowCnt counts from 1 and is the displayed number; RowZahl is
                                    ' its zero-based row index.
                                    Dim Zn As String = $"{rowCnt}"
                                    Dim RowZahl As Integer = rowCnt - 1

                                    'Lfnr eintragen
                                    dgv.Rows(RowZahl).HeaderCell.Value = Zn
                                    dgv.RowHeadersWidth = (TextRenderer.MeasureText(Zn, dgv.Font).Width + 30)

                                    ' Column 0 holds the running number as an Integer, while the
                                    ' header cell holds it as text.
                                    dgv(0, RowZahl).Value = rowCnt
                                    dgv("Programm_Einzell", RowZahl).Value = splits(0)
                                    dgv("Pfad_Einzell", RowZahl).Value = splits(1)
                                    dgv("Barcode_Einzell", RowZahl).Value = splits(2)
                                    dgv("BildPfad_Einzell", RowZahl).Value = splits(3)
                                    ' Example: "A.PRG;P\;B1;a.jpg;1" has five fields, so the lock
                                    ' flag 1 colors the row with FarbeGesperrt. Any other number
                                    ' gives FarbeFrei, four fields always give FarbeFrei, and a
                                    ' non-numeric fifth field makes CInt throw.
                                    If splits.Length = 5 Then
                                        Gesperrt = CInt(splits(4))
                                        TextFarbe = CType(IIf(Gesperrt = 1, APPSetting.FarbeGesperrt, APPSetting.FarbeFrei), Color)
                                    Else
                                        TextFarbe = APPSetting.FarbeFrei
                                    End If
                                    dgv.Rows(RowZahl).DefaultCellStyle.ForeColor = TextFarbe
                                    'Bilder anzeigen
                                    If File.Exists(splits(3)) Then
                                        ' An existing picture file is scaled by PicResizeByWidth
                                        ' with 200 as the width. A missing one falls back to
                                        ' Start.jpg under APPAdresse.
                                        Dim bmq As DataGridViewImageCell = DirectCast(dgv("Grafik_Einzell", RowZahl), DataGridViewImageCell)
                                        bmq.Value = PicResizeByWidth(splits(3), 200)
                                        dgv("BildPfad_Einzell", RowZahl).Value = splits(3)

                                    Else
                                        Dim Pfad As String = APPAdresse & "Start.jpg"
                                        dgv("Grafik_Einzell", RowZahl).Value = Image.FromFile(Pfad)
                                    End If
                                Next
                                dgv.ResumeLayout()
                                ' The file name is stored only after every row was written, so an
                                ' import that throws midway keeps the previous loaded-list name.
                                APPSetting.GeladeneListe.Einzellauf = .FileName
                                FrmHaupt.SchowTitle()
                            End If
                        ' Same steps as the single-run branch, using the Liste_Liste column and
                        ' the multiple-run list setting. This branch leaves the filter text box as
                        ' it is.
                        Case Lng.Registerkarten(2) 'Mehrfachlauf
                            GeladeneListeListeGeaendert = False
                            'Datei einlesen
                            Dim fileContent() As String = GetFileContent(fName, .FileName, Nothing)
                            'Datagrid wieder beschreiben
                            If fileContent.Count > 0 Then
                                dgv.SuspendLayout()
                                dgv.RowCount = 1
                                For Each zeile As String In fileContent
                                    Dim splits As String() = zeile.Split(";"c)
                                    'Neue Zeile hinzufügen
                                    dgv.RowCount += 1
                                    rowCnt += 1
                                    Dim Zn As String = $"{rowCnt}"
                                    Dim RowZahl As Integer = rowCnt - 1

                                    'Lfnr eintragen
                                    dgv.Rows(RowZahl).HeaderCell.Value = Zn
                                    dgv.RowHeadersWidth = (TextRenderer.MeasureText(Zn, dgv.Font).Width + 30)
                                    dgv(0, RowZahl).Value = rowCnt
                                    dgv("Liste_Liste", RowZahl).Value = splits(0)
                                    dgv("Pfad_Liste", RowZahl).Value = splits(1)
                                    dgv("Barcode_Liste", RowZahl).Value = splits(2)
                                    dgv("BildPfad_Liste", RowZahl).Value = splits(3)
                                    If splits.Length = 5 Then
                                        Gesperrt = CInt(splits(4))
                                        TextFarbe = CType(IIf(Gesperrt = 1, APPSetting.FarbeGesperrt, APPSetting.FarbeFrei), Color)
                                    Else
                                        TextFarbe = APPSetting.FarbeFrei

                                    End If
                                    dgv.Rows(RowZahl).DefaultCellStyle.ForeColor = TextFarbe
                                    'Bilder anzeigen
                                    If File.Exists(splits(3)) Then
                                        Dim bmq As DataGridViewImageCell = DirectCast(dgv("Grafik_Liste", RowZahl), DataGridViewImageCell)
                                        bmq.Value = PicResizeByWidth(splits(3), 200)
                                        dgv("BildPfad_Liste", RowZahl).Value = splits(3)
                                    Else
                                        Dim Pfad As String = APPAdresse & "Start.jpg"
                                        dgv("Grafik_Liste", RowZahl).Value = Image.FromFile(Pfad)
                                    End If

                                Next
                                dgv.ResumeLayout()
                                APPSetting.GeladeneListe.Mehrfachlauf.Liste = .FileName
                                FrmHaupt.SchowTitle()
                            End If
                        ' Same steps again for the pallet program list, whose first text column is
                        ' Programm_Liste.
                        Case Lng.Registerkarten(17) 'Palettenlauf
                            GeladenePalettenlaufProgrammListeGeaendert = False
                            'Datei einlesen
                            Dim fileContent() As String = GetFileContent(fName, .FileName, Nothing)
                            'Datagrid wieder beschreiben
                            If fileContent.Count > 0 Then
                                dgv.SuspendLayout()
                                dgv.RowCount = 1
                                For Each zeile As String In fileContent
                                    Dim splits As String() = zeile.Split(";"c)
                                    'Neue Zeile hinzufügen
                                    dgv.RowCount += 1
                                    rowCnt += 1
                                    Dim Zn As String = $"{rowCnt}"
                                    Dim RowZahl As Integer = rowCnt - 1

                                    'Lfnr eintragen
                                    dgv.Rows(RowZahl).HeaderCell.Value = Zn
                                    dgv.RowHeadersWidth = (TextRenderer.MeasureText(Zn, dgv.Font).Width + 30)
                                    dgv(0, RowZahl).Value = rowCnt
                                    dgv("Programm_Liste", RowZahl).Value = splits(0)
                                    dgv("Pfad_Liste", RowZahl).Value = splits(1)
                                    dgv("Barcode_Liste", RowZahl).Value = splits(2)
                                    dgv("BildPfad_Liste", RowZahl).Value = splits(3)
                                    If splits.Length = 5 Then
                                        Gesperrt = CInt(splits(4))
                                        TextFarbe = CType(IIf(Gesperrt = 1, APPSetting.FarbeGesperrt, APPSetting.FarbeFrei), Color)
                                    Else
                                        TextFarbe = APPSetting.FarbeFrei
                                    End If
                                    dgv.Rows(RowZahl).DefaultCellStyle.ForeColor = TextFarbe
                                    'Bilder anzeigen
                                    If File.Exists(splits(3)) Then
                                        Dim bmq As DataGridViewImageCell = DirectCast(dgv("Grafik_Liste", RowZahl), DataGridViewImageCell)
                                        bmq.Value = PicResizeByWidth(splits(3), 200)
                                        dgv("BildPfad_Liste", RowZahl).Value = splits(3)
                                    Else
                                        Dim Pfad As String = APPAdresse & "Start.jpg"
                                        dgv("Grafik_Liste", RowZahl).Value = Image.FromFile(Pfad)
                                    End If
                                Next
                                dgv.ResumeLayout()
                                APPSetting.GeladeneListe.Palettenlauf = .FileName
                                FrmHaupt.SchowTitle()
                            End If
                    End Select
                End If
            End With
            End Using
            FrmHaupt.Visible = True
        Catch ex As Exception
            FrmHaupt.Visible = True
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Resets the selected tab's list to one row with empty cells, clears the change flag and
    ''' forgets the loaded file name. The cells of row 0 are blanked because RowCount = 1 keeps that
    ''' row together with its values.
    ''' </summary>
    Public Sub EinzellprogrammListe()
        Try
            FrmHaupt.Visible = False
            Select Case FrmHaupt.RegisterKarten.SelectedTab.Text
                Case Lng.Registerkarten(1) 'Einzellauf
                    GeladeneListeGeaendert = False
                    With FrmHaupt.dgvMessauftragEinzell
                        .RowCount = 1
                        .Rows(0).Cells("Pfad_Einzell").Value = ""
                        .Rows(0).Cells("Programm_Einzell").Value = ""
                        .Rows(0).Cells("Pfad_Einzell").Value = ""
                        .Rows(0).Cells("Barcode_Einzell").Value = ""
                        .Rows(0).Cells("BildPfad_Einzell").Value = ""
                        FrmHaupt.tbx_PPFilter.Text = ""
                    End With
                    APPSetting.GeladeneListe.Einzellauf = Nothing
                Case Lng.Registerkarten(2) 'Mehrfachlauf
                    GeladeneListeListeGeaendert = False
                    With FrmHaupt.dgvMessauftragListen
                        .RowCount = 1
                        .Rows(0).Cells("Pfad_Liste").Value = ""
                        .Rows(0).Cells("Liste_Liste").Value = ""
                        .Rows(0).Cells("Pfad_Liste").Value = ""
                        .Rows(0).Cells("Barcode_Liste").Value = ""
                        .Rows(0).Cells("BildPfad_Liste").Value = ""
                    End With
                    APPSetting.GeladeneListe.Mehrfachlauf.Liste = Nothing
                Case Lng.Registerkarten(17) 'Palettenlauf
                    GeladenePalettenlaufProgrammListeGeaendert = False
                    With FrmHaupt.dgvMessauftragListenPalettenlauf
                        .RowCount = 1
                        .Rows(0).Cells("Pfad_Liste").Value = ""
                        .Rows(0).Cells("Programm_Liste").Value = ""
                        .Rows(0).Cells("Pfad_Liste").Value = ""
                        .Rows(0).Cells("Barcode_Liste").Value = ""
                        .Rows(0).Cells("BildPfad_Liste").Value = ""
                    End With
                    APPSetting.GeladeneListe.Palettenlauf = Nothing
            End Select
            ' SchowTitle runs after the loaded-list setting is cleared, so the title is built from
            ' the reset state.
            FrmHaupt.Visible = True
            FrmHaupt.SchowTitle()
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

#End Region

#Region "DGV Standardeinstellungen"

    ''' <summary>
    ''' Applies the shared dark color scheme and the Open Sans fonts to a grid. It returns True when
    ''' every property was set, and False after logging an exception. Each call creates new Font
    ''' objects for every style.
    ''' </summary>
    Public Function DgvFormat(ByRef dgv As DataGridView) As Boolean
        Try
            With dgv
                .CellBorderStyle = DataGridViewCellBorderStyle.Single
                .EnableHeadersVisualStyles = False
                .BorderStyle = BorderStyle.None
                .ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.None
                .RowHeadersBorderStyle = DataGridViewHeaderBorderStyle.None
                ' Cells, rows and the background share the color (31, 56, 63), and the headers use
                ' (63, 83, 90). Dgv_CellPainting fills image cells with this
                ' DefaultCellStyle.BackColor.
                .DefaultCellStyle.BackColor = Color.FromArgb(31, 56, 63)
                ' A null NullValue makes cells without a value paint empty instead of showing the
                ' style's null placeholder.
                .DefaultCellStyle.NullValue = Nothing
                .DefaultCellStyle.ForeColor = Color.White
                .BackgroundColor = Color.FromArgb(31, 56, 63)
                .EnableHeadersVisualStyles = False
                .ColumnHeadersDefaultCellStyle.BackColor = Color.FromArgb(63, 83, 90)
                .ColumnHeadersDefaultCellStyle.ForeColor = Color.White
                .RowHeadersDefaultCellStyle.BackColor = Color.FromArgb(63, 83, 90)
                .RowHeadersDefaultCellStyle.ForeColor = Color.White
                .RowsDefaultCellStyle.ForeColor = Color.White
                .RowsDefaultCellStyle.BackColor = Color.FromArgb(31, 56, 63)
                .Font = New Font("Open Sans", 8.25!, FontStyle.Regular)
                .AlternatingRowsDefaultCellStyle.Font = New Font("Open Sans", 8.25!, FontStyle.Regular)
                .ColumnHeadersDefaultCellStyle.Font = New Font("Open Sans", 9.75!, FontStyle.Regular)
                .DefaultCellStyle.Font = New Font("Open Sans", 8.25!, FontStyle.Regular)
                .RowHeadersDefaultCellStyle.Font = New Font("Open Sans", 9.75!, FontStyle.Regular)
                .RowsDefaultCellStyle.Font = New Font("Open Sans", 8.25!, FontStyle.Regular)
                .RowTemplate.DefaultCellStyle.Font = New Font("Open Sans", 8.25!, FontStyle.Regular)
            End With
            Return True
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Derives a tab's picture size from the width of column 1 at an aspect of 3:2, so a column 240
    ''' pixels wide gives a height of 160. The tab is found through the parent's text, so the grid
    ''' must sit directly on a page whose text is one of the localized tab names. Under any other
    ''' parent, only RowTemplate.Height changes.
    ''' </summary>
    Public Sub BildGroesseBerechnen(dgv As DataGridView)
        Try
            ' The template height applies to rows added later; existing rows keep their height
            ' until a caller resizes them.
            dgv.RowTemplate.Height = dgv.Columns(1)?.Width / 1.5

            Select Case dgv.Parent.Text
                Case Lng.Registerkarten(1) 'Einzellauf
                    PictureSize.Einzellauf.Breite = dgv.Columns(1)?.Width
                    PictureSize.Einzellauf.Hoehe = dgv.Columns(1)?.Width / 1.5
                Case Lng.Registerkarten(2) 'Mehrfachlauf
                    PictureSize.Mehrfachlauf.Breite = dgv.Columns(1)?.Width
                    PictureSize.Mehrfachlauf.Hoehe = dgv.Columns(1)?.Width / 1.5
                Case Lng.Registerkarten(17) 'Palettenlauf
                    PictureSize.Palettenlauf.Breite = dgv.Columns(1)?.Width
                    PictureSize.Palettenlauf.Hoehe = dgv.Columns(1)?.Width / 1.5
            End Select
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

#Region "Programm oder Bild vom Datagridview löschen (Messauftreg) / Liste aktualisieren"

    ''' <summary>
    ''' Loads a picture file into an image cell. It returns True only when the file exists, passes
    ''' GroesseNichtUeberschritten and has a .jpg, .jpeg, .bmp or .png extension in any case;
    ''' otherwise it returns False. With result &gt; -1 the image is recolored first, and with
    ''' APPSetting.ShowClampingNumber set the image goes to WriteClampNum instead of straight into
    ''' the cell.
    ''' </summary>
    Public Function ShowImageFromFile(dgv As DataGridView, col As Integer, row As Integer, imgFile As String, Optional result As Integer = -1) As Boolean
        Dim showClampingNum As Boolean = True
        Try

            dgv.SuspendLayout()
            If File.Exists(imgFile) = True Then
                If GroesseNichtUeberschritten(imgFile) = True Then
                    Select Case Path.GetExtension(imgFile).ToUpper
                        Case ".JPG", ".JPEG", ".BMP", ".PNG"
                            ' If the target cell is not an image cell, or col or row is out of
                            ' range, the failed cast is ignored and this new cell, which is not in
                            ' the grid, is used instead.
                            Dim bmq As New DataGridViewImageCell
                            Try
                                bmq = DirectCast(dgv(col, row), DataGridViewImageCell)
                            Catch ex As Exception
                            End Try
                            bmq.ImageLayout = DataGridViewImageCellLayout.Stretch
                            Dim vl As Image = Image.FromFile(imgFile)
                            ' result acts only as a switch here: 0 or more recolors, and the
                            ' default -1 does not.
                            If result > -1 Then
                                vl = RecolorImage2(vl, Color.FromArgb(31, 56, 63), Color.FromArgb(76, 105, 116))
                            End If

                            ' The tag holds the picture's file name without folder and extension,
                            ' for example "a" for a path ending in a.png.
                            bmq.Tag = Path.GetFileNameWithoutExtension(imgFile)

                            ' Select Case compares the setting with showClampingNum, which is
                            ' always True, so this works like an If on the setting.
                            Select Case APPSetting.ShowClampingNumber
                                Case showClampingNum
                                    WriteClampNum(dgv,
                                    row, col, False, vl)
                                Case Else
                                    ' A negative col or row skips the direct assignment.
                                    If col > -1 And row > -1 Then bmq.Value = vl
                            End Select

                            Return True
                    End Select
                End If
            End If

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        Finally
            ' Finally resumes layout on every path, including the early Return True.
            dgv.ResumeLayout()
        End Try
        Return False
    End Function

#Region "Drag and Drop"
    ''' <summary>
    ''' Turns file dropping on or off for each given grid. Handlers are removed first and added back
    ''' only when dropping is allowed, so repeated calls never attach them twice.
    ''' dgvMessauftragMehrfachlauf accepts drops regardless of Freigabe, and every grid refuses them
    ''' while ProgrammAuswahlSperren is set.
    ''' </summary>
    Public Sub UseDragDrop(dgvLst() As DataGridView)
        Try

            If dgvLst IsNot Nothing Then
                If dgvLst.Count > 0 Then
                    For Each d As DataGridView In dgvLst
                        RemoveHandler d.DragDrop, AddressOf Dgv_DragDrop
                        RemoveHandler d.DragEnter, AddressOf Control_DragEnter
                        'Freigabe Bearbeiten?
                        Dim isFree As Boolean = True
                        If d IsNot FrmHaupt.dgvMessauftragMehrfachlauf Then isFree = Freigabe
                        If APPSetting.ProgrammAuswahlSperren = True Then isFree = False
                        d.AllowDrop = isFree
                        If isFree = True Then
                            AddHandler d.DragDrop, AddressOf Dgv_DragDrop
                            AddHandler d.DragEnter, AddressOf Control_DragEnter
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Handles files dropped on a grid. A single picture file sets the picture of the row under the
    ''' mouse; anything else is scanned for .PRG routines, which are appended as new rows.
    ''' </summary>
    Public Sub Dgv_DragDrop(sender As Object, e As DragEventArgs)
        Try
            ' TryCast yields Nothing for a sender that is not a DataGridView; Nothing then differs
            ' from sender, and the handler returns.
            If sender IsNot TryCast(sender, DataGridView) Then Return
            Dim dgv As DataGridView = DirectCast(sender, DataGridView)
            ' Without Freigabe, only the multiple-run job grid accepts drops, the same rule
            ' UseDragDrop applies.
            If Freigabe = False Then
                If dgv IsNot FrmHaupt.dgvMessauftragMehrfachlauf Then Exit Sub
            End If
            Dim files As String() = DirectCast(e.Data.GetData(DataFormats.FileDrop), String())
            If files.Count > 0 Then
                Dim imgext() As String = {".JPG", ".JPEG", ".PNG", ".BMP"}
                ' Only a single file with a picture extension counts as a picture drop. Two
                ' pictures or one .PRG file take the routine path below, where files without .PRG
                ' are left out.
                If files.Count <= 1 AndAlso imgext.Contains(Path.GetExtension(files(0).ToUpper)) Then
                    ' Pictures dropped on the multiple-run job grid are ignored.
                    If dgv IsNot FrmHaupt.dgvMessauftragMehrfachlauf Then
                        ' The drop point arrives in screen coordinates and is converted for the
                        ' hit test. A RowIndex of -1 from a header or empty area is rejected, and
                        ' RowCount - 1 excludes the last row.
                        Dim point = dgv.PointToClient(New Point(e.X, e.Y))
                        Dim location = dgv.HitTest(point.X, point.Y).RowIndex
                        If location > -1 AndAlso location < dgv.RowCount - 1 Then
                            PictureToDgv(dgv, location, files(0).ToString)
                        End If
                    End If
                Else

                    ' The multiple-run program-list grid takes no routine drops.
                    If dgv IsNot FrmHaupt.dgvMessauftragListen Then
                        Dim prgFiles As New List(Of String)
                        For Each it As String In files
                            ' A folder is searched with all its subfolders, so dropping one folder
                            ' adds every .PRG file below it. Single files count only with a .PRG
                            ' extension, in any case.
                            If IsDirectory(it) Then
                                Dim myFiles = GetFilesByExtension(it, ".PRG", SearchOption.AllDirectories)
                                If myFiles IsNot Nothing AndAlso myFiles.Count > 0 Then prgFiles.AddRange(myFiles)
                            Else
                                If Path.GetExtension(it).Equals(".PRG", StringComparison.OrdinalIgnoreCase) Then
                                    prgFiles.Add(it)
                                End If
                            End If
                        Next
                        ' Nothing is added when no routine was found.
                        If prgFiles.Count > 0 Then RoutinesToDgv(dgv, prgFiles.ToArray)
                    End If
                End If
            End If
        Catch ex As Exception
            ' On error the effect is reset to None, which tells the drag source that no copy took
            ' place.
            e.Effect = DragDropEffects.None
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Offers Copy for any file-list drag. Other data keeps the default effect None, so the grid
    ''' refuses it. File types are filtered only on drop.
    ''' </summary>
    Public Sub Control_DragEnter(sender As Object, e As DragEventArgs)
        If e.Data.GetDataPresent(DataFormats.FileDrop) = True Then
            e.Effect = DragDropEffects.Copy
        End If
    End Sub

    ''' <summary>
    ''' Returns True for existing directories. Nothing, a missing path, or a path whose attributes
    ''' cannot be read gives False instead of an exception. DebuggerStepThrough keeps the debugger
    ''' from stepping into this helper.
    ''' </summary>
    <DebuggerStepThrough()>
    Function IsDirectory(ByVal sPath As String) As Boolean
        Try
            Return sPath IsNot Nothing AndAlso (System.IO.File.GetAttributes(sPath) And FileAttributes.Directory) = FileAttributes.Directory
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Appends one row per routine path. Each row gets the running number, the file name in the
    ''' grid's program column and the folder with a trailing backslash in the next column, and
    ''' ResetLoadedList is called at the end. Example: with three data rows plus the new-row
    ''' placeholder, rowNum is 3, so a routine at D:\X\a.PRG lands in row 3 as "4", "a.PRG" and
    ''' "D:\X\".
    ''' </summary>
    Public Sub RoutinesToDgv(dgv As DataGridView, routines As String())
        Dim col As Integer
        Try

            Dim newColor As Color = APPSetting.FarbeFrei
            Dim rowNum As Integer = dgv.RowCount - 1
            dgv.SuspendLayout()
            ' Select Case True takes the first branch whose grid reference matches. A grid
            ' matching none keeps col at 0, the number column.
            Select Case True
                Case dgv Is FrmHaupt.dgvMessauftragEinzell
                    col = dgv.Columns("Programm_Einzell").Index
                Case dgv Is FrmHaupt.dgvMessauftragMehrfachlauf
                    col = dgv.Columns("Programm_Mehrfach").Index
                    ' Rows added to the multiple-run job grid get FarbeMessen; all other grids get
                    ' FarbeFrei.
                    newColor = APPSetting.FarbeMessen
                Case dgv Is FrmHaupt.dgvMessauftragListenPalettenlauf
                    col = dgv.Columns("Programm_Liste").Index
            End Select
            For nI As Integer = 0 To routines.Count - 1
                ' Rows.Add inserts each row before the new-row placeholder, so rowNum + nI
                ' addresses the added row only while the grid keeps that placeholder as its last
                ' row.
                dgv.Rows.Add()
                dgv(0, rowNum + nI).Value = (rowNum + nI + 1).ToString
                dgv(col, rowNum + nI).Value = Path.GetFileName(routines(nI))
                ' col + 1 requires the path column to follow the program column directly.
                dgv(col + 1, rowNum + nI).Value = Path.GetDirectoryName(routines(nI)) & "\"
                dgv.Rows(rowNum + nI).DefaultCellStyle.ForeColor = newColor
            Next
            dgv.ResumeLayout()
            ResetLoadedList(dgv)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Sets a row's picture from a file, asking before an existing picture is replaced. Column 1 is
    ''' taken as the image column and column 4 as the picture-path column, and the last row is
    ''' excluded as in Dgv_DragDrop.
    ''' </summary>
    Public Sub PictureToDgv(dgv As DataGridView, row As Integer, picFile As String)
        Try
            If row > -1 AndAlso row < dgv.RowCount - 1 Then
                Dim colImage As Integer = 1
                Dim colFile As Integer = 4
                dgv.SuspendLayout()
                Dim img As DataGridViewImageCell = DirectCast(dgv(colImage, row), DataGridViewImageCell)
                Dim fileName As String = dgv(colFile, row).Value

                If Not String.IsNullOrEmpty(fileName) Then
                    ' Declining keeps the old picture and path and leaves without calling
                    ' ResetLoadedList.
                    If WantToReplaceImage() Then
                        img.Value = Nothing
                    Else
                        dgv.ResumeLayout()
                        Exit Sub
                    End If
                End If

                ' The picture is scaled with 200 as the width, the same value the import uses, and
                ' the full original path is kept in column 4.
                img.Value = PicResizeByWidth(picFile, 200)
                dgv(colFile, row).Value = picFile
                dgv.ResumeLayout()
                ResetLoadedList(dgv)
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Removes a row's picture after an optional confirmation. col is the picture-path cell, and
    ''' column 1 holds the image. Nothing happens when the path cell is empty.
    ''' </summary>
    Public Sub RemoveDgvImage(dgv As DataGridView, row As Integer, col As Integer, Optional needQuestion As Boolean = True)
        Try
            Dim PicCol As Integer = 1
            Dim PicCell As DataGridViewCell = dgv(col, row)
            If Not String.IsNullOrEmpty(PicCell.FormattedValue) Then
                If needQuestion Then
                    If Not (WantToRemoveImage(Nothing)) Then
                        Exit Sub
                    End If
                End If
                ' If this picture is the current group picture, the preview on the main form and
                ' BildGruppe are cleared too. The match ignores case.
                If PicCell.Value.ToString.Equals(BildGruppe, StringComparison.InvariantCultureIgnoreCase) Then
                    FrmHaupt.Pic_Gruppe.Image = Nothing
                    BildGruppe = ""
                End If
                ' With NullValue set to Nothing, the emptied image cell paints blank instead of
                ' the image column's default placeholder image.
                dgv.Columns(PicCol).DefaultCellStyle.NullValue = Nothing
                dgv(PicCol, row).Value = Nothing
                ' The path cell gets an empty string, which the FormattedValue test above then
                ' treats as having no picture.
                PicCell.Value = CObj("")
                ResetLoadedList(dgv)
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Writes the one-based row number into the header each time a cell of the row is formatted,
    ''' and widens the row headers when the number needs more room; they never shrink here. Example:
    ''' row index 99 shows "100", and the headers grow to the measured text width plus 30 pixels.
    ''' </summary>
    Public Sub Dgv_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs)
        Try
            Dim dgv As DataGridView = DirectCast(sender, DataGridView)
            dgv.SuspendLayout()
            Dim ZeilenNr As String = (e.RowIndex + 1).ToString
            dgv.Rows(e.RowIndex).HeaderCell.Value = ZeilenNr
            Dim Groesse As Size = TextRenderer.MeasureText(ZeilenNr, dgv.Font)
            If dgv.RowHeadersWidth < Groesse.Width + 30 Then
                dgv.RowHeadersWidth = Groesse.Width + 30
            End If
            dgv.ResumeLayout()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' For image cells, the cell is painted in full and then covered with the grid's default back
    ''' color. e.Handled stays False, so the grid's own painting of the cell still follows this
    ''' handler.
    ''' </summary>
    Public Sub Dgv_CellPainting(sender As Object, e As DataGridViewCellPaintingEventArgs)
        Try
            If e.ColumnIndex > -1 AndAlso e.RowIndex > -1 Then
                Dim dgv As DataGridView = DirectCast(sender, DataGridView)
                Dim cell As DataGridViewCell = dgv(e.ColumnIndex, e.RowIndex)
                dgv.SuspendLayout()
                If cell.GetType Is GetType(DataGridViewImageCell) Then
                    Using myBackBrush As New SolidBrush(dgv.DefaultCellStyle.BackColor)
                        e.Paint(e.CellBounds, DataGridViewPaintParts.All)
                        e.Graphics.FillRectangle(myBackBrush, e.CellBounds.Left, e.CellBounds.Top, e.CellBounds.Width, e.CellBounds.Height)
                    End Using
                End If
                dgv.ResumeLayout()
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Decides what the job grid offers on mouse-over. Over the column-1 header, a context form
    ''' opens when there are more than two rows. Over headers, the row-header column or column 3,
    ''' the context form closes. Over data cells, a tooltip may show, and with Freigabe or no
    ''' settings password a context form opens. Layout of the grid and of a TabControl two parents
    ''' up is resumed in Finally, also on the early exits.
    ''' </summary>
    Public Sub DgvJob_CellMouseEnter(sender As Object, e As DataGridViewCellEventArgs)
        Dim multiCalloutData As DataGridView = DirectCast(sender, DataGridView)
        ' Parent.Parent is a TabControl when the grid sits on a tab page; otherwise tcJob is
        ' Nothing and the ?. calls skip it.
        Dim tcJob As TabControl = TryCast(multiCalloutData.Parent.Parent, TabControl)
        Try
            tcJob?.SuspendLayout()
            multiCalloutData.SuspendLayout()

            ' RowIndex -1 with ColumnIndex 1 is the header of the second column.
            If e.RowIndex = -1 AndAlso e.ColumnIndex = 1 Then
                'Warnung bei Löschung anzeigen
                If multiCalloutData.RowCount > 2 Then
                    CreateContext(sender, e)
                    Exit Sub
                End If
            End If

            ' Or evaluates all three tests. Any header position or column 3 closes the context
            ' form and, when the setting is on, returns focus to the barcode box.
            If e.RowIndex = -1 Or e.ColumnIndex = -1 Or e.ColumnIndex = 3 Then
                FrmContext.Close()
                If APPSetting.AufBarCodeFokusSetzen Then FrmHaupt.tbxBarkodeStart.Focus()
                Exit Sub
            End If

            'Messprogramm
            If e.ColumnIndex > 0 Then
                'Neue Zeile ausklammern
                If e.RowIndex <> multiCalloutData.NewRowIndex Then
                    'Doppel- Klickstart ?
                    If multiCalloutData Is FrmHaupt.dgvMessauftragEinzell AndAlso e.ColumnIndex = 1 Then
                        'ToolTip Doppelklickstart (Uhr) anzeigen
                        If APPSetting.ProgrammMitDoppelklickStarten = False Then
                            ' The double-click tooltip appears only on column 1 of the single-run
                            ' grid, and only while neither double-click start nor barcode start is
                            ' enabled. Cell tooltips are turned off before AddToolTip shows the
                            ' text from Lng.Registerkarten(16).
                            If APPSetting.StartMitBarCodeActiv = False Then
                                Dim context As DataGridViewCell = multiCalloutData(e.ColumnIndex, e.RowIndex)
                                Dim TextHelp As String = Lng.Registerkarten(16)
                                multiCalloutData.ShowCellToolTips = False
                                AddToolTip(multiCalloutData, TextHelp)
                            End If
                        End If
                    End If
                End If

                ' With barcode start active, data cells open no context form.
                If APPSetting.StartMitBarCodeActiv = True Then Exit Sub

                ' An empty settings password opens the context form without Freigabe. GestartetAus
                ' names the grid the start came from; the multiple-run job grid matches no branch
                ' and leaves it unchanged.
                If Freigabe = True Or APPSetting.EinstellungenPasswort = "" Then
                    Select Case True
                        Case multiCalloutData Is FrmHaupt.dgvMessauftragEinzell
                            GestartetAus = "Barcode_Einzell"
                        Case multiCalloutData Is FrmHaupt.dgvMessauftragListen
                            GestartetAus = "Barcode_Liste"
                        Case multiCalloutData Is FrmHaupt.dgvMessauftragListenPalettenlauf
                            GestartetAus = "Barcode_PalettenlaufListe"
                    End Select
                    CreateContext(sender, e)
                End If
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        Finally
            multiCalloutData?.ResumeLayout()
            tcJob?.ResumeLayout()
        End Try
    End Sub

    ''' <summary>
    ''' Deactivates the shared tooltip whenever the mouse leaves a cell; this is skipped while
    ''' Tool_Tip is Nothing.
    ''' </summary>
    Public Sub DgvJob_CellMouseLeave(sender As Object, e As DataGridViewCellEventArgs)
        If Tool_Tip IsNot Nothing Then
            Tool_Tip.Active = False
        End If
    End Sub

    ''' <summary>
    ''' Once APPSetting.APP_Open is set, each width change recomputes the picture size. If the
    ''' resized column is a Grafik_ column, all rows take the template height, and columns 2, 3 and
    ''' 5 share the remaining width 2:1:1, using the single-run picture width from PictureSize
    ''' whichever grid raised the event.
    ''' </summary>
    Public Sub DgvJob_ColumnWidthChanged(sender As Object, e As DataGridViewColumnEventArgs)
        Try
            FrmContext.Close()
            If APPSetting.APP_Open Then
                Dim dgv As DataGridView = DirectCast(sender, DataGridView)
                BildGroesseBerechnen(dgv)
                If dgv.Columns(e.Column.Index).Name.StartsWith("Grafik_") Then
                    For i As Integer = 0 To dgv.RowCount - 1
                        dgv.Rows(i).Height = dgv.RowTemplate.Height
                    Next
                    ' Example: a grid width of 800 and a picture width of 240 give (870 - 240) -
                    ' 121 = 509, so column 2 gets 254.5, stored as 254, and columns 3 and 5 get
                    ' 127.25, stored as 127. Setting these widths raises this event again for
                    ' columns 2, 3 and 5; then only BildGroesseBerechnen runs, as long as their
                    ' names do not start with Grafik_.
                    Dim restBreite As Double = (dgv.Width + 70 - PictureSize.Einzellauf.Breite) - (4 * Rand + 33.0)
                    dgv.Columns(1).MinimumWidth = 150
                    dgv.Columns(2).Width = restBreite / 2
                    dgv.Columns(3).Width = restBreite / 4
                    dgv.Columns(5).Width = restBreite / 4
                End If
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

#Region "Listengrid Aktionen - einfügen / löschen / sortieren / Position kopieren / anzeigen "

    ''' <summary>
    ''' Inserts an empty row at the given index and numbers it. The new-row placeholder itself is
    ''' refused.
    ''' </summary>
    Public Sub InsertDgvRow(dgv As DataGridView, row As Integer)
        Try
            If (Not row = dgv.NewRowIndex) Then
                dgv.SuspendLayout()
                dgv.Rows.Insert(row)
                ' Passing the inserted index lets ShowDgvRowNumber number just that row when the
                ' grid is sorted by another column.
                ShowDgvRowNumber(dgv, row)
                dgv.ResumeLayout()
                ResetLoadedList(dgv)
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub
    ''' <summary>
    ''' Deletes a data row and renumbers all rows. The new-row placeholder cannot be removed.
    ''' </summary>
    Public Sub RemoveDgvRow(dgv As DataGridView, row As Integer)
        Try
            If (Not row = dgv.NewRowIndex) Then
                dgv.SuspendLayout()
                dgv.Rows.RemoveAt(row)
                ShowDgvRowNumber(dgv)
                dgv.ResumeLayout()
                ResetLoadedList(dgv)
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Writes row numbers into the row headers and column 0. When unsorted or sorted by column 0,
    ''' rows are numbered by position, counting down for a descending sort: with four rows including
    ''' the placeholder, rows 0 to 2 get 3, 2, 1. When sorted by another column, an inserted row
    ''' alone gets RowCount - 1. Otherwise the grid is sorted by column 0, numbered 1 to n, and
    ''' re-sorted by the previous column and direction.
    ''' </summary>
    Public Sub ShowDgvRowNumber(dgv As DataGridView, Optional addedRow As Integer = -1)
        Try
            Dim count As String = Nothing
            ' Without a sorted column the index falls back to 0, so an unsorted grid takes the
            ' positional branch.
            Dim myIndex As Integer = If(dgv.SortedColumn IsNot Nothing, dgv.SortedColumn.Index, 0)
            Dim mySortOder As SortOrder = dgv.SortOrder

            dgv.SuspendLayout()

            If myIndex = 0 Then
                If mySortOder = SortOrder.Descending Then
                    For i As Integer = 0 To dgv.RowCount - 1
                        If Not dgv.Rows(i).Index = dgv.NewRowIndex Then
                            count = $"{dgv.RowCount - i - 1}"
                            dgv.Rows(i).HeaderCell.Value = count
                            dgv(0, i).Value = count
                        End If
                    Next
                Else
                    For i As Integer = 0 To dgv.RowCount - 1
                        If Not dgv.Rows(i).Index = dgv.NewRowIndex Then
                            count = $"{i + 1}"
                            dgv.Rows(i).HeaderCell.Value = count
                            dgv(0, i).Value = count
                        End If
                    Next
                End If
            Else
                If addedRow > -1 Then
                    'Restore row index Column
                    count = $"{(dgv.RowCount - 1).ToString}"
                    dgv.Rows(addedRow).HeaderCell.Value = count
                    dgv(0, addedRow).Value = count
                Else
                    'Keep the current Selected CellValue from the user to RestoreAfterSorting
                    dgv.Sort(dgv.Columns(0), System.ComponentModel.ListSortDirection.Ascending)
                    'Sorting add rows header
                    For i As Integer = 0 To dgv.RowCount - 1
                        If Not dgv.Rows(i).Index = dgv.NewRowIndex Then
                            count = $"{i + 1}"
                            dgv.Rows(i).HeaderCell.Value = count
                            dgv(0, i).Value = count
                        End If
                    Next
                    'Restore the previous sort order
                    If mySortOder = SortOrder.Descending Then
                        ' The direction comes from the SortOrder that was read before the
                        ' numbering sort.
                        dgv.Sort(dgv.Columns(myIndex), System.ComponentModel.ListSortDirection.Descending)
                    Else
                        dgv.Sort(dgv.Columns(myIndex), System.ComponentModel.ListSortDirection.Ascending)
                    End If
                End If
            End If

            ' Only the last number written is measured: the highest one in the addedRow and
            ' ascending paths, "1" after a descending pass. The headers grow to that width plus 30
            ' pixels and never shrink here.
            Dim headerSize As Size = TextRenderer.MeasureText(count, dgv.Font)
            If dgv.RowHeadersWidth < headerSize.Width + 30 Then dgv.RowHeadersWidth = headerSize.Width + 30
            dgv.ResumeLayout()
        Catch ex As Exception
            WriteError(ex.StackTrace, False, False)
        End Try
    End Sub

#End Region

#Region "DataError / Programmstarten / Eintrag Ändern"


    ''' <summary>
    ''' Handles only format errors: the cell is reset to 0 and the exception is suppressed. If even
    ''' that assignment fails, the cell and its row show "Error" and the exception is still
    ''' suppressed. Other errors and non-grid senders get the grid's default handling.
    ''' </summary>
    Public Sub Dgv_DataError(sender As Object, e As DataGridViewDataErrorEventArgs)

        ' Der Datagrid View
        Dim grid As DataGridView = TryCast(sender, DataGridView)

        If grid IsNot Nothing Then
            ' Die Exception prüfen und bei einem Formatfehler einen Text anzeigen
            If TypeOf e.Exception Is FormatException Then
                ' Die Datagridzelle warnen
                Dim cell As DataGridViewCell = grid(e.ColumnIndex, e.RowIndex)
                Try
                    cell.Value = CObj(0)
                    e.ThrowException = False
                Catch
                    grid.Rows(e.RowIndex).ErrorText = "Error"
                    cell.ErrorText = "Error"
                    ' die Exception ignorieren
                    e.ThrowException = False
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the position of the cell's value among its combo-box items, or -1 when the value is
    ''' not among them. A cell of any other type makes DirectCast throw.
    ''' </summary>
    Public Function GetDgvComboBoxCellSelectedIndex(dgvCell As DataGridViewCell) As Integer
        Dim cb As DataGridViewComboBoxCell = DirectCast(dgvCell, DataGridViewComboBoxCell)
        Return cb.Items.IndexOf(dgvCell.Value)
    End Function

#End Region

    ''' <summary>
    ''' Returns True when the pallet grid differs from the default-values file valDefault. It
    ''' returns False when they match, when LoadDefaultValuesPallet is off, the file is missing,
    ''' either side is empty, or an exception occurs.
    ''' </summary>
    Public Function ContentNotEqualsDefault(dgv As DataGridView, valDefault As String) As Boolean
        Dim ut As New StackTrace
        Dim fName As String = ut.GetFrame(0).GetMethod.Name

        Try
            'Funktion bei Schließen
            If APPSetting.LoadDefaultValuesPallet AndAlso File.Exists(valDefault) Then
                Dim uu As Integer = dgv.ColumnCount - 1
                ' Keys are "Value{row}_{column-1}" for column 1 up to the last column; column 0 is
                ' left out. Example: a grid of 2 rows and 3 columns yields Value0_0, Value0_1,
                ' Value1_0 and Value1_1.
                Dim newDict As New Dictionary(Of String, String)
                For i As Integer = 0 To dgv.RowCount - 1
                    For ii As Integer = 1 To uu
                        Dim k As String = $"Value{i}_{ii - 1}"
                        Dim val As Object = dgv(ii, i).FormattedValue
                        newDict.Add(k, val)
                    Next
                Next
                ' The file is read as lines of the form key=value.
                Dim oldDefaults As String() = GetFileContent(fName, valDefault, Nothing)
                'Check Values
                If newDict.Count > 0 AndAlso oldDefaults.Length > 0 Then
                    Dim sortedNewDict = newDict.OrderBy(Function(x) x.Key).ToDictionary(Function(k) k.Key, Function(v) v.Value)
                    ' Each line splits at its first "=", with the key before it and the value
                    ' after it, so values may themselves contain "=". Two lines with the same key
                    ' make ToDictionary throw, which ends in the Catch and returns False.
                    Dim sDict = oldDefaults.ToDictionary(Function(k) k.Split("="c)(0), Function(v) v.Substring(v.IndexOf("="c) + 1))
                    ' Only keys that start with "Value" and contain "_" are compared; other
                    ' entries in the file are ignored.
                    Dim oldDict = sDict.Where(Function(x) x.Key.StartsWith("Value") AndAlso x.Key.Contains("_")).OrderBy(Function(x) x.Key).ToDictionary(Function(k) k.Key, Function(v) v.Value)
                    ' More grid values than stored ones, for example after rows were added, count
                    ' as a difference at once.
                    If newDict.Count > oldDict.Count Then Return True
                    ' Stored values for cells the grid does not have are dropped before comparing.
                    ' Both sides are sorted by key, so keys and values are compared position by
                    ' position.
                    Dim oldFiltered = oldDict.Where(Function(x) sortedNewDict.Keys.Contains(x.Key)).ToDictionary(Function(k) k.Key, Function(v) v.Value)
                    Dim sameKeys As Boolean = sortedNewDict.Select(Function(k) k.Key).SequenceEqual(oldFiltered.Select(Function(k) k.Key))
                    Dim sameValues As Boolean = sortedNewDict.Select(Function(k) k.Value).SequenceEqual(oldFiltered.Select(Function(d) d.Value))
                    ' A grid key missing from the file makes oldFiltered shorter, so the key
                    ' sequences differ; any changed value makes the value sequences differ.
                    If (Not sameKeys) OrElse (Not sameValues) Then Return True
                End If
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Lets only the digits 0 to 9 and Backspace through. Every other character is marked handled
    ''' and never reaches the text box, so minus signs and decimal separators are rejected too.
    ''' </summary>
    Public Sub DigitsOnly_KeyPress(sender As Object, e As KeyPressEventArgs)
        If e.KeyChar = vbBack Then Exit Sub
        Dim key As Integer = Asc(e.KeyChar)
        ' Nur Millimeter
        ' 8 = Backspace
        ' 48-57 = Ziffern 0-9
        If key = 8 OrElse (key >= 48 AndAlso key <= 57) Then
        Else
            e.Handled = True
        End If
    End Sub

#End Region
#End Region

End Module
