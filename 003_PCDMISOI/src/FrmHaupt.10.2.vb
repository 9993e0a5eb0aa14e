' Builds and maintains the pallet place grid dgvFictureAssignment: its size comes from two text
' boxes, each cell gets a status picture with a connection suffix, and the grid is stretched to
' fill the form. Places are numbered in a serpentine walk that starts in the bottom row.
' MeasurePlace, MyMeasurePlace and WriteForTestReleasedIni all use that same walk and share the
' ForTestReleasedList.ini file and the curPlace field. The grid has to exist before it is sized or
' written to the file, because WriteForTestReleasedIni reads each cell's status from the grid. The
' rest of the code handles the pallet button's tooltip and image, and the row numbering and change
' flag of the measure order list grid.
Imports System.ComponentModel
Imports PCDMIS_OI.PalletRun

Partial Public Class FrmHaupt
    Inherits System.Windows.Forms.Form

#Region "Feld-Variablen"

#End Region



#Region "FictureAssignment"

    ''' <summary>
    ''' Compares integer division with floating division, which agree only for even numbers: 3 gives
    ''' 1 against 1.5 and returns True. For an even number no Return is reached, so the function
    ''' yields its default, False.
    ''' </summary>
    Private Function IsUngeradeZeilenNummer(Row As Integer) As Boolean
        Try
            If Not (
                (Row  \  2) =
                (Row  /  2)
                ) Then
                Return True
            End If
        Catch ex As Exception
            Call WriteError(ex.StackTrace,True,False)
        End Try
    End Function

    ''' <summary>
    ''' Uses the same comparison with the result reversed: 4 gives 2 against 2.0 and returns True,
    ''' while an odd number falls through to the default False.
    ''' </summary>
    Private Function IsGeradeZeilenNummer(Row As Integer) As Boolean
        Try
            If (
                (Row  \  2) =
                (Row  /  2)
                ) Then
                Return True
            End If
        Catch ex As Exception
            Call WriteError(ex.StackTrace,True,False)
        End Try
    End Function

    ''' <summary>
    ''' Builds a picture file name from the status prefix in imgFileTyp plus a suffix chosen by the
    ''' cell's position. It stores that name without extension in the cell's Tag and passes the full
    ''' path to ShowImageFromFile.
    ''' </summary>
    Public Sub SetPictureInFictureBox(row As Integer,col As Integer,imgFileTyp As String)
        Try

            Dim Pfad = APPSetting.FolderAlleUserEinstellungen & "Files\PalletPictures\"

            Dim myDGV = dgvFictureAssignment

            Dim DgvCell As DataGridViewCell = Nothing
            ' A row or column outside the grid makes the indexer throw, and the method then ends
            ' without touching any cell.
            Try
                DgvCell = myDGV.Item(col,row)
            Catch ex As Exception
                Stop
                Exit Sub
            End Try

            ' The parity checks below use the row-count text box, the same one
            ' CreateFictureAssignmentDGV uses for the number of rows, while the outer cases read
            ' the offset counts from APPSetting.
            Dim SpannplatzRichtungVersätze  = CInt(tbx_ReihenRichtungAnzahlDerVersaetze.Text)
            Dim pfadname                    = Pfad + imgFileTyp

            Select Case True
                ' A single place gets the plain picture, e.g. FreeForMeasure.png, with no
                ' connection suffix.
                Case APPSetting.SpannplatzRichtungAnzahlDerVersaetze    = 1 And APPSetting.ReihenRichtungAnzahlDerVersaetze = 1
                    pfadname += ".png"
                ' With one offset in this direction the cells connect only upward and downward,
                ' and in the next case only left and right.
                Case APPSetting.SpannplatzRichtungAnzahlDerVersaetze    = 1
                    Select Case True
                        Case IsFirstRow(row)    :   pfadname    +=  "_Connect_Bottom.png"
                        Case IsLastRow(row)     :   pfadname    +=  "_Connect_Top.png"
                        Case Else               :   pfadname    +=  "_Connect_Top_Bottom.png"
                    End Select
                Case APPSetting.ReihenRichtungAnzahlDerVersaetze    = 1
                    Select Case True
                        Case IsFirstColumn(col) :   pfadname+= "_Connect_Right.png"
                        Case IsLastColumn(col)  :   pfadname+= "_Connect_Left.png"
                        Case Else               :   pfadname+= "_Connect_Right_Left.png"
                    End Select
                ' For several rows and columns, the suffix joins each cell to its neighbours along
                ' the serpentine place order. Cells inside a row connect sideways, and a top or
                ' bottom connection is added at the row end where the path turns. Which end turns
                ' depends on the parity of the row count and of the row number.
                Case Else
                    Select Case True
                        Case IsFirstRow(row)
                            Select Case True
                                Case IsFirstColumn(col)
                                    Select Case True
                                        ' In the first row the first column also connects downward
                                        ' only when the row count is odd. With an even count that
                                        ' cell gets only a right connection.
                                        Case IsUngeradeAnzahlZeilen(SpannplatzRichtungVersätze)   :   pfadname+="_Connect_Right_Bottom.png"
                                        Case IsGeradeAnzahlZeilen(SpannplatzRichtungVersätze)     :   pfadname+="_Connect_Right.png"
                                    End Select
                                Case IsLastColumn(col)
                                    Select Case True
                                        Case IsUngeradeAnzahlZeilen(SpannplatzRichtungVersätze)   :   pfadname+="_Connect_Left.png"
                                        Case IsGeradeAnzahlZeilen(SpannplatzRichtungVersätze)     :   pfadname+="_Connect_Left_Bottom.png"
                                    End Select
                                Case Else
                                    pfadname+="_Connect_Right_Left.png"
                            End Select
                        Case IsLastRow(row)
                            Select Case True
                                ' In the last row the first column gets only a right connection,
                                ' and the last column connects left and up.
                                Case IsFirstColumn(col) :   pfadname+="_Connect_Right.png"
                                Case IsLastColumn(col)  :   pfadname+="_Connect_Left_Top.png"
                                Case Else               :   pfadname+="_Connect_Right_Left.png"
                            End Select
                        Case Else
                            Select Case True
                                Case IsFirstColumn(col)
                                    Select Case True
                                        ' Example with 4 rows (an even count): row 2 is even and
                                        ' gets _Connect_Right_Top, while row 1 is odd and gets
                                        ' _Connect_Right_Bottom. With an odd row count the two
                                        ' assignments swap.
                                        Case IsUngeradeAnzahlZeilen(SpannplatzRichtungVersätze)
                                            Select Case True
                                                Case IsGeradeZeilenNummer(row)      :   pfadname+="_Connect_Right_Bottom.png"
                                                Case IsUngeradeZeilenNummer(row)    :   pfadname+="_Connect_Right_Top.png"
                                            End Select
                                        Case IsGeradeAnzahlZeilen(SpannplatzRichtungVersätze)
                                            Select Case True
                                                Case IsGeradeZeilenNummer(row)      :   pfadname+="_Connect_Right_Top.png"
                                                Case IsUngeradeZeilenNummer(row)    :   pfadname+="_Connect_Right_Bottom.png"
                                            End Select
                                    End Select
                                Case IsLastColumn(col)
                                    Select Case True
                                        Case IsUngeradeAnzahlZeilen(SpannplatzRichtungVersätze)
                                            Select Case True
                                                Case IsGeradeZeilenNummer(row)      :   pfadname+="_Connect_Left_Top.png"
                                                Case IsUngeradeZeilenNummer(row)    :   pfadname+="_Connect_Left_Bottom.png"
                                            End Select
                                        Case IsGeradeAnzahlZeilen(SpannplatzRichtungVersätze)
                                            Select Case True
                                                Case IsGeradeZeilenNummer(row)      :   pfadname+="_Connect_Left_Bottom.png"
                                                Case IsUngeradeZeilenNummer(row)    :   pfadname+="_Connect_Left_Top.png"
                                            End Select
                                    End Select
                                ' Cells between the first and last column always connect left and
                                ' right, whatever the row.
                                Case Else
                                    pfadname+="_Connect_Right_Left.png"

                            End Select

                    End Select

            End Select

            ' The Tag keeps the picture name without extension, e.g.
            ' BlockedForMeasure_Connect_Left_Top, so both the status and the connection can be
            ' read from the cell.
            DgvCell.Tag = IO.Path.GetFileNameWithoutExtension(pfadname)
            Dim Res = ShowImageFromFile(myDGV,col,row,pfadname,-1)
        Catch ex As Exception
            Call WriteError(ex.StackTrace,True,True)
        End Try
    End Sub

    ''' <summary>
    ''' Maps a 1-based place number to a cell by walking the stored grid in the same order
    ''' WriteForTestReleasedIni uses. The bottom row runs left to right, and each row above runs in
    ''' the opposite direction to the one below it.
    ''' </summary>
    Private Function MeasurePlace(PlaceNumber As Integer) As RowCol
        Try
            MeasurePlace.Row = Nothing
            MeasurePlace.Col = Nothing
            ' curPlace is a shared field, and the walk leaves it at the number of the last place
            ' counted.
            curPlace = 0

            ' The size is read from the file, not from the current grid, so it reflects the last
            ' run of WriteForTestReleasedIni. A missing key gives 1.
            Dim RowCount            = CInt(IniRead("Settings" ,"RowCount"    ,1,APPSetting.FolderAlleUserEinstellungen & "ForTestReleasedList.ini"))
            Dim ColumnCount         = CInt(IniRead("Settings" ,"ColumnCount" ,1,APPSetting.FolderAlleUserEinstellungen & "ForTestReleasedList.ini"))

            Dim Richtung        = "Plus"
            Dim Row             = -1
            ' Col holds the row index and Row holds the column index, and the two are swapped back
            ' when the result is filled.
            Dim Col             = RowCount - 1

            For ReihenDurchphase = (RowCount - 1) To 0 Step -1
                For SpannstelleDurchphase = 0 To (ColumnCount - 1)
                    curPlace += 1
                    Select Case Richtung
                        Case "Plus"
                            Row += 1
                        Case "Minus"
                            Row -= 1
                    End Select
                    ' Example with RowCount 3 and ColumnCount 4: place 1 gives row 2 column 0,
                    ' place 4 gives row 2 column 3, place 5 gives row 1 column 3, and place 9
                    ' gives row 0 column 0.
                    If PlaceNumber        = curPlace Then
                        MeasurePlace.Row    = Col  'ReihenDurchphase'
                        MeasurePlace.Col    = Row  'SpannstelleDurchphase'
                        Exit Function
                    End If
                Next
                Col -= 1

                ' At each row end the direction flips, and the column counter restarts just
                ' outside the grid on the side where the next row begins.
                Select Case Richtung
                    Case "Plus"
                        Richtung = "Minus"
                        Row = ColumnCount
                    Case "Minus"
                        Richtung = "Plus"
                        Row = -1
                End Select
            Next
        Catch ex As Exception
            Call WriteError(ex.StackTrace,True,True)
            Exit Function
        End Try
        ' A place number below 1 or above RowCount times ColumnCount matches no cell and returns
        ' Nothing.
        Return Nothing
    End Function

    ''' <summary>
    ''' Builds the grid with both arguments at -1 so that no pallet places are recalculated. It then
    ''' loads the statuses when the file exists, or starts new settings when it does not, and
    ''' finally fits rows and columns to the form.
    ''' </summary>
    Private Sub ShowFictureSettings()
        Try
            Call CreateFictureAssignmentDGV(-1,-1)

            Dim Exist = IO.File.Exists(APPSetting.FolderAlleUserEinstellungen & "ForTestReleasedList.ini")
            Select Case Exist
                Case True
                    Call SetSettings("UseSettings")
                Case Else
                    Call SetSettings("New")
            End Select
            ' Sizing comes last because it skips a grid without rows, and the rows exist only
            ' after the calls above.
            Call SizeRowsColsFictureAssignment()
        Catch ex As Exception
            Call WriteError(ex.StackTrace,True,True)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the grid from the text boxes and gives every cell the free or blocked picture
    ''' according to ChkAllPlaces. The optional col and row arguments say which dimension the caller
    ''' changed, and -1 means unchanged.
    ''' </summary>
    Private Sub CreateFictureAssignmentDGV(Optional col As Integer = -1, Optional row As Integer = -1)
        With dgvFictureAssignment
            Try
                ' When called from another thread, the method re-invokes itself on the UI thread
                ' with the same arguments and returns.
                If .InvokeRequired Then
                    .Invoke(Sub() CreateFictureAssignmentDGV(col, row))
                    Return
                End If
                Dim positionsIcon As DataGridViewImageColumn
                ' Both conversions run before anything is cleared, so non-numeric text throws
                ' here, is logged, and leaves the old grid in place.
                Dim spaltenAnzahl As Integer = CInt(tbx_SpannplatzRichtungAnzahlDerVersaetze.Text)
                Dim zeilenAnzahl As Integer = CInt(tbx_ReihenRichtungAnzahlDerVersaetze.Text)
                .SuspendLayout()
                .ClearSelection()
                .Columns.Clear()
                .Rows.Clear()
                .BorderStyle = BorderStyle.None
                .BackgroundColor = Me.BackColor
                .ColumnHeadersVisible = True
                .RowHeadersVisible = True
                .ColumnHeadersHeight = 40
                .RowHeadersWidth = 80
                .MultiSelect = False
                .ScrollBars = ScrollBars.None
                .RowTemplate.Resizable = DataGridViewTriState.False
                ' Columns come from the Spannplatz text box and rows from the Reihen text box.
                For i As Integer = 0 To spaltenAnzahl - 1
                    positionsIcon = New DataGridViewImageColumn
                    .Columns.Add(positionsIcon)
                    positionsIcon.Resizable = DataGridViewTriState.False
                    positionsIcon.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                    positionsIcon.SortMode = DataGridViewColumnSortMode.NotSortable
                    ' Column headers are numbered 1 to n from left to right.
                    positionsIcon.HeaderText = (i + 1).ToString
                Next
                Dim Icon As String = "FreeForMeasure"
                ' A cleared ChkAllPlaces makes every place start as blocked.
                If Not Me.ChkAllPlaces.Checked Then Icon = "BlockedForMeasure"
                ' Rows are added after the columns, so each new row gets one image cell per
                ' column.
                .RowCount = zeilenAnzahl
                .ColumnHeadersDefaultCellStyle.Font = New Font("Open Sans", 12, FontStyle.Bold)
                .RowHeadersDefaultCellStyle.Font = New Font("Open Sans", 12, FontStyle.Bold)
                .ColumnHeadersDefaultCellStyle.ForeColor = Color.Yellow
                .RowHeadersDefaultCellStyle.ForeColor = Color.Yellow
                For i As Integer = 0 To zeilenAnzahl - 1
                    .Rows(i).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
                    ' Row headers count from the bottom: with 4 rows, row 0 shows "4" and row 3
                    ' shows "1", matching place 1 in the bottom row.
                    .Rows(i).HeaderCell.Value = (zeilenAnzahl - i).ToString
                    For j As Integer = 0 To spaltenAnzahl - 1
                        ' All cells get the same status here, and SetSettings later overwrites
                        ' them per place from the file.
                        SetPictureInFictureBox(i, j, Icon)
                    Next
                Next
                ' The places are recalculated only when no routine is loaded, multi-pallet mode is
                ' in use, the caller flagged a changed dimension, and the current pallet's stored
                ' count differs from the new one. PalletNumber - 1 is passed as the zero-based
                ' pallet index.
                If Not RoutineIsLoaded AndAlso MultiPallet.Use Then
                    Dim pallet As PalletRun.Multi.ClsPallets = MultiPallet.CurPallet
                    If pallet IsNot Nothing Then
                        If col > -1 AndAlso pallet.Columns.Count <> spaltenAnzahl Then
                            pallet.Place = PalletRun.Mdl_MultiPalletHelper.CalculatedPlaces(dgvFictureAssignment, pallet.PalletNumber - 1)
                        ElseIf row > -1 AndAlso pallet.Rows.Count <> zeilenAnzahl Then
                            pallet.Place = PalletRun.Mdl_MultiPalletHelper.CalculatedPlaces(dgvFictureAssignment, pallet.PalletNumber - 1)
                        End If
                    End If
                End If
                .ResumeLayout()
            Catch ex As Exception
                WriteError(ex.StackTrace, True, False)
            End Try
        End With
    End Sub

    ''' <summary>
    ''' Stretches the grid from below the controls above it down to the pallet run register, then
    ''' divides that space evenly among the rows and columns.
    ''' </summary>
    Private Sub SizeRowsColsFictureAssignment()
        With dgvFictureAssignment
            Try
                ' Skipped while the grid has no height or no rows, e.g. before
                ' CreateFictureAssignmentDGV has run.
                If .Height > 0 AndAlso .RowCount > 0 Then

                    .SuspendLayout()

                    ' In multi-pallet mode the grid sits below the multi-pallet panel, otherwise
                    ' below the start offsets group, with twice the top margin as a gap. The ?.
                    ' operator makes a Nothing MultiPallet count as off.
                    If MultiPallet?.Use = True Then
                        .Top = TlpMultiPallet.Bottom + (.Margin.Top * 2)
                    Else
                        .Top = grb_StartOffsets.Bottom + (.Margin.Top * 2)
                    End If

                    .Height = (PalettenLaufRegister.Bottom - .Top) - 10

                    ' Example: a height of 440, a header of 40 and 4 rows give (400 / 4) * 0.99 =
                    ' 99 pixels. The 0.99 factor keeps the rows slightly inside the grid, which
                    ' shows no scroll bars.
                    Dim RowHeight = CInt(((.Height - .ColumnHeadersHeight) / .RowCount) * 0.99)
                    .RowTemplate.Height = RowHeight

                    ' Example: a width of 480, row headers of 80 and 4 columns give 100 pixels per
                    ' column.
                    Dim ColWidth = CInt((.Width - .RowHeadersWidth) / .ColumnCount)

                    Dim Test As Integer
                    For ColDurchphase = 0 To (.ColumnCount - 1)
                        Test = ColDurchphase

                        Select Case Test
                            ' The last column fills the remaining width, so any rounding in
                            ' ColWidth leaves no gap at the right edge.
                            Case (.ColumnCount - 1)  : .Columns(ColDurchphase).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                            Case Else : .Columns(ColDurchphase).Width = ColWidth
                        End Select
                    Next
                    For RowDurchphase = 0 To (.RowCount - 1)
                        ' Existing rows are set one by one because RowTemplate.Height applies only
                        ' to rows added later.
                        .Rows(RowDurchphase).Height = RowHeight
                    Next RowDurchphase
                End If
            Catch ex As Exception
                Call WriteError(ex.StackTrace,True,False)
            Finally
                ' ResumeLayout runs in Finally whether or not the sizing completed.
                .ResumeLayout()
            End Try
        End With
    End Sub

    ''' <summary>
    ''' Does the reverse of MeasurePlace: it returns the release status of the place at a given
    ''' cell, using the same serpentine walk. It returns True when no cell matches or an error
    ''' occurs.
    ''' </summary>
    Private Function MyMeasurePlace(Row As Integer,
                                    Col As Integer) As Boolean
        Dim forTestReleasedListFile As String
        Dim passendeHead, passendePosition As String
        Dim passendeSpaltenAnzahl, passendeZeilenAnzahl As Integer
        Dim r_c As Boolean
        Dim testRichtungSpalte As String
        Dim spalteGemesseneRichtung As Integer
        Dim zeilenAnzahl As Integer

        Try
            curPlace = 0

            forTestReleasedListFile = IO.Path.Combine(APPSetting.FolderAlleUserEinstellungen, "ForTestReleasedList.ini")

            passendeHead = IniRead("Settings", "ColumnCount", "", forTestReleasedListFile)
            passendePosition = IniRead("Position", "Col_1", "", forTestReleasedListFile)
            ' The file is rewritten when it is missing, has no ColumnCount, or has no position for
            ' place 1. Or evaluates all three tests.
            If Not IO.File.Exists(forTestReleasedListFile) Or passendeHead = "" Or passendePosition = "" Then
                WriteForTestReleasedIni()
            End If

            ' RowCount goes into passendeSpaltenAnzahl and ColumnCount into passendeZeilenAnzahl.
            ' The loops then use zeilenAnzahl as the row index and spalteGemesseneRichtung as the
            ' column index, just as MeasurePlace does. Both counts are at least 1.
            passendeSpaltenAnzahl = Math.Max(1, CInt(IniRead("Settings", "RowCount", 1, forTestReleasedListFile)))
            passendeZeilenAnzahl = Math.Max(1, CInt(IniRead("Settings", "ColumnCount", 1, forTestReleasedListFile)))

            testRichtungSpalte = "Plus"

            spalteGemesseneRichtung = -1

            zeilenAnzahl = passendeSpaltenAnzahl - 1

            For spalte As Integer = passendeSpaltenAnzahl - 1 To 0 Step -1
                For zeile As Integer = 0 To passendeZeilenAnzahl - 1

                    curPlace += 1

                    Select Case testRichtungSpalte
                        Case "Plus"
                            spalteGemesseneRichtung += 1
                        Case "Minus"
                            spalteGemesseneRichtung -= 1
                    End Select

                    ' The matched cell's status is read under curPlace as the key, and a missing
                    ' key defaults to True.
                    If Row = zeilenAnzahl And Col = spalteGemesseneRichtung Then
                        ' Example with 3 rows and 4 columns: the cell at row 1, column 3 is
                        ' reached as place 5, so the value stored under key 5 is returned.
                        r_c = CBool(IniRead("ReleaseStatus", curPlace, True,
                             forTestReleasedListFile))
                        Return r_c
                    End If
                Next
                zeilenAnzahl -= 1
                Select Case testRichtungSpalte
                    Case "Plus"
                        testRichtungSpalte = "Minus"
                        spalteGemesseneRichtung = passendeZeilenAnzahl
                    Case "Minus"
                        testRichtungSpalte = "Plus"
                        spalteGemesseneRichtung = -1
                End Select
            Next
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        ' This is reached for a cell outside the stored grid or after an error, and such a place
        ' counts as released.
        Return True
    End Function

    ''' <summary>
    ''' Rewrites ForTestReleasedList.ini from the current grid. It numbers the places in serpentine
    ''' order from the bottom row, asks PalletPlaceBlocked about each cell, and writes the grid size
    ''' plus the status and position of every place.
    ''' </summary>
    Private Sub WriteForTestReleasedIni()
        Try
            Dim myDGV = dgvFictureAssignment

            ' startOffset is 0 for an even row count and 1 for an odd one, which keeps the bottom
            ' row running left to right for either count.
            Dim startOffset = myDGV.Rows.Count Mod 2
            Dim ColumnCount = myDGV.Columns.Count
            Dim RowCount    = myDGV.Rows.Count
            Dim LastRow     = RowCount - 1
            Dim Places      = ColumnCount * RowCount
            Dim Platz       As Integer = 0

            ' One ClsPlace per place is created up front, so each can be filled by index as the
            ' walk reaches it.
            Dim Liste As New BindingList(Of Multi.ClsPlace)
            For i = 0 To (Places - 1)
                Liste.Add(New Multi.ClsPlace)
            Next

            For RowDurchphase = (RowCount - 1) To 0 Step -1
                Select Case True
                    ' Example with 4 rows: rows 3 and 1 run left to right, and rows 2 and 0 run
                    ' right to left. With 3 rows, rows 2 and 0 run left to right and row 1 runs
                    ' right to left.
                    Case (RowDurchphase = LastRow) Or (Not RowDurchphase Mod 2 = startOffset Mod 2)
                        For ColDurchphase = 0 To (ColumnCount - 1)
                            Dim DgvZellen               = CType(myDGV(ColDurchphase,RowDurchphase),DataGridViewImageCell)
                            ' PalletPlaceBlocked receives both the place object and the cell, and
                            ' Use stores the negation of its result.
                            Dim ZelleIstBlockiertFürMe  = PalletPlaceBlocked(Liste(Platz),DgvZellen)
                            Liste(Platz).Col        = ColDurchphase
                            Liste(Platz).Row        = RowDurchphase
                            Liste(Platz).Use        = Not ZelleIstBlockiertFürMe
                            Platz += 1
                        Next
                    Case Else
                        For ColDurchphase = (ColumnCount - 1) To 0 Step -1
                            Dim DgvZellen               = CType(myDGV(ColDurchphase,RowDurchphase),DataGridViewImageCell)
                            Dim ZelleIstBlockiertFürMe  = PalletPlaceBlocked(Liste(Platz),DgvZellen)
                            Liste(Platz).Col        = ColDurchphase
                            Liste(Platz).Row        = RowDurchphase
                            Liste(Platz).Use        = Not ZelleIstBlockiertFürMe
                            Platz += 1
                        Next
                End Select
            Next

            ' The StreamWriter replaces any existing file rather than appending, so keys left over
            ' from an earlier, larger grid do not remain.
            Using sw As New IO.StreamWriter(IO.Path.Combine(APPSetting.FolderAlleUserEinstellungen,"ForTestReleasedList.ini"))

                sw.WriteLine("[Settings]")
                sw.WriteLine(String.Format("ColumnCount={0}",ColumnCount))
                sw.WriteLine(String.Format("RowCount={0}",RowCount))

                sw.WriteLine("[ReleaseStatus]")
                ' Keys run from 1 to Places in walk order, with the status written as Boolean
                ' text, e.g. 1=True. MyMeasurePlace reads these keys by place number.
                For i = 1 To Places
                    Dim line = String.Format("{0}={1}",i,Liste(i - 1).Use)
                    sw.WriteLine(line)
                Next


                sw.WriteLine("[Position]")
                ' Each place gets a Row_n and a Col_n entry holding its zero-based cell, so Row_1
                ' holds the bottom row index and Col_1 is 0.
                For i = 1 To Places
                    Dim line = String.Format("Row_{0}={1}",i,Liste(i - 1).Row)
                    sw.WriteLine(line)
                    Dim line2 = String.Format("Col_{0}={1}",i,Liste(i - 1).Col)
                    sw.WriteLine(line2)
                Next
            End Using
            Threading.Thread.Sleep(10)
        Catch ex As Exception
            Call WriteError(ex.StackTrace,True,False)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the tooltip once per hover, because ToolTipTextVisible blocks repeats until MouseLeave
    ''' clears it. The text is menu entry 39 while the pallet grid is visible and entry 38
    ''' otherwise.
    ''' </summary>
    Private Sub ButConfigPallet_MouseHover(sender As Object,e As EventArgs) Handles butConfigPallet.MouseHover
        Try
            Dim sendButton = CType(sender,System.Windows.Forms.Button)

            If Not ToolTipTextVisible Then
                Select Case dgvFictureAssignment.Visible

                    Case True
                        ToolTipPallet.SetToolTip(sendButton,Lng.Menu(39))
                    Case Else
                        ToolTipPallet.SetToolTip(sendButton,Lng.Menu(38))
                End Select
                ToolTipTextVisible = True
            End If
        Catch ex As Exception
            Call WriteError(ex.StackTrace,True,False)
        End Try
    End Sub

    ''' <summary>
    ''' Removes the tooltip text and resets the flag, so the next hover sets the text again.
    ''' </summary>
    Private Sub ButConfigPallet_MouseLeave(sender As Object,e As EventArgs) Handles butConfigPallet.MouseLeave
        Try
            ToolTipPallet.SetToolTip(butConfigPallet,Nothing)
            ToolTipTextVisible = False
        Catch ex As Exception
            Call WriteError(ex.StackTrace,True,False)
        End Try
    End Sub

    '-------------------------------------------------------------------------------
    ' Änderung der Farben wenn die Registerkarte Palette aktive ist
    ' Palette ist im Dummest modus und wird bei Klick Aktive gefärbt
    '-------------------------------------------------------------------------------
    Private Sub ButConfigPallet_EnabledChanged(ByVal sender As Object, e As EventArgs) Handles butConfigPallet.EnabledChanged
        Dim tmpBool = True
        ' The background image follows the Enabled state: PalletOn when enabled and PalletOff when
        ' disabled, so the image changes whenever code enables or disables the button.
        Select Case Me.butConfigPallet.Enabled
            Case tmpBool
                butConfigPallet.BackgroundImage = My.Resources.PalletOn
            Case Else
                butConfigPallet.BackgroundImage = My.Resources.PalletOff
        End Select
    End Sub


#End Region


#Region "dgvMessauftragListenPalettenlauf"


    ''' <summary>
    ''' On every move, stores the pointer position in grid client coordinates in shared fields.
    ''' </summary>
    Private Sub DgvMessauftragListenPalettenlauf_MouseMove(sender As Object,e As MouseEventArgs) Handles dgvMessauftragListenPalettenlauf.MouseMove
        Try
            curMausPosY = e.Y
            curMausPosX = e.X
        Catch ex As Exception
            Call WriteError(ex.StackTrace,True,False)
        End Try
    End Sub

    ''' <summary>
    ''' Inserts a row at the double-clicked header only when Freigabe is set or no settings password
    ''' is configured. A double-click on the last row does nothing.
    ''' </summary>
    Private Sub DgvMessauftragListenPalettenlauf_RowHeaderMouseDoubleClick(sender As Object,e As DataGridViewCellMouseEventArgs) Handles dgvMessauftragListenPalettenlauf.RowHeaderMouseDoubleClick
        Try
            If Freigabe Or APPSetting.EinstellungenPasswort = "" Then
                With CType(sender,DataGridView)
                    Select Case .RowCount - 1 = e.RowIndex
                        Case True
                        Case Else
                            InsertDgvRow(CType(sender,DataGridView),e.RowIndex)
                            GeladenePalettenlaufProgrammListeGeaendert = True
                    End Select
                End With
            End If
        Catch ex As Exception
            Call WriteError(ex.StackTrace,True,False)
        End Try
    End Sub

    ''' <summary>
    ''' Numbers a newly added row in its header and in its first cell, e.g. index 9 gets 10, and
    ''' widens the row headers to fit the text. Nothing happens while the form closes or a list is
    ''' loading.
    ''' </summary>
    Private Sub DgvMessauftragListenPalettenlauf_RowsAdded(sender As Object,e As DataGridViewRowsAddedEventArgs) Handles dgvMessauftragListenPalettenlauf.RowsAdded
        Try
            With CType(sender,DataGridView)
                Select Case True
                    Case APP_WirdGeschlossen,ListeWirdGeladen
                    Case Else
                        If Freigabe Or APPSetting.EinstellungenPasswort = "" Then
                            ' The changed flag is set only when the application is open and
                            ' editing is allowed.
                            If APPSetting.APP_Open Then GeladenePalettenlaufProgrammListeGeaendert = True
                        End If

                        ' The grid's new-entry row is left unnumbered.
                        Select Case e.RowIndex = .NewRowIndex
                            Case True
                            Case Else
                                Dim number = $"{e.RowIndex + 1}"
                                .Rows(e.RowIndex).HeaderCell.Value = number
                                .Item(0,e.RowIndex).Value = number
                                ' Zeilenkopfbreite anpassen
                                .RowHeadersWidth = TextRenderer.MeasureText(number,.Font).Width + 30
                        End Select
                End Select
            End With
        Catch ex As Exception
            Call WriteError(ex.StackTrace,True,False)
        End Try
    End Sub

    ''' <summary>
    ''' Removing rows marks the list as changed and renumbers it through ShowDgvRowNumber with -1,
    ''' but only when editing is allowed. While closing or loading, nothing happens.
    ''' </summary>
    Private Sub DgvMessauftragListenPalettenlauf_RowsRemoved(sender As Object,e As DataGridViewRowsRemovedEventArgs) Handles dgvMessauftragListenPalettenlauf.RowsRemoved
        Try
            With CType(sender,DataGridView)
                Select Case True
                    Case APP_WirdGeschlossen,ListeWirdGeladen
                    Case Else
                        If Freigabe Or APPSetting.EinstellungenPasswort = "" Then
                            GeladenePalettenlaufProgrammListeGeaendert = True
                            ShowDgvRowNumber(CType(sender,DataGridView),-1)
                        End If
                End Select
            End With
        Catch ex As Exception
            Call WriteError(ex.StackTrace,True,False)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Writes running numbers into Nummer_Liste for one of two grids, chosen by the Name of the
    ''' grid passed in. The form's own grid fields are the ones updated, and only while the
    ''' application is open.
    ''' </summary>
    Private Sub AktualisierenLaufendeListenNummer(ByRef myDGV As DataGridView)
        Try
            Select Case myDGV.Name
                Case "dgvMessauftragListen"
                    With dgvMessauftragListen
                        Select Case APPSetting.APP_Open
                            Case True
                                For Zeile = 0 To .RowCount - 1
                                    ' The number is the row index plus 1, so a row whose list cell
                                    ' compares equal to an empty string keeps its old value and
                                    ' leaves a gap. For example, if only rows 0 and 2 are filled
                                    ' they get 1 and 3.
                                    If Not .Rows(Zeile).Cells("Liste_Liste").Value = "" Then
                                        .Rows(Zeile).Cells("Nummer_Liste").Value = Zeile + 1
                                    End If
                                Next
                        End Select
                    End With
                Case "dgvMessauftragListenPalettenlauf"
                    With dgvMessauftragListenPalettenlauf
                        Select Case APPSetting.APP_Open
                            Case True
                                For Zeile = 0 To .RowCount - 1
                                    If Not .Rows(Zeile).Cells("Programm_Liste").Value = "" Then
                                        .Rows(Zeile).Cells("Nummer_Liste").Value = Zeile + 1
                                    End If
                                Next
                        End Select
                    End With
            End Select
        Catch ex As Exception
            Call WriteError(ex.StackTrace,True,False)
        End Try
    End Sub

End Class
