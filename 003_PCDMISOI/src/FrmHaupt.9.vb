Imports System.IO
Imports PCDMIS_OI.PalletRun

Partial Public Class FrmHaupt
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' "UseSettings" loads the grid size and the release statuses from the file into the text boxes
    ''' and the grid. "New" writes a fresh file from the text boxes with every place released or
    ''' blocked as ChkAllPlaces shows, as the grid is drawn, then runs the add-ons. Any other
    ''' argument only builds the path. Errors are logged and not rethrown.
    ''' </summary>
    Private Sub SetSettings(WriteRead As String)
        Dim forTestReleasedListFile As String
        Dim rcCurrentPlace As RowCol
        Try
            rcCurrentPlace = New RowCol
            forTestReleasedListFile = IO.Path.Combine(APPSetting.FolderAlleUserEinstellungen, "ForTestReleasedList.ini")
            With dgvFictureAssignment
                Select Case WriteRead
                    Case "UseSettings"
                        ' The RowCount key is the number of rows, even though the variable is
                        ' named for columns. Math.Max turns a stored 0 or negative value into 1,
                        ' and a missing key defaults to 1.
                        Dim passendeSpaltenAnzahl As Integer = Math.Max(1, IniRead("Settings", "RowCount", 1,
                             forTestReleasedListFile))
                        Dim passendeZeilenAnzahl As Integer = Math.Max(1, IniRead("Settings", "ColumnCount", 1,
                             forTestReleasedListFile))
                        If tbx_ReihenRichtungAnzahlDerVersaetze.Text <> passendeSpaltenAnzahl Then
                            tbx_ReihenRichtungAnzahlDerVersaetze.Text = passendeSpaltenAnzahl
                        End If
                        If tbx_SpannplatzRichtungAnzahlDerVersaetze.Text <> passendeZeilenAnzahl Then
                            tbx_SpannplatzRichtungAnzahlDerVersaetze.Text = passendeZeilenAnzahl
                        End If
                        ' Writing the clamped counts back makes the file, the text boxes and the
                        ' loop below agree, and it replaces stored zeros with 1.
                        IniWrite("Settings", "RowCount",
                             passendeSpaltenAnzahl, forTestReleasedListFile)
                        IniWrite("Settings", "ColumnCount", passendeZeilenAnzahl,
                             forTestReleasedListFile)
                        ' Places are numbered from 1 to rows*cols, and MeasurePlace turns each
                        ' number into a zero-based cell.
                        For intPlace As Integer = 1 To passendeSpaltenAnzahl * passendeZeilenAnzahl
                            rcCurrentPlace = MeasurePlace(intPlace)
                            If rcCurrentPlace.Row < 0 Then
                                Continue For
                            End If
                            If rcCurrentPlace.Col < 0 Then
                                Continue For
                            End If
                            ' ShowFictureSettings builds the grid from the text boxes before this
                            ' runs, so the grid can be smaller than the file's dimensions. Cells
                            ' outside it are skipped instead of failing in SetPictureInFictureBox.
                            If rcCurrentPlace.Row >= .RowCount Then
                                Continue For
                            End If
                            If rcCurrentPlace.Col >= .ColumnCount Then
                                Continue For
                            End If
                            ' A missing ReleaseStatus key defaults to 1, which CBool makes True,
                            ' so a place with no entry is shown as free.
                            Select Case CBool(IniRead("ReleaseStatus", intPlace, 1, forTestReleasedListFile))
                                Case True
                                    SetPictureInFictureBox(rcCurrentPlace.Row, rcCurrentPlace.Col, "FreeForMeasure")
                                Case False
                                    SetPictureInFictureBox(rcCurrentPlace.Row, rcCurrentPlace.Col, "BlockedForMeasure")
                            End Select
                        Next
                    Case "New"
                        ' Val reads only a leading number, so "abc" gives 0 and "3x" gives 3.
                        ' Math.Max then raises 0 to 1, and the cleaned values are written back to
                        ' the boxes.
                        Dim passendeSpaltenAnzahl As Integer = Math.Max(1, CInt(Val(tbx_SpannplatzRichtungAnzahlDerVersaetze.Text)))
                        Dim passendeZeilenAnzahl As Integer = Math.Max(1, CInt(Val(tbx_ReihenRichtungAnzahlDerVersaetze.Text)))
                        tbx_SpannplatzRichtungAnzahlDerVersaetze.Text = passendeSpaltenAnzahl
                        tbx_ReihenRichtungAnzahlDerVersaetze.Text = passendeZeilenAnzahl
                        ' The dimensions are written before the loop because MeasurePlace reads
                        ' the grid size from this file, not from the text boxes.
                        IniWrite("Settings", "ColumnCount",
                             passendeSpaltenAnzahl, forTestReleasedListFile)
                        IniWrite("Settings", "RowCount", passendeZeilenAnzahl,
                             forTestReleasedListFile)
                        ' Every place starts released or blocked as ChkAllPlaces shows, as the
                        ' grid is drawn.
                        For intPlace As Integer = 1 To passendeSpaltenAnzahl * passendeZeilenAnzahl
                            IniWrite("ReleaseStatus", intPlace, ChkAllPlaces.Checked,
                                                  forTestReleasedListFile)
                            rcCurrentPlace = MeasurePlace(intPlace)
                            ' MeasurePlace leaves curPlace equal to intPlace when it finds the
                            ' place. For example, place 4 of a 2-row by 3-column grid writes
                            ' Row_4=0 and Col_4=2.
                            Call IniWrite("Position", "Row_" & curPlace, rcCurrentPlace.Row, forTestReleasedListFile)
                            Call IniWrite("Position", "Col_" & curPlace, rcCurrentPlace.Col, forTestReleasedListFile)
                        Next
                        ' The add-ons are run on the UI thread, marshalled through Invoke when
                        ' this runs on another thread.
                        If InvokeRequired Then
                            Invoke(Sub() mdlAddOnsAccessPoints.RunAddOns(APPSetting.UseAddOns.UseAddOnAfterCreatingFileForSettingsByPalletRun.Use, APPSetting.UseAddOns.UseAddOnAfterCreatingFileForSettingsByPalletRun.ListOfUsedMethod, Lng.KommentareFuerMSGBOX(100), "After creating file for Settings by pallet run"))
                        Else
                            mdlAddOnsAccessPoints.RunAddOns(APPSetting.UseAddOns.UseAddOnAfterCreatingFileForSettingsByPalletRun.Use, APPSetting.UseAddOns.UseAddOnAfterCreatingFileForSettingsByPalletRun.ListOfUsedMethod, Lng.KommentareFuerMSGBOX(100), "After creating file for Settings by pallet run")
                        End If
                End Select
            End With
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Function IsFirstRow(Row As Integer) As Boolean
        Return Row = 0
    End Function

    Private Function IsLastRow(Row As Integer) As Boolean
        ' The row count comes from the text box through Val, so non-numeric text gives -1 and no
        ' row counts as the last one.
        Return Row = Val(tbx_ReihenRichtungAnzahlDerVersaetze.Text) - 1
    End Function

    Private Function IsFirstColumn(Col As Integer) As Boolean
        Return Col = 0
    End Function

    Private Function IsLastColumn(Col As Integer) As Boolean
        ' The column count comes from the text box through Val, so non-numeric text gives -1 and
        ' no column counts as the last one.
        Return Col = Val(tbx_SpannplatzRichtungAnzahlDerVersaetze.Text) - 1
    End Function

    Private Function IsUngeradeAnzahlZeilen(RowCount As Integer) As Boolean
        Try
            ' Integer division is compared with floating division: 5\2 is 2 but 5/2 is 2.5, so 5
            ' is odd. For 4 both give 2, so 4 is even. IsGeradeAnzahlZeilen is the exact
            ' complement.
            If RowCount \ 2 <> RowCount / 2 Then
                Return True
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        Return False
    End Function

    Private Function IsGeradeAnzahlZeilen(RowCount As Integer) As Boolean
        Try
            If RowCount \ 2 = RowCount / 2 Then
                Return True
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        Return False
    End Function

    Private Function IsUngeradeZeilenNummer(Row As Integer) As Boolean
        Try
            ' This is the same parity test applied to a zero-based row index, so row 0 counts as
            ' even.
            If Row \ 2 <> Row / 2 Then
                Return True
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        Return False
    End Function

    Private Function IsGeradeZeilenNummer(Row As Integer) As Boolean
        Try
            If Row \ 2 = Row / 2 Then
                Return True
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Builds the picture path from the status name plus a suffix naming the neighbours the
    ''' serpentine chain links this cell to, stores the picture name in the cell's Tag and shows the
    ''' picture. A row or column outside the grid is silently ignored.
    ''' </summary>
    Public Sub SetPictureInFictureBox(row As Integer, col As Integer, imgFileTyp As String)
        Dim folder As String
        Dim rowCount As Integer
        Try
            ' imgFileTyp is the status part of the file name, such as "FreeForMeasure" or
            ' "BlockedForMeasure".
            folder = APPSetting.FolderAlleUserEinstellungen & "Files\PalletPictures\"
            With dgvFictureAssignment
                If row < 0 OrElse col < 0 Then Exit Sub
                If row >= .RowCount OrElse col >= .ColumnCount Then Exit Sub
                Dim cell As DataGridViewCell = .Item(col, row)
                ' CInt throws on empty or non-numeric text, and the exception is caught and logged
                ' below.
                rowCount = CInt(tbx_ReihenRichtungAnzahlDerVersaetze.Text)
                Dim pic As String = folder & imgFileTyp
                Select Case True
                    ' The single-row and single-column cases are chosen from the APPSetting
                    ' counts, but first and last are judged from the text boxes. A 1x1 pallet gets
                    ' the plain picture with no connectors.
                    Case APPSetting.SpannplatzRichtungAnzahlDerVersaetze = 1 And APPSetting.ReihenRichtungAnzahlDerVersaetze = 1
                        pic &= ".png"
                    ' With one column the chain is vertical: row 0 at the top links down, the
                    ' bottom row links up, and rows between link both ways.
                    Case APPSetting.SpannplatzRichtungAnzahlDerVersaetze = 1
                        Select Case True
                            Case IsFirstRow(row)
                                pic &= "_Connect_Bottom.png"
                            Case IsLastRow(row)
                                pic &= "_Connect_Top.png"
                            Case Else
                                pic &= "_Connect_Top_Bottom.png"
                        End Select
                    ' With one row the chain is horizontal: the first column links right, the last
                    ' links left, and the columns between link both ways.
                    Case APPSetting.ReihenRichtungAnzahlDerVersaetze = 1
                        Select Case True
                            Case IsFirstColumn(col)
                                pic &= "_Connect_Right.png"
                            Case IsLastColumn(col)
                                pic &= "_Connect_Left.png"
                            Case Else
                                pic &= "_Connect_Right_Left.png"
                        End Select
                    ' The bottom row always runs left to right, and the direction alternates on
                    ' each row going up. Whether a row turns at its left or right end depends on
                    ' its distance from the bottom, so the row index parity is combined with the
                    ' row count parity.
                    Case Else
                        Select Case True
                            ' The top row runs left to right when the row count is odd: its first
                            ' column comes up from below and links right, and its last column ends
                            ' the chain. When the row count is even the top row runs right to
                            ' left, so the chain ends at the first column.
                            Case IsFirstRow(row)
                                Select Case True
                                    Case IsFirstColumn(col)
                                        Select Case True
                                            Case IsUngeradeAnzahlZeilen(rowCount)
                                                pic &= "_Connect_Right_Bottom.png"
                                            Case IsGeradeAnzahlZeilen(rowCount)
                                                pic &= "_Connect_Right.png"
                                        End Select
                                    Case IsLastColumn(col)
                                        Select Case True
                                            Case IsUngeradeAnzahlZeilen(rowCount)
                                                pic &= "_Connect_Left.png"
                                            Case IsGeradeAnzahlZeilen(rowCount)
                                                pic &= "_Connect_Left_Bottom.png"
                                        End Select
                                    Case Else
                                        pic &= "_Connect_Right_Left.png"
                                End Select
                            ' The bottom row starts the chain at place 1 in the first column and
                            ' climbs at the last column.
                            Case IsLastRow(row)
                                Select Case True
                                    Case IsFirstColumn(col)
                                        pic &= "_Connect_Right.png"
                                    Case IsLastColumn(col)
                                        pic &= "_Connect_Left_Top.png"
                                    Case Else
                                        pic &= "_Connect_Right_Left.png"
                                End Select
                            ' With 3 rows, row 1 runs right to left: it is entered at the last
                            ' column from below (Left_Bottom) and left from the first column
                            ' upward (Right_Top). With 4 rows, row 1 runs left to right, so the
                            ' ends swap to Right_Bottom and Left_Top.
                            Case Else
                                Select Case True
                                    Case IsFirstColumn(col)
                                        Select Case True
                                            Case IsUngeradeAnzahlZeilen(rowCount)
                                                Select Case True
                                                    Case IsGeradeZeilenNummer(row)
                                                        pic &= "_Connect_Right_Bottom.png"
                                                    Case IsUngeradeZeilenNummer(row)
                                                        pic &= "_Connect_Right_Top.png"
                                                End Select
                                            Case IsGeradeAnzahlZeilen(rowCount)
                                                Select Case True
                                                    Case IsGeradeZeilenNummer(row)
                                                        pic &= "_Connect_Right_Top.png"
                                                    Case IsUngeradeZeilenNummer(row)
                                                        pic &= "_Connect_Right_Bottom.png"
                                                End Select
                                        End Select
                                    Case IsLastColumn(col)
                                        Select Case True
                                            Case IsUngeradeAnzahlZeilen(rowCount)
                                                Select Case True
                                                    Case IsGeradeZeilenNummer(row)
                                                        pic &= "_Connect_Left_Top.png"
                                                    Case IsUngeradeZeilenNummer(row)
                                                        pic &= "_Connect_Left_Bottom.png"
                                                End Select
                                            Case IsGeradeAnzahlZeilen(rowCount)
                                                Select Case True
                                                    Case IsGeradeZeilenNummer(row)
                                                        pic &= "_Connect_Left_Bottom.png"
                                                    Case IsUngeradeZeilenNummer(row)
                                                        pic &= "_Connect_Left_Top.png"
                                                End Select
                                        End Select
                                    Case Else
                                        pic &= "_Connect_Right_Left.png"
                                End Select
                        End Select
                End Select
                ' Without folder or extension the tag reads like
                ' "BlockedForMeasure_Connect_Right", so both the status and the connectors can be
                ' read back from the cell.
                cell.Tag = IO.Path.GetFileNameWithoutExtension(pic)
                ShowImageFromFile(dgvFictureAssignment, col, row, pic, -1)
            End With
        Catch ex As Exception
            WriteError(ex.StackTrace, True, True)
        End Try
    End Sub

    ''' <summary>
    ''' Turns a one-based place number into a zero-based cell by walking the serpentine order, with
    ''' the size read from the file. For 2 rows by 3 columns, places 1 to 3 map to row 1, columns 0,
    ''' 1 and 2, and places 4 to 6 map to row 0, columns 2, 1 and 0. Returns Nothing for a number
    ''' outside 1 to rows*cols or on error.
    ''' </summary>
    Private Function MeasurePlace(PlaceNumber As Integer) As RowCol
        Dim rc As RowCol
        Dim passendeSpaltenAnzahl, passendeZeilenAnzahl As Integer
        Dim testRichtungSpalte As String
        Dim spalteGemesseneRichtung, zeilenAnzahl As Integer
        Try
            rc = New RowCol
            curPlace = 0
            ' The RowCount key gives the outer loop count, so the number of rows, whatever the
            ' variable is named.
            passendeSpaltenAnzahl = Math.Max(1, IniRead("Settings", "RowCount", 1,
                  APPSetting.FolderAlleUserEinstellungen & "ForTestReleasedList.ini"))
            passendeZeilenAnzahl = Math.Max(1, IniRead("Settings", "ColumnCount", 1,
                  APPSetting.FolderAlleUserEinstellungen & "ForTestReleasedList.ini"))
            testRichtungSpalte = "Plus"
            spalteGemesseneRichtung = -1
            ' zeilenAnzahl is the current row and starts at the bottom row index.
            zeilenAnzahl = passendeSpaltenAnzahl - 1
            For spalte As Integer = passendeSpaltenAnzahl - 1 To 0 Step -1
                For zeile As Integer = 0 To passendeZeilenAnzahl - 1
                    curPlace += 1
                    ' The column moves one step before the check, so the start value -1 gives
                    ' column 0 for the first place.
                    Select Case testRichtungSpalte
                        Case "Plus"
                            spalteGemesseneRichtung += 1
                        Case "Minus"
                            spalteGemesseneRichtung -= 1
                    End Select
                    If PlaceNumber = curPlace Then
                        rc.Row = zeilenAnzahl
                        rc.Col = spalteGemesseneRichtung
                        Return rc
                    End If
                Next
                ' After each row the walk moves up one row and reverses direction. Setting the
                ' column to the count or to -1 puts it one step outside the grid, so the next step
                ' lands on the edge column.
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
            WriteError(ex.StackTrace, True, True)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' The grid is built first because SetSettings checks cells against its RowCount and
    ''' ColumnCount, and sizing comes last so it uses the final row and column counts.
    ''' </summary>
    Private Sub ShowFictureSettings()
        Try
            CreateFictureAssignmentDGV()
            ' An existing file is loaded; otherwise a new one is created from the text box values.
            Select Case IO.File.Exists(APPSetting.FolderAlleUserEinstellungen & "ForTestReleasedList.ini")
                Case True
                    SetSettings("UseSettings")
                Case False
                    SetSettings("New")
            End Select
            SizeRowsColsFictureAssignment()
        Catch ex As Exception
            WriteError(ex.StackTrace, True, True)
        End Try
    End Sub

    Private Sub CreateFictureAssignmentDGV(Optional col As Integer = -1 ,Optional row As Integer = -1)
        With dgvFictureAssignment
            Try
                ' The grid may only be changed on the thread that created it, so the call is
                ' repeated there and this one returns.
                If .InvokeRequired Then
                    .Invoke(Sub()
                                Call CreateFictureAssignmentDGV(col,row)
                            End Sub)
                    Exit Sub
                End If
                Dim CellImage As DataGridViewImageColumn
                Dim Spannplätze = CInt(tbx_SpannplatzRichtungAnzahlDerVersaetze.Text)
                Dim Reihen      = CInt(tbx_ReihenRichtungAnzahlDerVersaetze.Text)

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

                For SpannplatzDurchphase = 0 To (Spannplätze - 1)

                    CellImage = New DataGridViewImageColumn()
                    .Columns.Add(CellImage)

                    CellImage.Resizable = DataGridViewTriState.False
                    CellImage.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter

                    CellImage.SortMode = DataGridViewColumnSortMode.NotSortable
                    CellImage.HeaderText = (SpannplatzDurchphase + 1).ToString()

                Next SpannplatzDurchphase

                ' Every cell starts with the same state picture, chosen by the all places
                ' checkbox.
                Dim imgFileTyp As String = "FreeForMeasure"
                If Not ChkAllPlaces.Checked Then imgFileTyp = "BlockedForMeasure"

                ' Columns are added before RowCount is set, so every new row gets an image cell in
                ' each column.
                .RowCount = Reihen

                .ColumnHeadersDefaultCellStyle.Font = New Font("Open Sans", 12, FontStyle.Bold)
                .RowHeadersDefaultCellStyle.Font = New Font("Open Sans", 12, FontStyle.Bold)
                .ColumnHeadersDefaultCellStyle.ForeColor = Color.Yellow
                .RowHeadersDefaultCellStyle.ForeColor = Color.Yellow

                For ReihenDurchphase As Integer = 0 To (Reihen - 1)

                    .Rows(ReihenDurchphase).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
                    ' Header text counts from the bottom, so the bottom row is row 1, matching
                    ' place 1 of the serpentine.
                    .Rows(ReihenDurchphase).HeaderCell.Value = (Reihen - ReihenDurchphase).ToString()

                    For SpannplatzDurchphase = 0 To (Spannplätze - 1)

                        Call SetPictureInFictureBox(ReihenDurchphase,SpannplatzDurchphase,imgFileTyp)

                    Next SpannplatzDurchphase
                Next ReihenDurchphase

                ' Multi-pallet places are recalculated only outside a loaded routine. The call
                ' must also come from a column or row change (col or row above -1) where the
                ' pallet's stored size differs from the textbox.
                If Not RoutineIsLoaded Then

                    If MultiPallet.Use Then
                        Dim Pallet = MultiPallet.CurPallet
                        If Not Pallet Is Nothing Then
                            If col > -1 AndAlso Not Pallet.Columns.Count = Spannplätze Then
                                ' PalletNumber is 1-based and is passed as PalletNumber - 1.
                                Pallet.Place = CalculatedPlaces(dgvFictureAssignment,Pallet.PalletNumber - 1)
                            ElseIf row > -1 AndAlso Not Pallet.Rows.Count = Reihen Then
                                Pallet.Place = CalculatedPlaces(dgvFictureAssignment,Pallet.PalletNumber - 1)
                            End If
                        End If
                    End If

                End If
                .ResumeLayout()
            Catch ex As Exception
                Call WriteError(ex.StackTrace,True,False)
            End Try
        End With
    End Sub

    ''' <summary>
    ''' Fits the grid between the controls above it and the bottom of the tab, splitting the height
    ''' evenly over the rows and the width over the columns.
    ''' </summary>
    Private Sub SizeRowsColsFictureAssignment()
        With dgvFictureAssignment
            Try
                ' This check avoids dividing by a zero row count and sizing a grid that has no
                ' height.
                If .Height <= 0 OrElse .RowCount <= 0 Then
                    Return
                End If
                .SuspendLayout()

                ' When MultiPallet is Nothing it counts as not in use, and the grid goes below the
                ' start offsets group. The doubled margin leaves a gap to the control above.
                .Top = If(MultiPallet?.Use, TlpMultiPallet.Bottom + .Margin.Top * 2, grb_StartOffsets.Bottom + .Margin.Top * 2)

                .Height = PalettenLaufRegister.Bottom - .Top - 10

                ' For example, a height of 450, a header of 40 and 5 rows give 410/5*0.99 = 81.18,
                ' rounded to 81. The 0.99 leaves slack because scroll bars are off.
                Dim intRowHeight As Integer = CInt((.Height - .ColumnHeadersHeight) / .RowCount * 0.99)
                ' The template height also applies to rows added later.
                .RowTemplate.Height = intRowHeight

                Dim intColWidth As Integer = CInt((.Width - .RowHeadersWidth) / .ColumnCount)

                ' The last column fills the remaining width, taking up the rounding remainder so
                ' the columns span the whole grid.
                For i As Integer = 0 To .ColumnCount - 1
                    If i = .ColumnCount - 1 Then
                        .Columns(i).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                    Else
                        .Columns(i).Width = intColWidth
                    End If
                Next

                For i As Integer = 0 To .RowCount - 1
                    .Rows(i).Height = intRowHeight
                Next

            Catch ex As Exception
                WriteError(ex.StackTrace, True, False)
            Finally
                .ResumeLayout()
            End Try
        End With
    End Sub

    Private Function MyMeasurePlace(Row As Integer,Col As Integer) As Boolean
        Try
            curPlace = 0
            Dim Path = IO.Path.Combine(APPSetting.FolderAlleUserEinstellungen,"ForTestReleasedList.ini")

            Dim ColumnCount = IniRead("Settings" ,"ColumnCount" ,"" ,Path)
            Dim Col_1       = IniRead("Position" ,    "Col_1"   ,"" ,Path)

            ' The settings file is rewritten from the grid when it is missing or lacks the column
            ' count or the first position key.
            If (Not IO.File.Exists(Path) Or ColumnCount = "" Or Col_1 = "") Then
                Call WriteForTestReleasedIni()
            End If

            Dim RowCount            = CInt(IniRead("Settings" ,"RowCount"    ,1,Path))
            Dim ColCount            = CInt(IniRead("Settings" ,"ColumnCount" ,1,Path))

            Dim Richtung        = "Plus"
            Dim ColStartRowUp   = -1
            Dim RowStartColUp   = RowCount - 1

            For RowDownDurchphase = (RowCount - 1) To 0 Step -1
                For ColDurchphase = 0 To (ColCount - 1)
                    curPlace += 1
                    Select Case Richtung
                        Case "Plus"
                            ColStartRowUp   += 1
                        Case "Minus"
                            ColStartRowUp  -= 1
                    End Select
                    Select Case True
                        ' Same serpentine as MeasurePlace. Here RowStartColUp is the row index and
                        ' ColStartRowUp the column index.
                        Case Row         = RowStartColUp        And Col       = ColStartRowUp
                            ' Returns the stored release state of that place. A missing key counts
                            ' as released.
                            Return IniRead("ReleaseStatus",curPlace,True,Path)
                    End Select
                Next
                RowStartColUp  -= 1

                Select Case Richtung
                    Case "Plus"
                        Richtung        = "Minus"
                        ColStartRowUp   = ColCount
                    Case "Minus"
                        Richtung        = "Plus"
                        ColStartRowUp = -1
                End Select
            Next RowDownDurchphase
        Catch ex As Exception
            Call WriteError(ex.StackTrace,True,False)
        End Try
        ' A position outside the grid, or a failure, also counts as released.
        Return True
    End Function
End Class
