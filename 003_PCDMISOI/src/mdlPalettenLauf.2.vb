' Sets up and runs a pallet measuring run in which several places on a fixture grid are measured
' one after another in a serpentine order. Place release states and the grid size come from
' ForTestReleasedList.ini. The program list is kept in the grid
' FrmHaupt.dgvMessauftragListenPalettenlauf and stored as semicolon-separated lines in
' PalettenprogrammeListe.ini or a chosen SIP file. Before the run starts, PalettenprogrammStarten
' copies the part program and its side files to "_copy" names. PalettenLaufVorbereiten then loads
' that copy into PCDLRN with events muted. StarteinstellungenPalettenlauf and
' PalettenDateiSchreiben fill the shared offsets dX, dY and dZ for the current place, and the
' other routines read them.
Imports System.IO
Imports PCDMIS_OI.PalletRun.Multi

Module mdlPalettenLauf

    ''' <summary>
    ''' Scratch colour shared by the list load and row insert routines; it is reassigned for every
    ''' row before use.
    ''' </summary>
    Private TextFarbe As Color

    ''' <summary>
    ''' Cached start picture filled lazily by StartBildLaden; the same instance is given to every
    ''' row that has no picture of its own.
    ''' </summary>
    Private StartBild As Image

    ''' <summary>
    ''' Gets the data for all the pallet places which are enabled
    ''' </summary>
    Public Sub GetPalletPlaces()
        ' Places are numbered 1 to RowCount*ColumnCount and are appended to the shared
        ' PalletPlaces list in ascending order. FirstPalletPlace is therefore the lowest released
        ' number. Any exception, such as an unconvertible ini value, is logged and ends the scan
        ' early.
        Try

            '' Open "ForTestReleasedList.ini" and read the existing pallet places
            Dim IniPath As String = Path.Combine(APPSetting.FolderAlleUserEinstellungen, "ForTestReleasedList.ini")

            ' Both counts default to 1, so a missing ini gives a single place; for example, 3 rows
            ' and 4 columns give places 1 to 12.
            Dim RowCount As Integer = IniRead("Settings", "RowCount", 1, IniPath)
            Dim ColumnCount As Integer = IniRead("Settings", "ColumnCount", 1, IniPath)
            Dim AmountOfPlaces As Integer = RowCount * ColumnCount

            '' What status of ForTestReleasedList.ini -> State for the single Pallet place
            For i As Integer = 1 To AmountOfPlaces

                ' The default of True makes a place with no ReleaseStatus entry count as released;
                ' the string is converted to Boolean in the next test.
                Dim retValue As String = IniRead("ReleaseStatus", i, True, IniPath)

                If retValue Then
                    PalletPlaces.Add(i)
                End If
            Next

            '' Which is the first pallet place?
            If PalletPlaces?.Count > 0 Then
                FirstPalletPlace = PalletPlaces(0)
            End If

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub


    ''' <summary>
    ''' Checks if a Palet place is Enabled or not? -> The status of the place will be defined by the "green and red" conditions
    ''' Returns true or false
    ''' </summary>
    Public Function PalletPlaceBlocked(place As ClsPlace, cell As DataGridViewImageCell) As Boolean
        ' Returns True only for a tag starting with BlockedForMeasure or NotEnabled, or for a
        ' colour tag on a place whose Use flag is off. Every other tag, a missing tag, a null
        ' argument and an exception give False.
        Try
            '' Rating for a "null" cell or place is always false!
            If cell Is Nothing OrElse place Is Nothing Then Return False

            Dim tag As String = cell.Tag?.ToString()

            If String.IsNullOrEmpty(tag) Then
                '' if the Tag was removed, the place is not blocked
                Return False
            Else
                Dim CMP As StringComparison = StringComparison.InvariantCultureIgnoreCase

                ' This prefix test is case-sensitive, while the colour names below are compared
                ' case-insensitively.
                If tag.StartsWith("BlockedForMeasure") OrElse tag.StartsWith("NotEnabled") Then
                    Return True
                ElseIf tag.Equals("green", CMP) OrElse tag.Equals("yellow", CMP) OrElse tag.Equals("red", CMP) Then
                    '' "red", "green" or "yellow" -> it is possible to measure or NOT to measure
                    Return Not place.Use
                End If
            End If

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try

        '' if by something is gone wrong...
        Return False
    End Function

    ''' <summary>
    ''' Stellt die DatagridView "dgvMessauftragListenPalettenlauf" von Form FrmHaupt für den Palettenlauf vor
    ''' </summary>
    Public Sub PalettenlaufProgrammeListeFormatierung()
        ' Requires at least six columns and one existing row: the columns are renamed by index
        ' first, so every later access by name depends on that order.
        Try
            With FrmHaupt.dgvMessauftragListenPalettenlauf
                .Columns(0).Name = "Nummer_Liste"
                .Columns(1).Name = "Grafik_Liste"
                .Columns(2).Name = "Programm_Liste"
                .Columns(3).Name = "Pfad_Liste"
                .Columns(4).Name = "BildPfad_Liste"
                .Columns(5).Name = "Barcode_Liste"

                .Columns("Nummer_Liste").Resizable = DataGridViewTriState.False
                .Columns("Nummer_Liste").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                .Columns("Grafik_Liste").Resizable = DataGridViewTriState.True
                .Columns("Grafik_Liste").DefaultCellStyle.NullValue = Nothing
                .Columns("Programm_Liste").Resizable = DataGridViewTriState.False
                .Columns("Pfad_Liste").Resizable = DataGridViewTriState.False
                .Columns("Pfad_Liste").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                .Columns("BildPfad_Liste").Resizable = DataGridViewTriState.False
                .Columns("Barcode_Liste").Resizable = DataGridViewTriState.False

                ' Row 0 gets the start picture scaled to a width of 200, and its height is set
                ' from the configured Palettenlauf picture height.
                Dim Bild As DataGridViewImageCell = .Item("Grafik_Liste", 0)
                Bild.Value = PicResizeByWidth(APPAdresse & "Start.jpg", 200)

                .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
                .Rows(0).Height = PictureSize.Palettenlauf.Hoehe

                .AllowUserToDeleteRows = False
            End With
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Startet Einstellungen Tab 4.1 Palettenlauf
    ''' </summary>
    Public Sub StarteinstellungenPalettenlauf()
        ' The two direction labels are joined into a key. The axis named first (clamping place
        ' direction) feeds dX, the second (row direction) feeds dY, and the remaining axis feeds
        ' dZ. For example, "ZX" gives dX = StartOffsetZ, dY = StartOffsetX and dZ = StartOffsetY.
        ' Any other key leaves dX, dY and dZ unchanged.
        Try
            Select Case FrmHaupt.Lbl_SpannplatzRichtung.Text & FrmHaupt.Lbl_ReihenRichtung.Text
                Case "XY"
                    dX = APPSetting.StartOffsetX
                    dY = APPSetting.StartOffsetY
                    dZ = APPSetting.StartOffsetZ
                Case "XZ"
                    dX = APPSetting.StartOffsetX
                    dY = APPSetting.StartOffsetZ
                    dZ = APPSetting.StartOffsetY
                Case "YZ"
                    dX = APPSetting.StartOffsetY
                    dY = APPSetting.StartOffsetZ
                    dZ = APPSetting.StartOffsetX
                Case "YX"
                    dX = APPSetting.StartOffsetY
                    dY = APPSetting.StartOffsetX
                    dZ = APPSetting.StartOffsetZ
                Case "ZX"
                    dX = APPSetting.StartOffsetZ
                    dY = APPSetting.StartOffsetX
                    dZ = APPSetting.StartOffsetY
                Case "ZY"
                    dX = APPSetting.StartOffsetZ
                    dY = APPSetting.StartOffsetY
                    dZ = APPSetting.StartOffsetX
            End Select
            ' The counts and offsets must be stored before PalettenDateiSchreiben runs, because it
            ' reads Offset_X and Offset_Y from APPSetting. A non-numeric text box throws here, and
            ' the remaining steps are skipped.
            APPSetting.Anzahl_X = CInt(FrmHaupt.tbx_SpannplatzRichtungAnzahlDerVersaetze.Text)
            APPSetting.Anzahl_Y = CInt(FrmHaupt.tbx_ReihenRichtungAnzahlDerVersaetze.Text)
            APPSetting.Offset_X = CDbl(FrmHaupt.tbx_SpannplatzRichtungOffset.Text)
            APPSetting.Offset_Y = CDbl(FrmHaupt.tbx_ReihenRichtungOffset.Text)
            APPSetting.AktuellerLaufPalette = CInt(FrmHaupt.tbx_AktuellerLauf.Text)
            ' Run 1 keeps the plain start offsets; every later run recomputes dX and dY for its
            ' place.
            If APPSetting.AktuellerLaufPalette <> 1 Then PalettenDateiSchreiben()
            ' The variables are written and the element coordinates converted only after the
            ' offsets above are final, and only when a coordinate system for the pallet offset is
            ' named.
            If Not String.IsNullOrEmpty(WKSFuerPalettenVersatz) Then
                VariablenInHP2Schreiben()
                Call ElementKoordinatenUmrechnen()
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Berechnet die Versätze für den aktuellen Lauf
    ''' </summary>
    Private Sub PalettenDateiSchreiben()
        ' Walks the places in serpentine order: along the first row dX grows by Offset_X, and each
        ' following row reverses direction while dY grows by Offset_Y. It stops at the place in
        ' tbx_AktuellerLauf, leaving dX, dY and dZ at that place's values. If the run number is
        ' larger than the place count, the values after the last row remain.
        Try
            Dim ReihenVorzeichen As String = "Plus"
            Select Case FrmHaupt.Lbl_SpannplatzRichtung.Text & FrmHaupt.Lbl_ReihenRichtung.Text
                Case "XY"
                    ' The first offset is subtracted up front because the loop adds Offset_X
                    ' before it checks place 1, so place 1 ends at the plain start value.
                    dX = APPSetting.StartOffsetX - APPSetting.Offset_X
                    dY = APPSetting.StartOffsetY
                    dZ = APPSetting.StartOffsetZ
                Case "XZ"
                    dX = APPSetting.StartOffsetX - APPSetting.Offset_X
                    dY = APPSetting.StartOffsetZ
                    dZ = APPSetting.StartOffsetY
                Case "YZ"
                    dX = APPSetting.StartOffsetY - APPSetting.Offset_X
                    dY = APPSetting.StartOffsetZ
                    dZ = APPSetting.StartOffsetX
                Case "YX"
                    dX = APPSetting.StartOffsetY - APPSetting.Offset_X
                    dY = APPSetting.StartOffsetX
                    dZ = APPSetting.StartOffsetZ
                Case "ZX"
                    dX = APPSetting.StartOffsetZ - APPSetting.Offset_X
                    dY = APPSetting.StartOffsetX
                    dZ = APPSetting.StartOffsetY
                Case "ZY"
                    dX = APPSetting.StartOffsetZ - APPSetting.Offset_X
                    dY = APPSetting.StartOffsetY
                    dZ = APPSetting.StartOffsetX
            End Select
            Dim LaufZaehler As Integer = 0
            For i = 1 To CInt(FrmHaupt.tbx_ReihenRichtungAnzahlDerVersaetze.Text)
                For j = 1 To CInt(FrmHaupt.tbx_SpannplatzRichtungAnzahlDerVersaetze.Text)
                    LaufZaehler = LaufZaehler + 1
                    Select Case ReihenVorzeichen
                        Case "Plus"
                            dX = dX + APPSetting.Offset_X
                        Case "Minus"
                            dX = dX - APPSetting.Offset_X
                    End Select
                    ' Exit Try leaves both loops at once, keeping the offsets of the matched
                    ' place.
                    If LaufZaehler = CInt(FrmHaupt.tbx_AktuellerLauf.Text) Then
                        Exit Try
                    End If
                Next
                ' At the end of a row the offset steps one row along, and dX is nudged by one
                ' Offset_X so that the next row's first place sits directly beside the last place
                ' of this row. With 3 places per row: place 3 has dX = start + 2·Ox. The nudge
                ' gives start + 3·Ox, and place 4 in Minus mode gets start + 2·Ox and dY = start +
                ' Oy. Place 5 then gets start + Ox.
                dY = dY + APPSetting.Offset_Y
                Select Case ReihenVorzeichen
                    Case "Plus"
                        ReihenVorzeichen = "Minus"
                        dX = dX + APPSetting.Offset_X
                    Case "Minus"
                        ReihenVorzeichen = "Plus"
                        dX = dX - APPSetting.Offset_X
                End Select
            Next
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Is there any measure place after the currect measure place, which is released
    ''' </summary>
    ''' <returns></returns>
    Private Function IsLastMeasuredPart() As Boolean
        ' Checks only the places after the current run, up to AnzahlProgramme. If none lie in that
        ' range, the loop is empty and True is returned; an exception also ends with True.
        Try
            For i = (APPSetting.AktuellerLaufPalette + 1) To AnzahlProgramme

                ' A missing ReleaseStatus entry defaults to 1, so it counts as released and makes
                ' the result False.
                Dim Release = CBool(IniRead("ReleaseStatus", i, 1, APPSetting.FolderAlleUserEinstellungen & "ForTestReleasedList.ini"))

                If Release Then
                    '' There is unmeasured and not blocked part
                    Return False
                End If

            Next

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Gets the row number in the Grid FrmHaupt.dgvMessauftragListenPalettenlauf
    ''' </summary>
    ''' <param name="dgv"></param>
    ''' <returns></returns>
    Public Function GetRowNumber(dgv As DataGridView) As Integer
        ' Numbers rows from the bottom, starting at 1: with 4 offset rows, grid index 3 gives 1
        ' and index 0 gives 4. If an exception occurs, such as having no current row,
        ' APPSetting.CurRow is returned instead.
        Try
            Dim AnzahlDerVersaetzeSpannplatzRichtung As Integer = APPSetting.SpannplatzRichtungAnzahlDerVersaetze '' X
            Dim AnzahlDerVersaetzeReihenRichtung As Integer = APPSetting.ReihenRichtungAnzahlDerVersaetze      '' Y
            '' row number = Zahl der Reihen - Momentane Position
            Dim Row As Integer = AnzahlDerVersaetzeReihenRichtung - dgv.CurrentRow.Index
            Return Row
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        ''Sicherheit
        Return APPSetting.CurRow
    End Function

    ''' <summary>
    ''' Gets the part number within the row in the Grid FrmHaupt.dgvMessauftragListenPalettenlauf
    ''' </summary>
    ''' <param name="dgv"></param>
    ''' <returns></returns>
    Public Function GetPartInRowRowNumber(dgv As DataGridView) As Integer
        Try
            Dim AnzahlDerVersaetzeSpannplatzRichtung As Integer = APPSetting.SpannplatzRichtungAnzahlDerVersaetze   '' X
            Dim AnzahlDerVersaetzeReihenRichtung As Integer = APPSetting.ReihenRichtungAnzahlDerVersaetze   '' Y

            '' row number = Zahl der Reihen - Momentane Position
            Dim Row As Integer = AnzahlDerVersaetzeReihenRichtung - dgv.CurrentRow.Index - 1

            Dim Column As Integer = dgv.CurrentCell.ColumnIndex   '' 0...N-1

            '' Row - column
            If (Row Mod 2 = 0) = True Then
                '' Row is even, the left side of the grid is always the 0 position
                Return Column + 1
            Else
                '' Row is uneven
                Return AnzahlDerVersaetzeSpannplatzRichtung - Column
            End If

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        ''Sicherheit
        Return APPSetting.PartNumberInRow
    End Function

    ''' <summary>
    ''' Zero-based grid coordinates of a measuring place; the default value is row 0, column 0.
    ''' </summary>
    Public Structure RowCol
        Dim Col As Integer
        Dim Row As Integer
    End Structure

    ''' <summary>
    ''' Converts a one-based place number into grid coordinates using the same serpentine walk. It
    ''' starts at the bottom grid row going left to right and reverses direction on every row above.
    ''' With 2 rows and 3 columns: place 1 gives (row 1, col 0), place 3 gives (row 1, col 2), place
    ''' 4 gives (row 0, col 2) and place 6 gives (row 0, col 0). A number outside the range, or an
    ''' exception, returns the default (0, 0).
    ''' </summary>
    Private Function MyMeasurePlaceRowCol(ByVal PlaceNumber As Integer) As RowCol
        Try
            Dim ReturnVal As New RowCol
            Dim iCnt As Integer = 0
            Dim RowCount As Integer = CInt(IniRead("Settings", "RowCount", 1, APPSetting.FolderAlleUserEinstellungen & "ForTestReleasedList.ini"))
            Dim ColumnCount As Integer = CInt(IniRead("Settings", "ColumnCount", 1, APPSetting.FolderAlleUserEinstellungen & "ForTestReleasedList.ini"))
            Dim ReihenVorzeichen As String = "Plus"
            Dim CurColumn As Integer = -1
            Dim CurRow As Integer = RowCount - 1

            For lRow = RowCount - 1 To 0 Step -1
                For lCol = 0 To ColumnCount - 1
                    iCnt = iCnt + 1
                    Select Case ReihenVorzeichen
                        Case "Plus"
                            CurColumn += 1
                        Case "Minus"
                            CurColumn -= 1
                    End Select
                    If PlaceNumber = iCnt Then
                        ReturnVal.Row = CurRow
                        ReturnVal.Col = CurColumn
                        Return ReturnVal
                    End If
                Next
                CurRow -= 1
                Select Case ReihenVorzeichen
                    Case "Plus"
                        ReihenVorzeichen = "Minus"
                        ' Starting one column past either edge lets the first step of the next row
                        ' land on that edge column.
                        CurColumn = ColumnCount
                    Case "Minus"
                        ReihenVorzeichen = "Plus"
                        CurColumn = -1
                End Select
            Next

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Liest zu messendes Programm und Freigabe
    ''' </summary>
    ''' <param name="dgv">Name des Datagrid</param>
    Public Sub AktuellesProgrammUndFreigabeLesenPalettenlauf(dgv As DataGridView)
        ' Requires APPSetting.AktuellerLaufPalette to be set. When the place is released and its
        ' grid cell holds a value, the cell shows the in-action picture and becomes the current
        ' cell. ProgrammVerzeichnis is then pointed at the program copy whether or not the cell
        ' was found.
        Try
            '' Read "Freigabe" (Release)
            APPSetting.FicturePlaceResetPalettenlauf = IniRead("ReleaseStatus", APPSetting.AktuellerLaufPalette, True, APPSetting.FolderAlleUserEinstellungen & "ForTestReleasedList.ini")

            Dim placeRowCol As RowCol = MyMeasurePlaceRowCol(APPSetting.AktuellerLaufPalette)

            ' Guards against a place that lies outside the current grid size, for example when the
            ' ini describes more rows or columns than the grid has.
            If dgv.RowCount - 1 >= placeRowCol.Row And dgv.ColumnCount - 1 >= placeRowCol.Col Then

                FixturePicturePalettenlauf = dgv.Rows(placeRowCol.Row).Cells(placeRowCol.Col).Value

                If FixturePicturePalettenlauf IsNot Nothing Then

                    If APPSetting.FicturePlaceResetPalettenlauf Then

                        Dim cnsFile As String = Path.Combine(APPSetting.FolderAlleUserEinstellungen, "Files\PalletPictures\CMM_In_Action.png")
                        Dim pic As Boolean = ShowImageFromFile(dgv, placeRowCol.Col, placeRowCol.Row, cnsFile, -1)

                        Dim row As DataGridViewRow = dgv.Rows(placeRowCol.Row)
                        ' The row height is shrunk to 90 percent only while the current cell is
                        ' changed and then restored, so the row keeps its original height.
                        Dim oldRowHeight = row.Height
                        row.Height *= 0.9
                        dgv.CurrentCell = dgv(placeRowCol.Col, placeRowCol.Row)
                        row.Height = oldRowHeight
                    End If

                End If

            End If

            ' PPcopie is the "_copy" program path set by PalettenprogrammStarten, so the run uses
            ' the copied program, not the selected original.
            ProgrammVerzeichnis = PPcopie

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Copies each existing file to a sibling named with "_copy" before the extension, overwriting
    ''' any earlier copy. For example, C:\P\Part.CAD becomes C:\P\Part_copy.CAD. Files that do not
    ''' exist are skipped silently. It returns False only if a copy is not found afterwards or an
    ''' exception occurs.
    ''' </summary>
    Private Function CopyExists(ByVal list As List(Of String)) As Boolean
        Try
            '' Copies the existing files ...
            For Each filePath In list

                If File.Exists(filePath) Then
                    '' get its parameters (allow extension "PRG_copy.P2X", "PRG_copy.CAD" "PRG_copy.cfg")
                    Dim dirName As String = Path.GetDirectoryName(filePath)
                    Dim name As String = Path.GetFileNameWithoutExtension(filePath)
                    Dim ext As String = "_copy" & Path.GetExtension(filePath)
                    Dim fName As String = Path.Combine(dirName, name & ext)

                    FileIO.FileSystem.CopyFile(filePath, fName, True)
                    If Not File.Exists(fName) Then Return False
                End If
            Next

            Return True

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Steuert Programmstart im Palettenlauf
    ''' </summary>
    Public Function PalettenprogrammStarten() As Boolean
        ' Does its work only when the current run equals StartSpannplatz; for any other run it
        ' returns False without copying anything. The wait form is closed in every case through
        ' the Finally block.
        Try

            Auswahl = FrmHaupt.lbl_AusgewaehltesProgramm.Text

            ' Texts of three characters or fewer are treated as no program selected.
            If Auswahl.Length <= 3 Then Return False

            If APPSetting.AktuellerLaufPalette = StartSpannplatz Then

                ' With the local copy option on, Auswahl is re-read from ProgrammVerzeichnis after
                ' ProgrammKopieBereitstellen, so the copy names below are derived from the path
                ' left there.
                If APPSetting.MessungMitLokalerProgrammKopie = True Then
                    ProgrammVerzeichnis = Auswahl
                    FrmHaupt.ProgrammKopieBereitstellen(ProgrammVerzeichnis)
                    Auswahl = ProgrammVerzeichnis
                End If

                ' The directory and the name without extension form the base of every copy name;
                ' for example, D:\Progs\Housing.PRG gives D:\Progs\Housing_copy.PRG and
                ' D:\Progs\Housing_copy.MiniRoutines.xml.
                Dim basePath As String = Path.Combine(Path.GetDirectoryName(Auswahl), Path.GetFileNameWithoutExtension(Auswahl))

                PPcopie = $"{basePath}{"_copy"}.PRG"
                Dim fPATH_Minirouten As String = $"{basePath}.MiniRoutines.xml"
                Dim fPATH_copy_Minirouten As String = $"{basePath}{"_copy"}.MiniRoutines.xml"
                Dim fPATH_Qdasdata As String = $"{basePath}.QdasData.xml"
                Dim fPATH_copy_Qdasdata As String = $"{basePath}{"_copy"}.QdasData.xml"

                Dim Rechte As New Engine.UserAccessRights(PPcopie)
                ' The result of the permission check for copying next to PPcopie decides below
                ' whether any file is copied at all.
                Dim CopyRights As Boolean = Rechte.DirectoryPermissionsExist(APPSetting.FolderAlleUserEinstellungen, PPcopie, "FileCopy", Nothing)

                If File.Exists(Auswahl) = True Then
                    If CopyRights = True Then
                        ' The program and its five companion files share the same base name;
                        ' companions that are absent are skipped by CopyExists.
                        Dim fileList As New List(Of String) From {Auswahl,
                                                                  Path.ChangeExtension(Auswahl, ".P2X"),
                                                                  Path.ChangeExtension(Auswahl, ".CAD"),
                                                                  Path.ChangeExtension(Auswahl, ".cfg"),
                                                                  Path.ChangeExtension(Auswahl, ".val"),
                                                                  Path.ChangeExtension(Auswahl, ".ce_cfg")}

                        ' A failed copy sets MRNotFound, the same flag that is set when the copy
                        ' rights are missing.
                        If CopyExists(fileList) = False Then
                            MRNotFound = True
                            Return False
                        End If
                        ProgrammVerzeichnis = PPcopie
                        If Not File.Exists(fPATH_Minirouten) Then
                            fPATH_Minirouten = Path.Combine(Path.GetDirectoryName(Auswahl), Path.GetFileNameWithoutExtension(Auswahl) & ".MiniRoutines.xml")
                        End If
                        If File.Exists(fPATH_Minirouten) Then File.Copy(fPATH_Minirouten, fPATH_copy_Minirouten, True)

                        If Not File.Exists(fPATH_Qdasdata) Then
                            fPATH_Qdasdata = Path.Combine(Path.GetDirectoryName(Auswahl), Path.GetFileNameWithoutExtension(Auswahl) & ".QdasData.xml")
                        End If
                        If File.Exists(fPATH_Qdasdata) Then
                            File.Copy(fPATH_Qdasdata, fPATH_copy_Qdasdata, True)

                            ' After copying, the Qdas file is edited so that its PartData K1802
                            ' value holds the path of the copied program.
                            XmlChangeValue(fPATH_copy_Qdasdata, "PartData", "K1802", PPcopie)

                        End If
                    Else
                        '' There are no enough rights to copy the PRG
                        MRNotFound = True
                        Return False
                    End If
                    PPcopie = $"{basePath}{"_copy"}.PRG" '' Transfer the path to the MiniRoutines in the program
                    '' Transfer the PRG-Information of InitValue to Data
                    Return PalettenLaufVorbereiten()
                Else
                    ' A selected program file that does not exist is reported, and the start is
                    ' aborted.
                    InfoProgrammNichtGefunden(Auswahl)
                    Return False
                End If
            End If

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        Finally
            If FrmWarten?.IsHandleCreated Then FrmWarten.Close()
        End Try

        Return False

    End Function

    Public Function PalettenLaufVorbereiten() As Boolean
        ' The event objects are saved so that the Finally block can restore them; the same block
        ' puts the edit window back to its previous visibility.
        Dim Pcd_EventsBACK As PCDLRN.ApplicationObjectEvents = FrmHaupt.PCD_Events
        Dim Pcd_EventsMSCHBACK As PCDLRN.Machine = FrmHaupt.Pcd_EventsMaschine
        Dim DraftMode As Boolean

        Try
            ' The part is cleared first, so that only a successfully loaded routine leaves a part
            ' for the steps below.
            PCD.Part = Nothing

            ' A load failure resets the job and returns False before any add-ons run.
            If Not FrmHaupt.LoadRoutine(ProgrammVerzeichnis, False) Then
                MRNotFound = True
                Call ResetJob()
                Return False
            End If

            System.Threading.Thread.Sleep(100)

            RunAddOns(APPSetting.UseAddOns.UseAddOnAfterPartProgramWasOpen.Use,
                      APPSetting.UseAddOns.UseAddOnAfterPartProgramWasOpen.ListOfUsedMethod,
                      Lng.KommentareFuerMSGBOX(102), "After Part Program Was Open")

            '' Schaffung der Variablen PCD.App und PCD.Part
            If PCD.App Is Nothing Then
                ' When no application object exists yet, one is obtained via COM and given up to
                ' 300 to become ready.
                PCD.App = GetObject("", "PCDLRN.Application")
                PCD.App?.WaitUntilReady(300)
            End If

            PCD.Part = PCD.App?.ActivePartProgram

            If PCD.Part IsNot Nothing Then
                DraftMode = PCD.Part.EditWindow.Visible
                ' Events are detached and the edit window is hidden while the program structure is
                ' written. This way, command changes do not reach the form's event handlers; both
                ' are restored in Finally.
                FrmHaupt.PCD_Events = Nothing
                FrmHaupt.Pcd_EventsMaschine = Nothing
                PCD.Part.EditWindow.Visible = False
                PCD.Part.EditWindow.CommandMode()
                ' The structure is written only if every required parameter is found; otherwise
                ' the method ends with False.
                If AlleParameterGefunden() Then
                    Return StrukturInsProgrammSchreiben()   '' siehe PCDLRNMultiPlace
                End If
            End If

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        Finally
            FrmHaupt.PCD_Events = Pcd_EventsBACK
            FrmHaupt.Pcd_EventsMaschine = Pcd_EventsMSCHBACK
            If PCD.Part IsNot Nothing Then
                PCD.Part.EditWindow.Visible = DraftMode
            End If
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Returns the start picture, loaded once into memory and shared by all rows.
    ''' </summary>
    Private Function StartBildLaden() As Image
        ' The file is read once and copied into a new Bitmap so the using block can dispose the
        ' file-backed image; the cached copy must not be disposed by callers because every row
        ' shares it.
        If StartBild Is Nothing Then
            Using img As Image = Image.FromFile(APPAdresse & "Start.jpg")
                StartBild = New Bitmap(img)
            End Using
        End If
        Return StartBild
    End Function

    ''' <summary>
    ''' Each line of the list file is split on semicolons into program, path, barcode, picture path
    ''' and status. The barcode and status are read only when a line has exactly five fields. A line
    ''' with fewer than four fields throws, and because the exception is caught, the remaining lines
    ''' are not loaded.
    ''' </summary>
    Public Sub SchaltflaechePalettenprogrammListeLaden()

        Const [Goto] As Boolean = True

        Dim Method = New StackTrace().GetFrame(0).GetMethod().Name
        Dim Datei As String = ""

        Dim Zeile As String()

        Dim WarWert As Integer

        Try
            Dim dgv As DataGridView = FrmHaupt.dgvMessauftragListenPalettenlauf

            dgv.Columns("Grafik_Liste").Width = PictureSize.Palettenlauf.Breite
            dgv.Rows(0).Height = PictureSize.Palettenlauf.Hoehe

            ' When APPEinstellungenPfadWaehlbar is False, the list lives in the per-user settings
            ' folder; when it is True, it lives in the common settings folder.
            ' SchaltflaechePalettenprogrammListeSpeichern uses the same choice, so a save followed
            ' by a load round-trips.
            Select Case APPSetting.APPEinstellungenPfadWaehlbar
                Case Not [Goto]
                    Datei = APPSetting.FolderAlleUserEinstellungen & "PalettenprogrammeListe.ini"
                Case [Goto]
                    '' Pfad: C:\ProgramData\
                    Datei = APPSetting.FolderAlleEinstellungen & "PalettenprogrammeListe.ini"
            End Select

            Dim lFile = GetFileContent(Method, Datei, Nothing)

            If lFile.Length > 0 Then

                dgv.SuspendLayout()
                ' The grid is grown one row ahead of each write, so that line n fills row n-1 and
                ' one empty row stays at the end. For example, three lines leave RowCount 4, with
                ' rows 0 to 2 filled.
                dgv.RowCount = 1
                For Each ZeileLesen In lFile

                    Zeile = ZeileLesen.Split(";"c)

                    dgv.RowCount += 1
                    WarWert += 1

                    dgv.Item("Programm_Liste", WarWert - 1).Value = Zeile(0)
                    dgv.Item("Pfad_Liste", WarWert - 1).Value = Zeile(1)
                    dgv.Item("BildPfad_Liste", WarWert - 1).Value = Zeile(3)

                    If 5 = Zeile.Length Then
                        dgv.Item("Barcode_Liste", WarWert - 1).Value = Zeile(2)
                        ' A status of 1 marks the row as blocked in FarbeGesperrt; any other
                        ' number gives FarbeFrei. Later this text colour is the only carrier of
                        ' the status when the list is saved.
                        TextFarbe = IIf(CDbl(Zeile(4)) = 1, APPSetting.FarbeGesperrt, APPSetting.FarbeFrei)
                    Else
                        TextFarbe = APPSetting.FarbeFrei
                    End If
                    dgv.Rows(WarWert - 1).DefaultCellStyle.ForeColor = TextFarbe

                    ' Only an existing picture file is loaded and scaled to width 200; otherwise
                    ' the shared start picture is shown.
                    If File.Exists(Zeile(3)) = True Then

                        'Bild in Spalte 1
                        Dim bild As DataGridViewImageCell = dgv.Item("Grafik_Liste", WarWert - 1)
                        bild.Value = PicResizeByWidth(Zeile(3), 200)

                        dgv.Item("BildPfad_Liste", WarWert - 1).Value = Zeile(3)
                    Else
                        dgv.Item("Grafik_Liste", WarWert - 1).Value = StartBildLaden()
                    End If
                Next
                dgv.ResumeLayout()
            End If

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Inserts an empty row in front of grid index AktuelleZeile by copying all rows into the
    ''' module arrays with a blank entry added, then rebuilding the grid. For example, rows A, B, C
    ''' with AktuelleZeile 1 become A, blank, B, C. If the index is not below RowCount, the grid is
    ''' only rebuilt.
    ''' </summary>
    Public Sub ZeilePalettenlaufHinzufuegen(ByVal AktuelleZeile)
        Try
            Dim dgv As DataGridView
            dgv = FrmHaupt.dgvMessauftragListenPalettenlauf

            Dim Zeile As Integer
            Dim Anzahl As Integer = 0

            For Zeile = 0 To dgv.RowCount - 1

                ReDim Preserve ListeProgramm(Anzahl)
                ReDim Preserve ListePfadProgramm(Anzahl)
                ReDim Preserve ListeBC(Anzahl)
                ReDim Preserve ListeBild(Anzahl)
                ReDim Preserve ListStatus(Anzahl)

                ' The blank entry takes index Anzahl, and the arrays grow by one more so that the
                ' current row can still be stored right after it.
                If Zeile = AktuelleZeile Then
                    ListeProgramm(Anzahl) = ""
                    ListePfadProgramm(Anzahl) = ""
                    ListeBC(Anzahl) = ""
                    ListeBild(Anzahl) = ""
                    ListStatus(Anzahl) = 0

                    Anzahl += 1
                    ReDim Preserve ListeProgramm(Anzahl)
                    ReDim Preserve ListePfadProgramm(Anzahl)
                    ReDim Preserve ListeBC(Anzahl)
                    ReDim Preserve ListeBild(Anzahl)
                    ReDim Preserve ListStatus(Anzahl)
                End If


                ListeProgramm(Anzahl) = dgv.Rows(Zeile).Cells("Programm_Liste").Value
                ListePfadProgramm(Anzahl) = dgv.Rows(Zeile).Cells("Pfad_Liste").Value
                ListeBC(Anzahl) = dgv.Rows(Zeile).Cells("Barcode_Liste").Value
                ListeBild(Anzahl) = dgv.Rows(Zeile).Cells("BildPfad_Liste").Value

                ' The status is derived from the text colour: FarbeFrei or black means free (0)
                ' and any other colour means blocked (1).
                Select Case dgv.Rows(Zeile).DefaultCellStyle.ForeColor

                    Case APPSetting.FarbeFrei, Color.Black
                        ListStatus(Anzahl) = 0 'status
                    Case Else
                        ListStatus(Anzahl) = 1 ' status

                End Select

                Anzahl += 1


            Next
            ' The rebuild grows the grid one row ahead of each write, and the final decrement
            ' removes the extra row. With four entries, RowCount runs up to 5 and ends at 4.
            dgv.RowCount = 1
            For Zeile = 0 To Anzahl - 1
                dgv.RowCount += 1

                dgv.Rows(Zeile).Cells("Programm_Liste").Value = ListeProgramm(Zeile)
                dgv.Rows(Zeile).Cells("Pfad_Liste").Value = ListePfadProgramm(Zeile)
                dgv.Rows(Zeile).Cells("Barcode_Liste").Value = ListeBC(Zeile)
                dgv.Rows(Zeile).Cells("BildPfad_Liste").Value = ListeBild(Zeile)

                If ListStatus(Zeile) = 0 Then 'status
                    TextFarbe = APPSetting.FarbeFrei
                Else
                    TextFarbe = APPSetting.FarbeGesperrt
                End If

                dgv.Rows(Zeile).DefaultCellStyle.ForeColor = TextFarbe

                ' The blank entry has no picture path, so it gets the shared start picture.
                If File.Exists(ListeBild(Zeile)) = True Then

                    'Bild in Spalte 1
                    Dim bild As DataGridViewImageCell = dgv.Item("Grafik_Liste", Zeile)
                    bild.Value = PicResizeByWidth(ListeBild(Zeile), 200)

                    dgv.Rows(Zeile).Cells("BildPfad_Liste").Value = ListeBild(Zeile)
                Else
                    dgv.Rows(Zeile).Cells("Grafik_Liste").Value = StartBildLaden()
                End If
            Next
            dgv.RowCount -= 1

            ' Only four of the five arrays are shrunk back to one element here.
            ReDim ListeProgramm(0)
            ReDim ListePfadProgramm(0)
            ReDim ListeBC(0)
            ReDim ListeBild(0)

            dgv = Nothing

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' ListeSpeichernPalettenlauf: Speichert Messauftragsliste als SIP-Datei
    ''' </summary>
    ''' <remarks>
    ''' Leere Zellen werden nicht gespeichert, Pfad wird als absoluter Pfad geschrieben
    ''' </remarks>
    Public Sub ListeSpeichernPalettenlauf()

        ' Writes only rows that have a program name, in the same five-field order that
        ' SchaltflaechePalettenprogrammListeLaden reads. The status is taken from the text colour
        ' as in the other routines. Cancelling the dialog, a grid with one row or no qualifying
        ' rows leaves the file and the loaded list name untouched.
        Dim Method = New StackTrace().GetFrame(0).GetMethod().Name

        Try
            Using FileS As New SaveFileDialog With {
                .Filter = Lng.SpeichernLadenMenu(2) & " (*.SIP)|*.SIP||",
                .InitialDirectory = Listenpfad,
                .RestoreDirectory = True,
                .FileName = ""
            }

                If FileS.ShowDialog = DialogResult.OK Then
                    Dim dgv = FrmHaupt.dgvMessauftragListenPalettenlauf

                    If dgv.RowCount > 1 Then
                        Dim lines As New List(Of String)

                        Dim status As Integer = 0
                        For Each row As DataGridViewRow In dgv.Rows

                            If Not row.IsNewRow Then

                                Select Case row.DefaultCellStyle.ForeColor

                                    Case APPSetting.FarbeFrei, Color.Black

                                        status = 0

                                    Case Else

                                        status = 1

                                End Select

                                If Not String.IsNullOrEmpty(row.Cells("Programm_Liste").FormattedValue) Then
                                    lines.Add(String.Join(";"c, row.Cells("Programm_Liste").FormattedValue, row.Cells("Pfad_Liste").FormattedValue, row.Cells("Barcode_Liste").FormattedValue, row.Cells("BildPfad_Liste").FormattedValue, status))
                                End If
                            End If
                        Next

                        If lines.Count > 0 Then
                            WriteFileContent(Method, FileS.FileName, lines, Nothing)
                            ' The saved file becomes the loaded Palettenlauf list, and the window
                            ' title is refreshed to show it.
                            APPSetting.GeladeneListe.Palettenlauf = FileS.FileName
                            FrmHaupt.SchowTitle()
                        End If
                    End If
                End If
            End Using

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Speichert die Palettenprogrammliste, um sie beim nächsten Mal nicht neu eingeben zu müssen.
    ''' </summary>
    Public Sub SchaltflaechePalettenprogrammListeSpeichern()

        ' Unlike the SIP export, this routine calls WriteFileContent even when no row qualifies,
        ' handing it an empty list for the settings file.
        Const [Goto] As Boolean = True

        Dim Method = New StackTrace().GetFrame(0).GetMethod().Name
        Dim datei As String

        Try
            Dim dgv As DataGridView = FrmHaupt.dgvMessauftragListenPalettenlauf

            Dim lines As New List(Of String)

            Dim status As Integer = 0
            If dgv.RowCount > 1 Then
                For Each row As DataGridViewRow In dgv.Rows

                    If Not row.IsNewRow Then
                        If Not String.IsNullOrEmpty(row.Cells("Programm_Liste").FormattedValue) Then

                            Select Case row.DefaultCellStyle.ForeColor

                                Case APPSetting.FarbeFrei, Color.Black

                                    status = 0

                                Case Else

                                    status = 1

                            End Select

                            lines.Add(String.Join(";"c, row.Cells("Programm_Liste").FormattedValue, row.Cells("Pfad_Liste").FormattedValue, row.Cells("Barcode_Liste").FormattedValue, row.Cells("BildPfad_Liste").FormattedValue, status))
                        End If
                    End If
                Next
            End If

            datei = Nothing
            Select Case APPSetting.APPEinstellungenPfadWaehlbar

                Case Not [Goto]

                    datei = APPSetting.FolderAlleUserEinstellungen & "PalettenprogrammeListe.ini"

                Case [Goto]

                    '' Pfad: C:\ProgramData\
                    datei = APPSetting.FolderAlleEinstellungen & "PalettenprogrammeListe.ini"

            End Select

            WriteFileContent(Method, datei, lines, Nothing)

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try

    End Sub

End Module
