Imports System.Runtime.CompilerServices

''' <summary>
''' Shared helpers for the main form's measurement-program grids. They size columns and rows to the
''' current tab, load and clear program lists from semicolon-separated files, style the grids, place
''' preview pictures and accept dropped program files and pictures. Most routines branch on the
''' selected tab's localized caption or on which of the main form's grids they were given, so each
''' grid keeps its own column names while sharing the same logic. Picture sizes stored by
''' BildGroesseBerechnen feed the row heights that GridBreiteHoeheSetzen and the column-width
''' handler apply. Every routine that edits a list ends in ResetLoadedList, and most wrap their work
''' in SuspendLayout/ResumeLayout and log exceptions through Mdl_ErrorLog instead of rethrowing.
''' </summary>
Partial Module MdlDGV

    ''' <summary>
    ''' Pixel width of the multi-run check column, also subtracted from the room left over for the
    ''' program and path columns.
    ''' </summary>
    Const Rand As Integer = 22
    ''' <summary>
    ''' Row text colour picked while an imported list is parsed; it is module-level scratch shared
    ''' by the three import branches.
    ''' </summary>
    Dim TextFarbe As Color 'Setzt die Farbe der Programmtexte im Datagridview
    ''' <summary>
    ''' Locked flag read from the optional fifth field of an imported line; a value of 1 selects the
    ''' locked colour.
    ''' </summary>
    Dim Gesperrt As Integer
#Region "Breiten und Höhen des Datagridviews an Bildschirmauflösung anpassen"


    ''' <summary>
    ''' Lays out the grids of whichever tab is selected, matching the tab caption against the
    ''' localized names in Lng.Registerkarten, so a tab with any other caption is left untouched. A
    ''' tab width of zero or less returns at once, before any grid is resized.
    ''' </summary>
    Sub GridBreiteHoeheSetzen()
        Try
            If My.Forms.m_FrmHaupt Is Nothing Then Return
            Dim dgv As System.Windows.Forms.DataGridView = Nothing
            Dim SpBreite As Integer
            ' Horizontal gap subtracted from the tab width; half of it becomes the left offset so
            ' the grid sits centred.
            Dim SpRand As Integer = 9
            Dim tBreite As Integer
            Dim tmp As Integer
            Select Case FrmHaupt.RegisterKarten.SelectedTab.Text
                Case Lng.Registerkarten(1)
                    tBreite = FrmHaupt.EinzelllaufRegister.Width

                    If tBreite <= 0 Then Return
                    dgv = FrmHaupt.dgvMessauftragEinzell
                    dgv.SuspendLayout()
                    dgv.Width = tBreite - SpRand
                    dgv.Columns("Nummer_Einzell").Width = 30
                    dgv.Columns("Nummer_Einzell").Visible = False
                    dgv.Columns("Grafik_Einzell").MinimumWidth = 150
                    ' The picture column takes the width stored by BildGroesseBerechnen, and the
                    ' text columns share what is left.
                    dgv.Columns("Grafik_Einzell").Width = PictureSize.Einzellauf.Breite

                    ' Example: grid width 1000 and picture width 200 give 1000 + 70 - 200 - 121 =
                    ' 749, so program and barcode get 749/4 = 187.25 and the path column gets
                    ' 374.5, each rounded on assignment to Integer (187 and 374).
                    tmp = (dgv.Width + 70 - PictureSize.Einzellauf.Breite) - 121

                    dgv.Columns("Programm_Einzell").Width = tmp / 4
                    dgv.Columns("Pfad_Einzell").Width = tmp / 2
                    dgv.Columns("Barcode_Einzell").Width = tmp / 4

                    ' Every row takes the picture height so the previews are not clipped. The row
                    ' header width is recalculated on every pass, so the last zero-based index
                    ' decides it: with 12 rows, the width of "11" plus 30.
                    For i As Integer = 0 To dgv.RowCount - 1
                        dgv.Rows.Item(i).Height = PictureSize.Einzellauf.Hoehe
                        dgv.RowHeadersWidth = TextRenderer.MeasureText(CStr(i), dgv.Font).Width + 30
                    Next

                    dgv.ResumeLayout()

                Case Lng.Registerkarten(2)
                    tBreite = FrmHaupt.MehrfacheLaufRegister.Width
                    If tBreite <= 0 Then Return
                    dgv = FrmHaupt.dgvMessauftragMehrfachlauf
                    dgv.SuspendLayout()
                    dgv.Width = tBreite - SpRand
                    dgv.Left = SpRand / 2
                    dgv.Columns("Nummer_Mehrfach").Width = 30
                    dgv.Columns("Nummer_Mehrfach").Visible = False
                    dgv.Columns("Freigabe_Mehrfach").Width = 80
                    dgv.Columns("Kommentar_Mehrfach").Width = 200
                    dgv.Columns("ColCheck").Width = Rand

                    ' Fixed widths are read back from the columns so the remaining share below
                    ' uses exactly what was applied.
                    Dim tBr1 As Integer = dgv.Columns("Nummer_Mehrfach").Width
                    Dim tBr2 As Integer = dgv.Columns("Freigabe_Mehrfach").Width
                    Dim tBr3 As Integer = dgv.Columns("Kommentar_Mehrfach").Width

                    ' Program gets 35 % and path 65 % of the remaining width. Example: width 1000
                    ' leaves 1000 - 30 - 80 - 200 - 22 - 44 = 624, so program 218.4 minus the
                    ' grid's right margin and path 405.6, rounded to 406.
                    dgv.Columns("Programm_Mehrfach").Width = ((dgv.Width - tBr1 - tBr2 - tBr3 - Rand - 44) * 0.35) - dgv.Margin.Right
                    dgv.Columns("Pfad_Mehrfach").Width = (dgv.Width - tBr1 - tBr2 - tBr3 - Rand - 44) * 0.65
                    dgv.ResumeLayout()

                    ' The same tab also hosts the list grid, which follows the single-run layout
                    ' with the multi-run picture size.
                    dgv = FrmHaupt.dgvMessauftragListen
                    dgv.SuspendLayout()
                    dgv.Width = tBreite - SpRand
                    dgv.Left = SpRand / 2
                    dgv.Columns("Nummer_Liste").Width = 30
                    dgv.Columns("Nummer_Liste").Visible = False
                    dgv.Columns("Grafik_Liste").MinimumWidth = 150
                    dgv.Columns("Grafik_Liste").Width = PictureSize.Mehrfachlauf.Breite

                    tmp = (dgv.Width + 70 - PictureSize.Mehrfachlauf.Breite) - 121

                    dgv.Columns("Liste_Liste").Width = tmp / 4
                    dgv.Columns("Pfad_Liste").Width = tmp / 2
                    dgv.Columns("Barcode_Liste").Width = tmp / 4

                    For i As Integer = 0 To dgv.RowCount - 1
                        dgv.Rows.Item(i).Height = PictureSize.Mehrfachlauf.Hoehe
                        dgv.RowHeadersWidth = TextRenderer.MeasureText(CStr(i), dgv.Font).Width + 30
                    Next
                    dgv.ResumeLayout()

                ' The pallet tab stacks its controls vertically under the start-offset group box,
                ' so the order matters: the multi-pallet table is placed first, the assignment
                ' grid goes below it, and the program-list grid goes below the display-mode group.
                Case Lng.Registerkarten(17) 'Palettenlauf Programmliste
                    Dim tPal As TabPage = FrmHaupt.PalettenLaufRegister
                    Dim grb_StartOffsets As GroupBox = FrmHaupt.grb_StartOffsets
                    Dim rb_MultiPallet As RadioButton = FrmHaupt.RbMultiPallet
                    tBreite = tPal.Width
                    If tBreite <= 0 Then Return
                    dgv = Nothing
                    With FrmHaupt.TlpMultiPallet
                        .Left = SpRand / 2
                        .Top = grb_StartOffsets.Bottom + (.Margin.Top * 2)
                        .Width = tBreite - SpRand

                        ' Only in multi-pallet mode does the helper resize the table to fit its
                        ' grid; otherwise its height stays as it was.
                        If rb_MultiPallet.Checked Then PalletRun.Mdl_MultiPalletHelper.TlpMultiPalletHeight(FrmHaupt.TlpMultiPallet, FrmHaupt.DgvMultiPallet)

                    End With


                    dgv = FrmHaupt.dgvFictureAssignment
                    dgv.SuspendLayout()
                    dgv.Left = SpRand / 2
                    ' In multi-pallet mode the assignment grid moves below the table; otherwise it
                    ' takes the table's place under the start-offset group.
                    If rb_MultiPallet.Checked Then
                        dgv.Top = FrmHaupt.TlpMultiPallet.Bottom + (dgv.Margin.Top * 2)
                    Else
                        dgv.Top = grb_StartOffsets.Bottom + (dgv.Margin.Top * 2)
                    End If

                    dgv.Width = tBreite - SpRand
                    ' Stretches the grid to 10 pixels above the tab's bottom edge.
                    dgv.Height = tPal.Bottom - dgv.Top - 10
                    dgv.ResumeLayout()

                    dgv = FrmHaupt.dgvMessauftragListenPalettenlauf
                    dgv.SuspendLayout()
                    dgv.Left = SpRand / 2
                    dgv.Top = FrmHaupt.grpAnzeigemodusPalettenlauf.Bottom + (dgv.Margin.Top * 2)
                    dgv.Width = tBreite - SpRand
                    ' Fills the rest of the tab, less the grid's bottom margin.
                    dgv.Height = (tPal.Bottom - dgv.Top) - dgv.Margin.Bottom
                    dgv.Columns("Nummer_Liste").Width = 30
                    dgv.Columns("Nummer_Liste").Visible = False
                    dgv.Columns("Grafik_Liste").MinimumWidth = 150
                    dgv.Columns("Grafik_Liste").Width = PictureSize.Palettenlauf.Breite

                    tmp = (dgv.Width + 70 - PictureSize.Palettenlauf.Breite) - 121

                    dgv.Columns("Programm_Liste").Width = tmp / 4
                    dgv.Columns("Pfad_Liste").Width = tmp / 2
                    dgv.Columns("Barcode_Liste").Width = tmp / 4
                    ' Path text is left-aligned here; this is the only grid where the alignment is
                    ' set in this routine.
                    dgv.Columns("Pfad_Liste").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft

                    For i As Integer = 0 To dgv.RowCount - 1
                        dgv.Rows.Item(i).Height = PictureSize.Palettenlauf.Hoehe
                        dgv.RowHeadersWidth = TextRenderer.MeasureText(CStr(i), dgv.Font).Width + 30
                    Next
                    dgv.ResumeLayout()
            End Select
        Catch ex As Exception
            ' Errors are only logged, so a missing column name leaves the layout partly applied.
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub
#End Region

#Region "Programmliste bearbeiten"

    ''' <summary>
    ''' Lets the user pick a list file for the current tab and rebuilds that tab's grid from it.
    ''' Each line is split on ';' into program, path, barcode and picture path, with an optional
    ''' fifth locked flag. The main form is hidden while the dialog is open.
    ''' </summary>
    Sub SchaltflaecheImportieren()

        Dim myStackTrace As New StackTrace
        ' Frame 0 is this method, so its own name is passed to GetFileContent.
        Dim myMehode As String = myStackTrace.GetFrame(0).GetMethod.Name

        Try
            FrmHaupt.Visible = False
            Dim dgv As DataGridView = Nothing
            Dim tmpFilter As String = String.Empty
            ' The file extension filter and the target grid both follow from the tab caption: .SIN
            ' for single runs, .SIM for multiple runs, .SIP for pallet runs.
            Select Case FrmHaupt.RegisterKarten.SelectedTab.Text
                Case Lng.Registerkarten(1)
                    tmpFilter = Lng.SpeichernLadenMenu(2) & " (*.SIN)|*.SIN||"
                    dgv = FrmHaupt.dgvMessauftragEinzell
                Case Lng.Registerkarten(2)
                    tmpFilter = Lng.SpeichernLadenMenu(2) & " (*.SIM)|*.SIM||"
                    dgv = FrmHaupt.dgvMessauftragListen
                Case Lng.Registerkarten(17)
                    dgv = FrmHaupt.dgvMessauftragListenPalettenlauf
                    tmpFilter = Lng.SpeichernLadenMenu(2) & " (*.SIP)|*.SIP||"
            End Select

            ' Starts in the configured list folder, and RestoreDirectory puts the working
            ' directory back after the dialog closes.
            Using dlg As New OpenFileDialog With
                {
                    .InitialDirectory = Listenpfad,
                    .RestoreDirectory = True,
                    .Filter = tmpFilter,
                    .FileName = "",
                    .Multiselect = False
                }

            Dim dlgResult As DialogResult = dlg.ShowDialog()
            If dlgResult = DialogResult.OK Then
                Select Case FrmHaupt.RegisterKarten.SelectedTab.Text
                    Case Lng.Registerkarten(1)
                        ' A freshly loaded list counts as unchanged, and the program filter box is
                        ' emptied so every loaded row is shown.
                        GeladeneListeGeaendert = False
                        FrmHaupt.tbx_PPFilter.Text = ""
                        Dim inhalt() As String = GetFileContent(myMehode, dlg.FileName, Nothing)
                        ' An empty file leaves the grid and the remembered list path as they were.
                        If inhalt.Count > 0 Then
                            dgv.SuspendLayout()
                            ' Cuts the grid back to its single row before refilling.
                            dgv.RowCount = 1
                            Dim zeilencounter As Integer
                            For Each row As String In inhalt
                                Dim col() As String = row.Split(";")
                                ' Each line first adds a row and then fills the row just before
                                ' the last one. Example: for the first line RowCount becomes 2,
                                ' the counter becomes 1, and row 0 is filled and numbered "1".
                                dgv.RowCount += 1
                                zeilencounter += 1
                                Dim rowNumber = String.Format("{0}", zeilencounter)
                                dgv.Rows(zeilencounter - 1).HeaderCell.Value = rowNumber
                                dgv.RowHeadersWidth = TextRenderer.MeasureText(rowNumber, dgv.Font).Width + 30
                                dgv.Item(0, zeilencounter - 1).Value = zeilencounter
                                dgv.Item("Programm_Einzell", zeilencounter - 1).Value = col(0)
                                dgv.Item("Pfad_Einzell", zeilencounter - 1).Value = col(1)
                                dgv.Item("Barcode_Einzell", zeilencounter - 1).Value = col(2)
                                dgv.Item("BildPfad_Einzell", zeilencounter - 1).Value = col(3)
                                ' Only lines with exactly five fields can be locked; a flag of 1
                                ' selects FarbeGesperrt, and any other value or a four-field line
                                ' selects FarbeFrei.
                                If col.Length = 5 Then
                                    Gesperrt = CInt(col(4))
                                    TextFarbe = IIf(Gesperrt = 1, APPSetting.FarbeGesperrt, APPSetting.FarbeFrei)
                                Else
                                    TextFarbe = APPSetting.FarbeFrei
                                End If
                                dgv.Rows(zeilencounter - 1).DefaultCellStyle.ForeColor = TextFarbe
                                ' An existing picture is shown scaled to width 200. Otherwise
                                ' Start.jpg from the application folder is shown, and the path
                                ' text from the file stays in the hidden path cell.
                                If IO.File.Exists(col(3)) Then
                                    CType(dgv.Item("Grafik_Einzell", zeilencounter - 1), DataGridViewImageCell).Value = mdlFunktionenBerechnungen.PicResizeByWidth(col(3), 200)
                                    dgv.Item("BildPfad_Einzell", zeilencounter - 1).Value = col(3)
                                Else
                                    dgv.Item("Grafik_Einzell", zeilencounter - 1).Value = Image.FromFile(APPAdresse & "Start.jpg")
                                End If
                            Next
                            dgv.ResumeLayout()
                            ' Remembers the loaded file so the window title can show it.
                            APPSetting.GeladeneListe.Einzellauf = dlg.FileName
                            FrmHaupt.SchowTitle()
                        End If

                    ' The multiple-run tab loads into the list grid, whose first text column is
                    ' Liste_Liste instead of a program column.
                    Case Lng.Registerkarten(2)
                        GeladeneListeListeGeaendert = False
                        Dim inhalt() As String = GetFileContent(myMehode, dlg.FileName, Nothing)
                        If inhalt.Count > 0 Then
                            dgv.SuspendLayout()
                            dgv.RowCount = 1
                            Dim zeilencounter As Integer
                            For Each row As String In inhalt
                                Dim col() As String = row.Split(";")
                                dgv.RowCount += 1
                                zeilencounter += 1
                                Dim rowNumber = String.Format("{0}", zeilencounter)
                                dgv.Rows(zeilencounter - 1).HeaderCell.Value = rowNumber
                                dgv.RowHeadersWidth = TextRenderer.MeasureText(rowNumber, dgv.Font).Width + 30
                                dgv.Item(0, zeilencounter - 1).Value = zeilencounter
                                dgv.Item("Liste_Liste", zeilencounter - 1).Value = col(0)
                                dgv.Item("Pfad_Liste", zeilencounter - 1).Value = col(1)
                                dgv.Item("Barcode_Liste", zeilencounter - 1).Value = col(2)
                                dgv.Item("BildPfad_Liste", zeilencounter - 1).Value = col(3)
                                If col.Length = 5 Then
                                    Gesperrt = CInt(col(4))
                                    TextFarbe = IIf(Gesperrt = 1, APPSetting.FarbeGesperrt, APPSetting.FarbeFrei)
                                Else
                                    TextFarbe = APPSetting.FarbeFrei
                                End If
                                dgv.Rows(zeilencounter - 1).DefaultCellStyle.ForeColor = TextFarbe
                                If IO.File.Exists(col(3)) Then
                                    CType(dgv.Item("Grafik_Liste", zeilencounter - 1), DataGridViewImageCell).Value = mdlFunktionenBerechnungen.PicResizeByWidth(col(3), 200)
                                    dgv.Item("BildPfad_Liste", zeilencounter - 1).Value = col(3)
                                Else
                                    dgv.Item("Grafik_Liste", zeilencounter - 1).Value = Image.FromFile(APPAdresse & "Start.jpg")
                                End If
                            Next
                            dgv.ResumeLayout()
                            APPSetting.GeladeneListe.Mehrfachlauf.Liste = dlg.FileName
                            FrmHaupt.SchowTitle()
                        End If

                    ' The pallet tab uses the same parsing, filling the pallet program-list grid
                    ' and remembering the file as the pallet list.
                    Case Lng.Registerkarten(17)
                        GeladenePalettenlaufProgrammListeGeaendert = False
                        Dim inhalt() As String = GetFileContent(myMehode, dlg.FileName, Nothing)
                        If inhalt.Count > 0 Then
                            dgv.SuspendLayout()
                            dgv.RowCount = 1
                            Dim zeilencounter As Integer
                            For Each row As String In inhalt
                                Dim col() As String = row.Split(";")
                                dgv.RowCount += 1
                                zeilencounter += 1
                                Dim rowNumber = String.Format("{0}", zeilencounter)
                                dgv.Rows(zeilencounter - 1).HeaderCell.Value = rowNumber
                                dgv.RowHeadersWidth = TextRenderer.MeasureText(rowNumber, dgv.Font).Width + 30
                                dgv.Item(0, zeilencounter - 1).Value = zeilencounter
                                dgv.Item("Programm_Liste", zeilencounter - 1).Value = col(0)
                                dgv.Item("Pfad_Liste", zeilencounter - 1).Value = col(1)
                                dgv.Item("Barcode_Liste", zeilencounter - 1).Value = col(2)
                                dgv.Item("BildPfad_Liste", zeilencounter - 1).Value = col(3)
                                If col.Length = 5 Then
                                    Gesperrt = CInt(col(4))
                                    TextFarbe = IIf(Gesperrt = 1, APPSetting.FarbeGesperrt, APPSetting.FarbeFrei)
                                Else
                                    TextFarbe = APPSetting.FarbeFrei
                                End If
                                dgv.Rows(zeilencounter - 1).DefaultCellStyle.ForeColor = TextFarbe
                                If IO.File.Exists(col(3)) Then
                                    CType(dgv.Item("Grafik_Liste", zeilencounter - 1), DataGridViewImageCell).Value = mdlFunktionenBerechnungen.PicResizeByWidth(col(3), 200)
                                    dgv.Item("BildPfad_Liste", zeilencounter - 1).Value = col(3)
                                Else
                                    dgv.Item("Grafik_Liste", zeilencounter - 1).Value = Image.FromFile(APPAdresse & "Start.jpg")
                                End If
                            Next
                            dgv.ResumeLayout()
                            APPSetting.GeladeneListe.Palettenlauf = dlg.FileName
                            FrmHaupt.SchowTitle()
                        End If
                End Select
            End If
            End Using
            ' Shows the form again after the dialog is closed or cancelled.
            FrmHaupt.Visible = True
        Catch ex As Exception
            FrmHaupt.Visible = True
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Empties the current tab's list down to one blank row and forgets the loaded file, so the
    ''' title no longer names a list. Each tab resets its own change flag.
    ''' </summary>
    Public Sub EinzellprogrammListe()
        Try
            FrmHaupt.Visible = False
            Select Case FrmHaupt.RegisterKarten.SelectedTab.Text
                Case Lng.Registerkarten(1)
                    GeladeneListeGeaendert = False
                    With FrmHaupt.dgvMessauftragEinzell
                        .RowCount = 1
                        .Rows(0).Cells("Pfad_Einzell").Value = ""
                        .Rows(0).Cells("Programm_Einzell").Value = ""
                        .Rows(0).Cells("Pfad_Einzell").Value = ""
                        .Rows(0).Cells("Barcode_Einzell").Value = ""
                        .Rows(0).Cells("BildPfad_Einzell").Value = ""
                    End With
                    FrmHaupt.tbx_PPFilter.Text = ""
                    APPSetting.GeladeneListe.Einzellauf = ""
                Case Lng.Registerkarten(2)
                    GeladeneListeListeGeaendert = False
                    With FrmHaupt.dgvMessauftragListen
                        .RowCount = 1
                        .Rows(0).Cells("Pfad_Liste").Value = ""
                        .Rows(0).Cells("Liste_Liste").Value = ""
                        .Rows(0).Cells("Pfad_Liste").Value = ""
                        .Rows(0).Cells("Barcode_Liste").Value = ""
                        .Rows(0).Cells("BildPfad_Liste").Value = ""
                    End With
                    APPSetting.GeladeneListe.Mehrfachlauf.Liste = ""
                Case Lng.Registerkarten(17)
                    GeladenePalettenlaufProgrammListeGeaendert = False
                    With FrmHaupt.dgvMessauftragListenPalettenlauf
                        .RowCount = 1
                        .Rows(0).Cells("Pfad_Liste").Value = ""
                        .Rows(0).Cells("Programm_Liste").Value = ""
                        .Rows(0).Cells("Pfad_Liste").Value = ""
                        .Rows(0).Cells("Barcode_Liste").Value = ""
                        .Rows(0).Cells("BildPfad_Liste").Value = ""
                    End With
                    APPSetting.GeladeneListe.Palettenlauf = ""
            End Select
            FrmHaupt.Visible = True
            FrmHaupt.SchowTitle()
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

#End Region

#Region "Datagridview formatieren"
    ''' <summary>
    ''' Applies the shared dark theme and Open Sans fonts to a grid. It returns True when every
    ''' setting was applied and False after a logged error.
    ''' </summary>
    Public Function DgvFormat(ByRef dgv As DataGridView) As Boolean
        Try
            With dgv
                .CellBorderStyle = DataGridViewCellBorderStyle.Single
                .EnableHeadersVisualStyles = False
                .BorderStyle = BorderStyle.None
                .ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.None
                .RowHeadersBorderStyle = DataGridViewHeaderBorderStyle.None
                ' The same background colour is passed to RecolorImage2 in ShowImageFromFile.
                .DefaultCellStyle.BackColor = Color.FromArgb(31, 56, 63)
                ' With no NullValue, empty cells draw nothing instead of a default placeholder.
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
                .Font = New System.Drawing.Font("Open Sans", 8.25!, System.Drawing.FontStyle.Regular)
                .AlternatingRowsDefaultCellStyle.Font = New System.Drawing.Font("Open Sans", 8.25!, System.Drawing.FontStyle.Regular)
                .ColumnHeadersDefaultCellStyle.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular)
                .DefaultCellStyle.Font = New System.Drawing.Font("Open Sans", 8.25!, System.Drawing.FontStyle.Regular)
                .RowHeadersDefaultCellStyle.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular)
                .RowsDefaultCellStyle.Font = New System.Drawing.Font("Open Sans", 8.25!, System.Drawing.FontStyle.Regular)
                .RowTemplate.DefaultCellStyle.Font = New System.Drawing.Font("Open Sans", 8.25!, System.Drawing.FontStyle.Regular)
            End With
            Return True
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
        Return False
    End Function
#End Region

#Region "Höhe von Bildeinträgen im Datagridview"

    ''' <summary>
    ''' Derives preview size from the picture column (index 1): the row height is two thirds of its
    ''' width, and the size is stored under the tab that owns the grid. Example: width 150 gives
    ''' height 100.
    ''' </summary>
    Public Sub BildGroesseBerechnen(dgv As DataGridView)
        Try
            dgv.RowTemplate.Height = dgv.Columns(1)?.Width / 1.5
            ' Matches the grid's direct parent caption, so a grid nested in another container
            ' matches none of the cases and only the row template changes.
            Select Case dgv.Parent.Text
                Case Lng.Registerkarten(1)
                    PictureSize.Einzellauf.Breite = dgv.Columns(1)?.Width
                    PictureSize.Einzellauf.Hoehe = dgv.Columns(1)?.Width / 1.5

                Case Lng.Registerkarten(2)
                    PictureSize.Mehrfachlauf.Breite = dgv.Columns(1)?.Width
                    PictureSize.Mehrfachlauf.Hoehe = dgv.Columns(1)?.Width / 1.5

                Case Lng.Registerkarten(17)
                    PictureSize.Palettenlauf.Breite = dgv.Columns(1)?.Width
                    PictureSize.Palettenlauf.Hoehe = dgv.Columns(1)?.Width / 1.5

            End Select
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

#End Region

#Region "Bild einfügen, löschen und Ansichtseinstellung"

    ''' <summary>
    ''' Loads a picture file into cell (col, row) and returns True once a supported picture type has
    ''' been handled. It returns False for a missing file, a file that fails the size check, another
    ''' extension, or an error.
    ''' </summary>
    Public Function ShowImageFromFile(dgv As DataGridView, col As Integer, row As Integer, imgFile As String, Optional result As Integer = -1) As Boolean
        Dim showClampingNumber As Boolean = True
        Try
            dgv.SuspendLayout()
            If IO.File.Exists(imgFile) Then
                ' Only files that GroesseNichtUeberschritten accepts are loaded.
                If mdlFunktionenBerechnungen.GroesseNichtUeberschritten(imgFile) Then
                    Select Case IO.Path.GetExtension(imgFile).ToUpper
                        Case ".JPG", ".JPEG", ".BMP", ".PNG"
                            Dim anzeigeZelle As New DataGridViewImageCell
                            ' If the cell cannot be fetched or is not an image cell, the detached
                            ' new cell is used instead, so its layout and tag settings never reach
                            ' the grid.
                            Try
                                anzeigeZelle = dgv.Item(col, row)
                            Catch ex As Exception
                            End Try

                            anzeigeZelle.ImageLayout = DataGridViewImageCellLayout.Stretch
                            Dim anzeigeBild As Image

                            anzeigeBild = mdlFunktionenBerechnungen.GetImageFromFile(imgFile)

                            ' Any result of 0 or above recolours the picture from the grid
                            ' background colour to a second colour before it is shown.
                            If result > -1 Then
                                anzeigeBild = mdlFunktionenBerechnungen.RecolorImage2(anzeigeBild, Color.FromArgb(31, 56, 63), Color.FromArgb(76, 105, 116))

                            End If
                            ' The tag holds the file name without its extension.
                            anzeigeZelle.Tag = IO.Path.GetFileNameWithoutExtension(imgFile)

                            ' When clamping numbers are enabled, WriteClampNum receives the
                            ' picture and handles the cell; otherwise the picture is written
                            ' directly, but only for a valid cell index.
                            Select Case APPSetting.ShowClampingNumber
                                Case showClampingNumber
                                    mdlFunktionenBerechnungen.WriteClampNum(dgv, row, col, False, anzeigeBild)
                                Case Else
                                    If col > -1 And row > -1 Then
                                        anzeigeZelle.Value = anzeigeBild

                                    End If
                            End Select

                            Return True
                    End Select
                End If
            End If
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        Finally
            ' Runs on every path, including the early Return, so each SuspendLayout gets its
            ' matching ResumeLayout.
            dgv.ResumeLayout()
        End Try
        Return False
    End Function

#End Region

#Region "Unterstützung von Drag Drop"

    ''' <summary>
    ''' Turns file dropping on or off for each grid. The handlers are always removed first, so
    ''' repeated calls never attach them twice. The multi-run grid accepts drops regardless of
    ''' Freigabe, other grids need it, and ProgrammAuswahlSperren disables dropping on all of them.
    ''' </summary>
    Sub UseDragDrop(dgvLst As DataGridView())
        Try
            If dgvLst IsNot Nothing AndAlso dgvLst.Count > 0 Then
                For Each dgv As DataGridView In dgvLst
                    RemoveHandler dgv.DragDrop, AddressOf Dgv_DragDrop
                    RemoveHandler dgv.DragEnter, AddressOf Control_DragEnter
                    Dim allowDrop As Boolean = True
                    If dgv IsNot FrmHaupt.dgvMessauftragMehrfachlauf Then allowDrop = Freigabe
                    If APPSetting.ProgrammAuswahlSperren Then allowDrop = False
                    dgv.AllowDrop = allowDrop
                    If allowDrop Then
                        AddHandler dgv.DragDrop, AddressOf Dgv_DragDrop
                        AddHandler dgv.DragEnter, AddressOf Control_DragEnter
                    End If
                Next
            End If
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Handles dropped files. A single picture goes onto the row under the cursor; otherwise .PRG
    ''' files, including those found in dropped folders, are appended as rows.
    ''' </summary>
    Sub Dgv_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
        Try
            Dim TmpDgv As DataGridView = TryCast(sender, DataGridView)
            If sender IsNot TmpDgv Then Exit Sub
            ' Without Freigabe only the multi-run grid accepts drops, which repeats the rule from
            ' UseDragDrop.
            If Freigabe = False AndAlso TmpDgv IsNot FrmHaupt.dgvMessauftragMehrfachlauf Then Exit Sub

            Dim list() As String = e.Data.GetData(DataFormats.FileDrop)

            If list.Count <= 0 Then Exit Sub
            Dim allowedImgTypes As String() = New String() {".JPG", ".JPEG", ".PNG", ".BMP"}
            Dim files As IEnumerable(Of String)
            Dim prgFiles As New List(Of String)
            ' The picture path applies only when exactly one item was dropped and it has a picture
            ' extension, compared in upper case. The multi-run grid ignores picture drops.
            If list.Count <= 1 AndAlso allowedImgTypes.Contains(IO.Path.GetExtension(list(0).ToUpper)) Then
                If TmpDgv Is FrmHaupt.dgvMessauftragMehrfachlauf Then Return
                Dim point = TmpDgv.PointToClient(New Point(e.X, e.Y))
                Dim rowIndex As Integer = TmpDgv.HitTest(point.X, point.Y).RowIndex
                ' The hit-test row must be a real data row; the last row and hits outside any row
                ' (-1) are ignored.
                If rowIndex > -1 AndAlso rowIndex < TmpDgv.RowCount - 1 Then PictureToDgv(TmpDgv, rowIndex, list(0).ToString)
                Exit Sub
            End If
            ' The list grid takes pictures but never program files.
            If TmpDgv Is FrmHaupt.dgvMessauftragListen Then Exit Sub

            For Each item As String In list
                If IsDirectory(item) Then
                    ' Folders are searched recursively for .PRG files, and dropped files are kept
                    ' only if their extension is .PRG in any letter case.
                    files = mdlFunktionenBerechnungen.GetFilesByExtension(item, ".PRG", IO.SearchOption.AllDirectories)
                    If files IsNot Nothing AndAlso files.Count > 0 Then
                        prgFiles.AddRange(files)
                    End If
                Else
                    If IO.Path.GetExtension(item).Equals(".PRG", StringComparison.OrdinalIgnoreCase) Then
                        prgFiles.Add(item)
                    End If
                End If
            Next


            If prgFiles.Count > 0 Then
                RoutinesToDgv(TmpDgv, prgFiles.ToArray)
            End If
        Catch ex As Exception
            ' A failed drop reports no effect to the drag source and is logged.
            e.Effect = DragDropEffects.None
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Only file drops get the Copy effect; any other data keeps the default None, so DragDrop is
    ''' never raised for it.
    ''' </summary>
    Sub Control_DragEnter(ByVal sender As Object, ByVal e As DragEventArgs)
        If (e.Data.GetDataPresent(DataFormats.FileDrop)) Then e.Effect = DragDropEffects.Copy
    End Sub

    ''' <summary>
    ''' IsDirectory reports whether a path exists and is a folder; because GetAttributes throws for
    ''' a path that does not exist, such a path ends in the empty Catch and returns False, as does
    ''' Nothing.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Public Function IsDirectory(sPath As String) As Boolean
        Try
            Return (sPath IsNot Nothing AndAlso (System.IO.File.GetAttributes(sPath) And System.IO.FileAttributes.Directory) = System.IO.FileAttributes.Directory)
        Catch ex As Exception
        End Try
        Return False
    End Function


    ''' <summary>
    ''' Appends one row per program path before the last row. The file name goes into the grid's
    ''' program column and the folder, with a trailing backslash, into the column to its right.
    ''' </summary>
    Sub RoutinesToDgv(dgv As DataGridView, routines As String())
        Try
            Dim vFarbe As Color = APPSetting.FarbeFrei
            ' The index of the last row is where the first appended row lands, because Rows.Add
            ' inserts in front of it.
            Dim x1 As Integer = dgv.RowCount - 1
            Dim tCol As Integer
            dgv.SuspendLayout()

            Select Case True
                Case dgv Is FrmHaupt.dgvMessauftragEinzell
                    tCol = dgv.Columns("Programm_Einzell").Index

                Case dgv Is FrmHaupt.dgvMessauftragMehrfachlauf
                    tCol = dgv.Columns("Programm_Mehrfach").Index
                    ' Programs added to the multi-run grid take the measuring colour; the other
                    ' grids use the free colour.
                    vFarbe = APPSetting.FarbeMessen

                Case dgv Is FrmHaupt.dgvMessauftragListenPalettenlauf
                    tCol = dgv.Columns("Programm_Liste").Index

            End Select

            For y As Integer = 0 To routines.Count - 1
                dgv.Rows.Add()
                ' Column 0 holds the 1-based number as text. Example: a grid with two filled rows
                ' has RowCount 3, so the appended rows get "3", "4" and so on.
                dgv.Item(0, x1 + y).Value = (x1 + y + 1).ToString
                dgv.Item(tCol, x1 + y).Value = IO.Path.GetFileName(routines(y))
                dgv.Item(tCol + 1, x1 + y).Value = IO.Path.GetDirectoryName(routines(y)) & "\"

                dgv.Rows(x1 + y).DefaultCellStyle.ForeColor = vFarbe
            Next
            dgv.ResumeLayout()
            ResetLoadedList(dgv)
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Puts a dropped picture into the preview column (1) and its path into column 4 of a real data
    ''' row, asking before an existing path is replaced.
    ''' </summary>
    Sub PictureToDgv(dgv As DataGridView, row As Integer, picFile As String)
        Try
            If row > -1 AndAlso row < dgv.RowCount - 1 Then
                Const column As Integer = 1
                Const colPic As Integer = 4
                dgv.SuspendLayout()
                Dim cell As DataGridViewImageCell = dgv.Item(column, row)
                If Not String.IsNullOrEmpty(dgv.Item(colPic, row).Value) Then
                    If MdlMessages.WantToReplaceImage() Then
                        cell.Value = Nothing
                    Else
                        ' The early exit resumes layout itself, so every SuspendLayout is
                        ' balanced.
                        dgv.ResumeLayout()
                        Exit Sub
                    End If
                End If
                ' The preview is scaled to width 200, like pictures loaded from list files.
                cell.Value = mdlFunktionenBerechnungen.PicResizeByWidth(picFile, 200)
                dgv.Item(colPic, row).Value = picFile
                dgv.ResumeLayout()
                ResetLoadedList(dgv)
            End If
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub


    ''' <summary>
    ''' Clears the picture whose path is in cell (col, row) together with its preview in column 1,
    ''' asking first unless needQuestion is False. A cell with empty formatted text is left alone.
    ''' </summary>
    Sub RemoveDgvImage(dgv As DataGridView, row As Integer, col As Integer, Optional needQuestion As Boolean = True)
        Try
            Const FormatCol As Integer = 1
            Dim tmpCell As System.Windows.Forms.DataGridViewCell = dgv.Item(col, row)
            If Not String.IsNullOrEmpty(tmpCell.FormattedValue) Then
                If needQuestion AndAlso Not MdlMessages.WantToRemoveImage(Nothing) Then Exit Sub
                ' If the removed path is the current group picture, the group preview and
                ' BildGruppe are cleared too, compared without regard to case.
                If tmpCell.Value.ToString.Equals(BildGruppe, StringComparison.InvariantCultureIgnoreCase) Then
                    FrmHaupt.Pic_Gruppe.Image = Nothing
                    BildGruppe = ""
                End If

                ' The column's NullValue is cleared so the emptied preview draws no placeholder
                ' image.
                dgv.Columns(FormatCol).DefaultCellStyle.NullValue = Nothing
                dgv.Item(FormatCol, row).Value = Nothing
                tmpCell.Value = ""
                ResetLoadedList(dgv)
            End If
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

#End Region

#Region "Zeilennummerierung und Kontext aktivieren"

    ''' <summary>
    ''' Numbers the row header of each formatted cell as its 1-based index. The header width only
    ''' ever grows, to fit the text plus 30 pixels. Errors are swallowed because this runs for every
    ''' formatted cell.
    ''' </summary>
    Public Sub Dgv_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs)
        Try
            Dim dgv As DataGridView = CType(sender, DataGridView)
            dgv.SuspendLayout()

            Dim rowNumber = (e.RowIndex + 1).ToString
            dgv.Rows(e.RowIndex).HeaderCell.Value = rowNumber
            Dim size = TextRenderer.MeasureText(rowNumber, dgv.Font)
            If dgv.RowHeadersWidth < (size.Width + 30) Then
                dgv.RowHeadersWidth = (size.Width + 30)
            End If
            dgv.ResumeLayout()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' For image cells in the data area, paints the cell and then fills its bounds with the grid
    ''' background colour. e.Handled is not set, so the grid still runs its own painting afterwards.
    ''' Header cells and other cell types are left to the grid.
    ''' </summary>
    Public Sub Dgv_CellPainting(ByVal sender As Object, ByVal e As DataGridViewCellPaintingEventArgs)
        Try
            If e.ColumnIndex > -1 AndAlso e.RowIndex > -1 Then
                Dim dgv As DataGridView = CType(sender, DataGridView)
                Dim currentCell As DataGridViewCell = dgv.Item(e.ColumnIndex, e.RowIndex)
                dgv.SuspendLayout()
                If currentCell.[GetType]() Is GetType(DataGridViewImageCell) Then
                    Using brush As New SolidBrush(dgv.DefaultCellStyle.BackColor)
                        e.Paint(e.CellBounds, DataGridViewPaintParts.All)
                        e.Graphics.FillRectangle(brush, e.CellBounds.Left, e.CellBounds.Top, e.CellBounds.Width, e.CellBounds.Height)
                    End Using
                End If
                dgv.ResumeLayout()
            End If
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub


#End Region

#Region "Envent zum Kontext und Tippfenster"

    ''' <summary>
    ''' Decides on each hover whether to show the row context form, hide it, or show a tooltip.
    ''' Every Exit Sub still passes through Finally, which resumes the layouts suspended here.
    ''' </summary>
    Public Sub DgvJob_CellMouseEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        Dim dgv As DataGridView = CType(sender, DataGridView)
        Dim myLstTab As TabControl = TryCast(dgv.Parent.Parent, TabControl)
        Try
            myLstTab?.SuspendLayout()
            dgv.SuspendLayout()
            ' Hovering the header of the picture column opens the context form once the grid has
            ' more than two rows.
            If e.RowIndex = -1 AndAlso e.ColumnIndex = 1 AndAlso dgv.RowCount > 2 Then
                mdlContext.CreateContext(sender, e)
                Exit Sub
            End If
            ' Headers, the row header column and column 3 close the context form, and focus can go
            ' back to the barcode box.
            If e.RowIndex = -1 Or e.ColumnIndex = -1 Or e.ColumnIndex = 3 Then
                mdlContext.CloseForm(FrmContext)
                If APPSetting.AufBarCodeFokusSetzen = True Then FrmHaupt.tbxBarkodeStart.Focus()
                Exit Sub
            End If

            If e.ColumnIndex > 0 Then
                ' In the single-run grid, the picture cell of a real data row shows a tooltip only
                ' when programs are started neither by double-click nor by barcode.
                If Not e.RowIndex = dgv.NewRowIndex AndAlso dgv Is FrmHaupt.dgvMessauftragEinzell AndAlso e.ColumnIndex = 1 Then
                    If APPSetting.ProgrammMitDoppelklickStarten = False AndAlso APPSetting.StartMitBarCodeActiv = False Then
                        Dim onOff = dgv.Item(e.ColumnIndex, e.RowIndex)
                        Dim tmpString As String = Lng.Registerkarten(16)
                        dgv.ShowCellToolTips = False
                        AddToolTip(dgv, tmpString)
                    End If
                End If
                ' With barcode start active, no context form is offered for data cells.
                If APPSetting.StartMitBarCodeActiv Then Exit Sub
                ' The context form needs Freigabe unless no settings password is set. GestartetAus
                ' records which grid it came from, and the multi-run grid leaves the previous
                ' value in place.
                If Freigabe = True Or APPSetting.EinstellungenPasswort = "" Then
                    Select Case True
                        Case dgv Is FrmHaupt.dgvMessauftragEinzell
                            GestartetAus = "Barcode_Einzell"
                        Case dgv Is FrmHaupt.dgvMessauftragListen
                            GestartetAus = "Barcode_Liste"
                        Case dgv Is FrmHaupt.dgvMessauftragListenPalettenlauf
                            GestartetAus = "Barcode_PalettenlaufListe"
                    End Select

                    mdlContext.CreateContext(sender, e)
                End If
            End If
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        Finally
            dgv?.ResumeLayout()
            myLstTab?.ResumeLayout()
        End Try
    End Sub

    ''' <summary>
    ''' Switches the shared tooltip off when the pointer leaves a cell; nothing happens if none was
    ''' created.
    ''' </summary>
    Public Sub DgvJob_CellMouseLeave(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        If Tool_Tip IsNot Nothing Then Tool_Tip.Active = False

    End Sub


    ''' <summary>
    ''' After a column is resized, refreshes the stored picture size and, when a Grafik_ column
    ''' changed, resizes rows and text columns by fixed index: 2 for path, 3 for program, 5 for
    ''' barcode. It does nothing until APP_Open is set.
    ''' </summary>
    Public Sub DgvJob_ColumnWidthChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewColumnEventArgs)
        Try
            mdlContext.CloseForm(FrmContext)
            If Not APPSetting.APP_Open = True Then Exit Sub
            Dim dgv As DataGridView = CType(sender, DataGridView)
            BildGroesseBerechnen(dgv)
            If dgv.Columns(e.Column.Index).Name.StartsWith("Grafik_") Then
                For i As Integer = 0 To dgv.RowCount - 1
                    dgv.Rows.Item(i).Height = dgv.RowTemplate.Height
                Next

                ' Same share formula as GridBreiteHoeheSetzen: half the remaining width for the
                ' path and a quarter each for the other two.
                Dim tmp As Integer = (dgv.Width + 70 - PictureSize.Einzellauf.Breite) - 121

                dgv.Columns(1).MinimumWidth = 150
                dgv.Columns(2).Width = tmp / 2
                dgv.Columns(3).Width = tmp / 4
                dgv.Columns(5).Width = tmp / 4
            End If
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

#End Region

#Region "Einfügen, löschen von Zeilen und Zeilennummern aktualisieen"

    ''' <summary>
    ''' Inserts a blank row at the index and numbers it, but never at the new-row placeholder's
    ''' index.
    ''' </summary>
    Public Sub InsertDgvRow(dgv As DataGridView, row As Integer)
        Try
            If Not row = dgv.NewRowIndex Then
                dgv.SuspendLayout()
                dgv.Rows.Insert(row)
                ShowDgvRowNumber(dgv, row)
                dgv.ResumeLayout()
                ResetLoadedList(dgv)
            End If

        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub
    ''' <summary>
    ''' Deletes a row and renumbers the whole grid; the uncommitted new row cannot be removed, so
    ''' its index is skipped.
    ''' </summary>
    Public Sub RemoveDgvRow(dgv As DataGridView, row As Integer)
        Try
            If Not row = dgv.NewRowIndex Then
                dgv.SuspendLayout()
                dgv.Rows.RemoveAt(row)
                ShowDgvRowNumber(dgv)
                dgv.ResumeLayout()

                ResetLoadedList(dgv)
            End If
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Rewrites the 1-based numbers in the row headers and in column 0 so they match the current
    ''' order. addedRow, when given, marks a single inserted row. The new-row placeholder is always
    ''' skipped.
    ''' </summary>
    Public Sub ShowDgvRowNumber(dgv As DataGridView, Optional addedRow As Integer = -1)
        Try
            Dim rowNumber As String = Nothing
            Dim sortedColumn = If(dgv.SortedColumn IsNot Nothing, dgv.SortedColumn.Index, 0)
            Dim sortDirection = dgv.SortOrder
            dgv.SuspendLayout()
            ' An unsorted grid reports column 0 and SortOrder.None, so it takes the ascending
            ' branch.
            If sortedColumn = 0 Then
                If sortDirection = SortOrder.Descending Then
                    For rowIndex As Integer = 0 To dgv.RowCount - 1
                        If Not dgv.Rows(rowIndex).Index = dgv.NewRowIndex Then
                            ' Sorted by column 0 in descending order, the numbers run backwards.
                            ' Example: three data rows plus the new row (RowCount 4) get 3, 2 and
                            ' 1 from top to bottom.
                            rowNumber = String.Format("{0}", dgv.RowCount - rowIndex - 1)
                            dgv.Rows(rowIndex).HeaderCell.Value = rowNumber
                            dgv.Item(0, rowIndex).Value = rowNumber
                        End If
                    Next
                Else
                    For rowIndex As Integer = 0 To dgv.RowCount - 1
                        If Not dgv.Rows(rowIndex).Index = dgv.NewRowIndex Then
                            rowNumber = String.Format("{0}", rowIndex + 1)
                            dgv.Rows(rowIndex).HeaderCell.Value = rowNumber
                            dgv.Item(0, rowIndex).Value = rowNumber
                        End If
                    Next
                End If
            Else
                ' When sorted by another column, a newly inserted row gets RowCount - 1 as its
                ' number without renumbering the rest.
                If addedRow > -1 Then
                    rowNumber = String.Format("{0}", (dgv.RowCount - 1).ToString)
                    dgv.Rows(addedRow).HeaderCell.Value = rowNumber
                    dgv.Item(0, addedRow).Value = rowNumber
                Else
                    ' Otherwise the grid is put back into number order, renumbered from 1, and
                    ' then sorted again by the column and direction the user had chosen.
                    dgv.Sort(dgv.Columns(0), System.ComponentModel.ListSortDirection.Ascending)

                    For rowIndex As Integer = 0 To dgv.RowCount - 1
                        If Not dgv.Rows(rowIndex).Index = dgv.NewRowIndex Then
                            rowNumber = String.Format("{0}", rowIndex + 1)
                            dgv.Rows(rowIndex).HeaderCell.Value = rowNumber
                            dgv.Item(0, rowIndex).Value = rowNumber
                        End If
                    Next

                    If sortDirection = SortOrder.Descending Then
                        dgv.Sort(dgv.Columns(sortedColumn), System.ComponentModel.ListSortDirection.Descending)
                    Else
                        dgv.Sort(dgv.Columns(sortedColumn), System.ComponentModel.ListSortDirection.Ascending)
                    End If
                End If
            End If
            ' The header width only grows, sized from the last number written plus 30 pixels.
            Dim size = TextRenderer.MeasureText(rowNumber, dgv.Font)
            If dgv.RowHeadersWidth < (size.Width + 30) Then
                dgv.RowHeadersWidth = (size.Width + 30)
            End If
            dgv.ResumeLayout()
        Catch ex As Exception
            ' Unlike the other handlers here, errors are logged with False as the second argument.
            Mdl_ErrorLog.WriteError(ex.StackTrace, False, False)
        End Try
    End Sub

#End Region

#Region "Barcodefehler abfangen"
    ''' <summary>
    ''' Handles format errors raised by the grid, for example text typed into a numeric barcode
    ''' cell. The cell is reset to 0; if that fails too, the row and cell are marked "Error". Either
    ''' way the grid does not throw. Other exception types are left to the grid's default handling.
    ''' </summary>
    Public Sub Dgv_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs)
        Dim dgv As DataGridView = TryCast(sender, DataGridView)
        If dgv IsNot Nothing AndAlso TypeOf e.Exception Is System.FormatException Then
            Dim dgvCell As DataGridViewCell = dgv.Item(e.ColumnIndex, e.RowIndex)

            Try
                dgvCell.Value = 0
                e.ThrowException = False
            Catch
                dgv.Rows(e.RowIndex).ErrorText = "Error"
                dgvCell.ErrorText = "Error"
                e.ThrowException = False
            End Try
        End If

    End Sub

#End Region

#Region "Combpboxstring"
    ''' <summary>
    ''' Returns the position of the cell's value in its combo box items, or -1 when the value is not
    ''' among them. Any cell that is not a combo box cell throws InvalidCastException.
    ''' </summary>
    Public Function GetDgvComboBoxCellSelectedIndex(dgvCell As DataGridViewCell) As Integer
        Return CType(dgvCell, DataGridViewComboBoxCell).Items.IndexOf(dgvCell.Value)
    End Function

#End Region

#Region "Dgv Inhalt bei der Positionseinlernung vergleichen"

    ''' <summary>
    ''' Tells whether taught pallet values in the grid differ from the key=value defaults file. It
    ''' returns False when default loading is off, the file is missing, either side is empty, or an
    ''' error is logged.
    ''' </summary>
    Function ContentNotEqualsDefault(dgv As DataGridView, valDefault As String) As Boolean
        Dim myStackTrace As New StackTrace
        Dim myMehode As String = myStackTrace.GetFrame(0).GetMethod.Name
        Try
            If APPSetting.LoadDefaultValuesPallet = True AndAlso IO.File.Exists(valDefault) Then
                ' Grid cells are keyed by row and by column index less one, so column 1 is field
                ' 0. Example: row 2, column 3 becomes "Value2_2".
                Const nameColCigar As String = "Value{0}_{1}"

                Dim FISMaxCol = dgv.ColumnCount - 1
                Dim fisValDic = New Dictionary(Of String, String)

                '* Aktuelle Werte ins dictionary schreiben
                For fisRow As Integer = 0 To dgv.RowCount - 1
                    For fisCol As Integer = 1 To FISMaxCol
                        Dim tmp_Key = String.Format(nameColCigar, fisRow, fisCol - 1)
                        Dim tmp_Val = dgv.Item(fisCol, fisRow).FormattedValue
                        fisValDic.Add(tmp_Key, tmp_Val)
                    Next ' fisCol
                Next 'fisRow

                ' Each line of the defaults file is expected as key=value.
                Dim tmp As String() = GetFileContent(myMehode, valDefault, Nothing)

                '* keine Anpassung der FIS Var.vorgenommen
                If fisValDic.Count <= 0 OrElse tmp.Length <= 0 Then Exit Try

                ' Both dictionaries are ordered by key in the same way, so the SequenceEqual
                ' checks compare cell against default in matching order.
                fisValDic = fisValDic.OrderBy(Function(x) x.Key).ToDictionary(Function(k) k.Key, Function(v) v.Value)

                ' The key is the text before the first '=' and the value everything after it. A
                ' key that appears twice makes ToDictionary throw, which is logged and gives
                ' False.
                Dim orgValues = tmp.ToDictionary(Function(k) k.Split("="c)(0), Function(v) v.Substring(v.IndexOf("=") + 1))

                ' Only keys of the form Value…_… count as taught defaults; other entries in the
                ' file are ignored.
                Dim OHValues = (From x In orgValues
                                Where x.Key.StartsWith("Value") AndAlso x.Key.Contains("_")
                                Order By x.Key).ToDictionary(Function(k) k.Key, Function(v) v.Value)


                ' If the grid has more cells than the file has defaults, the values are treated as
                ' different.
                If fisValDic.Count > OHValues.Count Then Return True

                ' Defaults for cells the grid does not have are dropped before comparing.
                Dim oneLineResult = From d In OHValues
                                    Where fisValDic.Keys.Contains(d.Key)

                OHValues = oneLineResult.ToDictionary(Function(k) k.Key, Function(v) v.Value)
                Dim test1 As Boolean = fisValDic.Keys.SequenceEqual(OHValues.Keys)
                Dim test2 As Boolean = fisValDic.Values.SequenceEqual(OHValues.Values)
                ' Any difference in keys or in values, position by position, counts as not equal.
                If test1 = False OrElse test2 = False Then Return True

            End If

        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
        Return False
    End Function

#End Region

#Region "Tastatureingaben nur von 0-9 erlaube"
    ''' <summary>
    ''' Accepts only the digits 0 to 9 and Backspace in a text box. Any other key, including Enter
    ''' and pasted characters typed one by one, is marked handled and so never reaches the control.
    ''' </summary>
    Public Sub DigitsOnly_KeyPress(sender As Object, e As KeyPressEventArgs)
        If CStr(e.KeyChar) <> ChrW(Keys.Back) Then
            ' Code 8 is Backspace and 48 to 57 are the ASCII digits; both pass through unchanged.
            Select Case Asc(e.KeyChar)
                Case 8
                Case 48 To 57
                Case Else
                    e.Handled = True
            End Select
        End If
    End Sub

    Public Function ListChanged(dgv As DataGridView) As Boolean
        Dim bb As Boolean = True
        Try
            Dim myPath As String = Nothing
            Select Case APPSetting.APPEinstellungenPfadWaehlbar
                Case Not bb
                    myPath = APPSetting.FolderAlleUserEinstellungen
                Case bb
                    myPath = APPSetting.FolderAlleEinstellungen
            End Select

        Catch ex As Exception

        End Try

        Return False

    End Function

#End Region

End Module
