Imports System.IO
Imports System.Runtime.CompilerServices

''' <summary>
''' Holds the single-run grid's logic: naming its columns, filling rows from dialogs and files,
''' saving rows as semicolon lines and starting a measurement from a clicked picture. Every method
''' after the formatting routine finds cells by the column names set there.
''' </summary>
Friend Module mdlEinzelllauf
    ''' <summary>
    ''' Scratch colour shared by the loading and insertion routines; each sets it just before it is
    ''' applied to a row's ForeColor.
    ''' </summary>
    Private TextFarbe As Color

    ''' <summary>
    ''' Lock flag from the optional fifth field of a loaded line: 1 means locked, any other number
    ''' means free.
    ''' </summary>
    Private Gesperrt As Integer

    ''' <summary>
    ''' Must run before any other routine here, because they all address cells by these names rather
    ''' than by index. Row 0 gets the picture height and the default start image, scaled to a width
    ''' of 200.
    ''' </summary>
    Public Sub GridMessauftragEinzellFormatierung()
        Try
            With frmHaupt.dgvMessauftragEinzell
                .Columns(0).Name = "Nummer_Einzell"
                .Columns(1).Name = "Grafik_Einzell"
                .Columns(2).Name = "Programm_Einzell"
                .Columns(3).Name = "Pfad_Einzell"
                .Columns(4).Name = "BildPfad_Einzell"
                .Columns(5).Name = "Barcode_Einzell"

                .Columns("Nummer_Einzell").Resizable = DataGridViewTriState.[False]
                .Columns("Nummer_Einzell").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

                .Columns("Grafik_Einzell").Resizable = DataGridViewTriState.True
                .Columns("Grafik_Einzell").DefaultCellStyle.NullValue = Nothing

                .Columns("Programm_Einzell").Resizable = DataGridViewTriState.[False]

                .Columns("Pfad_Einzell").Resizable = DataGridViewTriState.[False]
                .Columns("Pfad_Einzell").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft

                .Columns("Barcode_Einzell").Resizable = DataGridViewTriState.[False]

                .Columns("BildPfad_Einzell").Resizable = DataGridViewTriState.[False]

                .Rows(0).Height = PictureSize.Einzellauf.Hoehe

                .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
                CType(.Item("Grafik_Einzell", 0), DataGridViewImageCell).Value = PicResizeByWidth(APPAdresse & "Start.jpg", 200)
                .AllowUserToDeleteRows = False
            End With
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' row_Col(0) is the row index and row_Col(1) the column index, both as strings. The column is
    ''' compared with integers, so "1" chooses the picture, "2" the program and "5" the barcode;
    ''' every other column does nothing.
    ''' </summary>
    Public Sub DgvSingleRunSetup(ByVal sender As Object, row_Col() As String, Optional insertRow As Boolean = False)
        Try
            Dim dgv As DataGridView = CType(sender, DataGridView)

            ' The grid is made writable only while a setup routine runs and is read-only again
            ' afterwards.
            dgv.ReadOnly = False

            Select Case row_Col(1)
                Case 1
                    'Bilder einrichten
                    BildEinrichten(sender, row_Col(0))
                Case 2
                    'Einzelläufe einrichten
                    ProgrammEinrichten(sender, row_Col(0), insertRow)
                Case 5
                    'Barcode einrichten
                    BarCodeEinrichten(sender, row_Col(0))
            End Select
            dgv.ReadOnly = True

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' A picture can only be attached to a row that already has a program name; otherwise the
    ''' operator gets an info message.
    ''' </summary>
    Private Sub BildEinrichten(ByVal sender As Object, ByVal row As Integer)
        Try
            Dim myDataGrid As DataGridView = CType(sender, DataGridView)

            If Not String.IsNullOrEmpty(myDataGrid.Rows(row).Cells("Programm_Einzell")?.Value) Then
                Dim res = LoadImageByOFD()

                If res.Result = DialogResult.OK Then

                    CType(myDataGrid.Item("Grafik_Einzell", row), DataGridViewImageCell).Value = PicResizeByWidth(res.File, 200)
                    myDataGrid.Columns("BildPfad_Einzell").HeaderText = "BildPfad"
                    myDataGrid.Rows(row).Cells("BildPfad_Einzell").Value = res.File

                    ' Stores the picture's folder with a trailing backslash for later use, so
                    ' "D:\Bilder\a.jpg" gives "D:\Bilder\".
                    PfadBildEinzelllauf = Path.GetDirectoryName(res.File) & "\"

                    ResetLoadedList(myDataGrid)
                End If
            Else
                InfoNochKeinProgrammEingerichtet()
            End If


        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Puts the chosen .prg file into the row, resets that row's picture, picture path and lock
    ''' colour, and remembers the folder as the start folder for the next dialog.
    ''' </summary>
    Private Sub ProgrammEinrichten(ByVal sender As Object, ByVal row As Integer, Optional insertRow As Boolean = False)
        Try
            Dim myDataGrid As DataGridView = CType(sender, DataGridView)
            Using ofd As New OpenFileDialog()

            ofd.Filter = $"{Lng.SpeichernLadenMenu(3)} (*.prg)|*.PRG|{Lng.SpeichernLadenMenu(9)}|*.*"
            ofd.InitialDirectory = PfadPPStarten

            ofd.RestoreDirectory = True
            ofd.Multiselect = False
            ofd.FileName = ""
            If ofd.ShowDialog() = DialogResult.OK Then

                ' The row is inserted before it is filled, so the chosen program lands in the new
                ' empty row and the old entry moves down.
                If insertRow Then
                    InsertDgvRow(myDataGrid, row)
                End If

                ' Keeps one empty row at the end of the grid: with RowCount 3, filling row 2
                ' raises RowCount to 4.
                If row + 1 = myDataGrid.RowCount Then
                    myDataGrid.RowCount += 1
                End If

                myDataGrid.Rows(row).Cells("Programm_Einzell").Value = Path.GetFileName(ofd.FileName)
                ' The path is stored with a trailing backslash, so path and name can later be
                ' joined by plain concatenation to start the program.
                myDataGrid.Rows(row).Cells("Pfad_Einzell").Value = Path.GetDirectoryName(ofd.FileName) & "\"
                myDataGrid.Rows(row).DefaultCellStyle.ForeColor = APPSetting.FarbeFrei
                myDataGrid.Rows(row).Cells("Grafik_Einzell").Value = Image.FromFile(APPAdresse & "Start.jpg".ToString)
                myDataGrid.Rows(row).Cells("BildPfad_Einzell").Value = ""
                PfadPPStarten = Path.GetDirectoryName(ofd.FileName) & "\"

                ResetLoadedList(myDataGrid)
            End If
            End Using
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Column 2 is Programm_Einzell, so a barcode can only be set up for a row that has a program.
    ''' </summary>
    Private Sub BarCodeEinrichten(ByVal sender As Object, ByVal row As Integer)
        Try
            Dim myDataGrid As DataGridView = CType(sender, DataGridView)

            If Not String.IsNullOrEmpty(myDataGrid(2, row).Value) Then
                ' The target row is handed to the barcode form through the shared mye variable
                ' before the form is shown without blocking.
                mye = row
                frmBarCodeEinrichten.Show()
            Else
                InfoNochKeinProgrammEingerichtet()
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the grid from the shared settings file, one semicolon-separated line per row in the
    ''' order name;path;barcode;picture path;optional lock flag.
    ''' </summary>
    Public Sub SchaltflaecheEinzelllaufLaden()
        ' The name of this method is passed along with the file access calls.
        Dim funcName As String = New StackTrace().GetFrame(0).GetMethod().Name

        Try
            Dim myDataGrid As DataGridView = frmHaupt.dgvMessauftragEinzell
            Dim anzahl As Integer

            myDataGrid.SuspendLayout()
            myDataGrid.Columns("Grafik_Einzell").Width = PictureSize.Einzellauf.Breite
            myDataGrid.Rows(0).Height = PictureSize.Einzellauf.Hoehe

            ' The flag is raised for the whole refill and lowered after ResumeLayout.
            FilterGestartet = True

            Dim fileName As String = Path.Combine(APPSetting.FolderAlleUserEinstellungen, "EinzellaufEinrichtung.ini")
            Dim einzellListe() As String = GetFileContent(funcName, fileName, Nothing)

            If einzellListe.Length > 0 Then
                ' Cuts the grid down to one row before refilling; rows are only cleared when the
                ' file returned at least one line.
                myDataGrid.RowCount = 1

                For Each einzellzeile In einzellListe
                    Dim einzell = einzellzeile.Split(";"c)
                    'Spalte(0)= Programmname
                    'Spalte(1)= Programmpfad
                    'Spalte(2)= Barcode
                    'Spalte(3)= Bildpfad
                    Dim name As String = String.Empty

                    ' With filter text present, a line is kept only when the chosen field contains
                    ' FilterKrit, ignoring case. Setting 3 filters by path, 4 by barcode and
                    ' anything else by name. While APP_Open is false, the name stays empty and
                    ' only an empty FilterKrit lets a line through.
                    If Not String.IsNullOrEmpty(frmHaupt.tbx_PPFilter.Text) Then
                        If APPSetting.APP_Open Then
                            Select Case APPSetting.ProgrammeFilternNach
                                Case 3
                                    name = einzell(1)
                                Case 4
                                    name = einzell(2)
                                Case Else
                                    name = einzell(0)
                            End Select
                        End If

                        If Not name.ToUpper.Contains(FilterKrit.ToUpper) Then
                            Continue For
                        End If
                    End If

                    ' The row count grows before each row is filled, so one empty row always
                    ' follows the data. With two lines kept, RowCount goes 1, 2, 3, rows 0 and 1
                    ' are filled and row 2 stays empty.
                    myDataGrid.RowCount += 1
                    anzahl += 1

                    ' A line with fewer than four fields throws on this block, which ends the
                    ' whole loop in the error handler.
                    myDataGrid("Programm_Einzell", anzahl - 1).Value = einzell(0)
                    myDataGrid("Pfad_Einzell", anzahl - 1).Value = einzell(1)
                    myDataGrid("Barcode_Einzell", anzahl - 1).Value = einzell(2)
                    myDataGrid("BildPfad_Einzell", anzahl - 1).Value = einzell(3)
                    ' Lines with only four fields, or any number other than 1 in the fifth, are
                    ' shown in the free colour.
                    If einzell.Length = 5 Then
                        Gesperrt = CInt(einzell(4))

                        TextFarbe = CType(IIf(Gesperrt = 1, APPSetting.FarbeGesperrt, APPSetting.FarbeFrei), Color)


                    Else
                        TextFarbe = APPSetting.FarbeFrei
                    End If
                    myDataGrid.Rows(anzahl - 1).DefaultCellStyle.ForeColor = TextFarbe
                    '-- Prüft, ob eine Grafik existiert und lädt diese, die Grafik muss im gleichen Verzeichnis sein
                    If IO.File.Exists(einzell(3)) Then
                        CType(myDataGrid("Grafik_Einzell", anzahl - 1), DataGridViewImageCell).Value = PicResizeByWidth(einzell(3), 200)
                        myDataGrid("BildPfad_Einzell", anzahl - 1).Value = einzell(3)
                    Else
                        myDataGrid("Grafik_Einzell", anzahl - 1).Value = Image.FromFile(APPAdresse & "Start.jpg")
                    End If
                Next
            End If

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        Finally
            frmHaupt.dgvMessauftragEinzell.ResumeLayout()

            FilterGestartet = False
        End Try
    End Sub

    ''' <summary>
    ''' Appends rows from a comma-separated import file chosen by the operator. The main form is
    ''' hidden and the filter text cleared while rows are added.
    ''' </summary>
    Public Sub GuiDateiImport()
        Try
            With frmHaupt.MessauftragEinrichten
                .InitialDirectory = PfadImportGUIEinzelllauf
                .Filter = $"{Lng.SpeichernLadenMenu(2)}  |*.*|{Lng.SpeichernLadenMenu(9)}|*.*"
                .FileName = ""
                .Multiselect = False
            End With
            'FOF->Auswahl
            'Der Wert in FileName ist ein String
            frmHaupt.MessauftragEinrichten.ShowDialog()
            ' FileName was cleared before the dialog opened, so an empty value here means the
            ' dialog was cancelled.
            Dim Dateiname As String = frmHaupt.MessauftragEinrichten.FileName
            'Wenn nichts angegeben (Cancel gedrückt) ist die Datei raus
            If Dateiname <> "" Then
                Dim wert As Array
                Dim Zeilennummer As Integer
                ' Despite its name, this variable holds the free file number used by FileOpen,
                ' LineInput and FileClose.
                Dim RowCount As Integer = FreeFile()
                Dim DateiOffen As Boolean = False
                Try
                    Dim Split As Array = Strings.Split(Dateiname, "\")
                    ' Remembers the import folder by cutting off the last path segment:
                    ' "D:\Listen\a.txt" becomes "D:\Listen\".
                    PfadImportGUIEinzelllauf = Left(Dateiname, Len(Dateiname) - Len(Split(Split.Length - 1)))
                    frmHaupt.Visible = False
                    frmHaupt.tbx_PPFilter.Text = ""
                    'Auf die Datei zugreifen mit dem Dateisystemobjekt
                    FileOpen(RowCount, Dateiname, OpenMode.Input)
                    DateiOffen = True
                    ' The first line of the file is read here and then overwritten by the loop, so
                    ' it never becomes a row.
                    Dateiname = LineInput(RowCount)

                Catch ex0 As Exception
                    If Not DateiOffen Then
                        frmHaupt.Visible = True
                        Throw
                    End If
                End Try

                ' Each step is wrapped in its own empty Catch, so a bad line is skipped or only
                ' partly applied while the rest of the file is still read.
                Do Until EOF(RowCount)
                    Try
                        Dateiname = LineInput(RowCount)
                    Catch ex2 As Exception
                    End Try

                    Try
                        wert = Split(Dateiname, ",")
                        Dim ll As Integer = wert.Length
                        Try
                            ' Lines whose first field trims to "leer", in any case, add no row.
                            If Trim(wert(0)).ToLower <> "leer" Then
                                ' New entries go into the current empty last row, and the count is
                                ' raised so an empty row again follows.
                                Zeilennummer = frmHaupt.dgvMessauftragEinzell.RowCount - 1
                                frmHaupt.dgvMessauftragEinzell.RowCount += 1
                                Dim Split2 As Array
                                Dim PPName As String
                                Dim PPPfad As String
                                Try
                                    ' Field 0 is a full program path; the text after the last
                                    ' backslash becomes the name and the rest, including that
                                    ' backslash, the folder. Row numbers are stored starting at 1.
                                    Split2 = Strings.Split(wert(0), "\")
                                    PPName = Split2(Split2.Length - 1)
                                    PPPfad = Strings.Left(wert(0), wert(0).Length - PPName.Length)
                                    frmHaupt.dgvMessauftragEinzell.Rows(Zeilennummer).DefaultCellStyle.ForeColor = APPSetting.FarbeFrei
                                    frmHaupt.dgvMessauftragEinzell.Rows(Zeilennummer).Cells("Nummer_Einzell").Value = Zeilennummer + 1
                                    frmHaupt.dgvMessauftragEinzell.Rows(Zeilennummer).Cells("Programm_Einzell").Value = PPName
                                    frmHaupt.dgvMessauftragEinzell.Rows(Zeilennummer).Cells("Pfad_Einzell").Value = PPPfad
                                Catch ex3 As Exception
                                End Try


                                Try
                                    ' Field 1 is an optional picture path; a line with no second
                                    ' field, or a missing file, leaves the row without a loaded
                                    ' picture.
                                    If IO.File.Exists(wert(1)) Then
                                        CType(frmHaupt.dgvMessauftragEinzell.Item("Grafik_Einzell", Zeilennummer), DataGridViewImageCell).Value = PicResizeByWidth(wert(1).ToString, 200)
                                        frmHaupt.dgvMessauftragEinzell.Rows(Zeilennummer).Cells("BildPfad_Einzell").Value = wert(1)
                                    End If
                                Catch ex As Exception
                                End Try
                            End If
                        Catch ex4 As Exception
                        End Try

                    Catch ex5 As Exception
                    End Try

                Loop

                FileClose(RowCount)
                frmHaupt.Visible = True
            End If
        Catch ex As UnauthorizedAccessException
            'Falls die Datei doch nicht lesbar ist
            MessageBox.Show(New Form() With {.TopMost = True}, ex.Message, FullVersion, MessageBoxButtons.OK, MessageBoxIcon.Hand)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Saves the grid to a .SIN file in the same format as the settings file, so a saved list can
    ''' be read back by the loader.
    ''' </summary>
    Public Sub ListeSpeichernEinzell()
        Dim funcName As String = New StackTrace().GetFrame(0).GetMethod().Name

        Try
            Using saveNotePad As New SaveFileDialog()
                'Ausgabe des Dialogs
                saveNotePad.Filter = $"{Lng.SpeichernLadenMenu(2)} (*.SIN)|*.SIN||"
                saveNotePad.InitialDirectory = Listenpfad
                saveNotePad.RestoreDirectory = True
                saveNotePad.FileName = ""
                'FOF->Auswahl
                If saveNotePad.ShowDialog() = DialogResult.OK Then

                    Dim myDataGrid As DataGridView = frmHaupt.dgvMessauftragEinzell

                    If myDataGrid.RowCount > 0 Then

                        Dim einzellListe As List(Of String) = New List(Of String)

                        For Each row As DataGridViewRow In myDataGrid.Rows

                            If row.IsNewRow Then Continue For

                            Dim istgesperrt As Integer

                            ' The lock state is not stored in a cell; it is read back from the row
                            ' colour, where the free colour or black means 0 and any other colour
                            ' means 1.
                            Select Case row.DefaultCellStyle.ForeColor
                                Case APPSetting.FarbeFrei, Color.Black
                                    istgesperrt = 0
                                Case Else
                                    istgesperrt = 1
                            End Select

                            ' Rows without a program name, such as the empty last row, are left
                            ' out of the file.
                            If Not String.IsNullOrEmpty(CStr(row.Cells("Programm_Einzell").FormattedValue)) Then

                                einzellListe.Add(String.Join(New String({";"c}), {row.Cells("Programm_Einzell").FormattedValue, row.Cells("Pfad_Einzell").FormattedValue, row.Cells("Barcode_Einzell").FormattedValue,
                                                                 row.Cells("BildPfad_Einzell").FormattedValue,
                                                                             istgesperrt}))
                            End If
                        Next

                        ' Nothing is written for an empty list, and then the loaded-list name is
                        ' not changed either. The title is still refreshed.
                        If einzellListe.Count > 0 Then
                            WriteFileContent(funcName, saveNotePad.FileName, einzellListe, Nothing)

                            APPSetting.GeladeneListe.Einzellauf = saveNotePad.FileName
                        End If

                        frmHaupt.SchowTitle()
                    End If
                End If
            End Using
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Starts the measurement only for a click on a program's picture cell, for a row that has a
    ''' program and is not shown in a locked colour.
    ''' </summary>
    Public Sub ProgrammEinzellStarten(e As DataGridViewCellMouseEventArgs)
        Try
            Dim myDataGrid As DataGridView = frmHaupt.dgvMessauftragEinzell
            myDataGrid.HitTest(e.Location.X, e.Location.Y)
            If e.ColumnIndex > -1 And e.RowIndex > -1 Then

                If myDataGrid.Columns(e.ColumnIndex).Name = "Grafik_Einzell" Then
                    If Not myDataGrid.Rows(e.RowIndex).Cells("Programm_Einzell").Value = "" Then
                        ' The lock state is again read from the row colour; any colour other than
                        ' the free colour or black counts as locked.
                        Select Case myDataGrid.Rows(e.RowIndex).DefaultCellStyle.ForeColor
                            Case APPSetting.FarbeFrei, Color.Black
                                If APPSetting.BestaetigungBeiPPStartManuellOhneBestaetigungEinfachlauf Then
                                    ' With this setting on, the picture dialog is disposed and
                                    ' reopened for the clicked row, which is passed through intX.
                                    ' Any result other than OK cancels the start.
                                    frmBildanzeige.Dispose()
                                    intX = e.RowIndex
                                    frmBildanzeige.ShowDialog()
                                    If frmBildanzeige.DialogResult <> DialogResult.OK Then
                                        Use_WaitCursor(False)
                                        Return
                                    End If
                                End If
                                ' Pfad_Einzell ends with a backslash, so this concatenation gives
                                ' the full program path.
                                ProgrammVerzeichnis = CStr(myDataGrid.Rows(e.RowIndex).Cells("Pfad_Einzell").Value & myDataGrid.Rows(e.RowIndex).Cells("Programm_Einzell").Value)
                                APPSetting.WirdGemessen = True
                                frmHaupt.MessungVorbereiten()
                            Case Else
                                InfoProgrammWurdeGesperrt()
                                Use_WaitCursor(False)
                        End Select
                    End If
                End If
            End If

            myDataGrid = Nothing

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        Finally
            ' The wait form is closed after every click unless a restart is pending. When
            ' frmWarten is Nothing, the null-conditional yields Nothing, which If treats as false.
            If Not PcdWillRestart Then
                If frmWarten?.IsHandleCreated Then
                    frmWarten.Close()
                End If
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Inserts an empty row above AktuelleZeile by copying every row into the shared parallel
    ''' arrays, with a blank entry placed before that row, and then rebuilding the grid from the
    ''' arrays.
    ''' </summary>
    Public Sub ZeileEinzelllaufHinzufügen(ByVal AktuelleZeile As Object)
        Try
            Dim ListeLänge As Integer = 0
            Dim myDataGrid As DataGridView = frmHaupt.dgvMessauftragEinzell
            Dim row As Integer
            For row = 0 To myDataGrid.RowCount - 1
                ' The arrays grow by one element per copied row; ReDim Preserve keeps the entries
                ' already copied.
                ReDim Preserve ListeProgramm(ListeLänge)
                ReDim Preserve ListePfadProgramm(ListeLänge)
                ReDim Preserve ListeBC(ListeLänge)
                ReDim Preserve ListeBild(ListeLänge)
                ReDim Preserve ListStatus(ListeLänge)

                ' Rows A, B and an empty last row with AktuelleZeile 1 become the arrays A, blank,
                ' B, empty, so ListeLänge ends at 4. An index past the last row adds no blank
                ' entry.
                If row = AktuelleZeile Then

                    ListeProgramm(ListeLänge) = ""
                    ListePfadProgramm(ListeLänge) = ""
                    ListeBC(ListeLänge) = ""
                    ListeBild(ListeLänge) = ""
                    ListStatus(ListeLänge) = 0
                    ListeLänge = ListeLänge + 1

                    ReDim Preserve ListeProgramm(ListeLänge)
                    ReDim Preserve ListePfadProgramm(ListeLänge)
                    ReDim Preserve ListeBC(ListeLänge)
                    ReDim Preserve ListeBild(ListeLänge)
                    ReDim Preserve ListStatus(ListeLänge)

                End If

                ListeProgramm(ListeLänge) = myDataGrid.Rows(row).Cells("Programm_Einzell").Value
                ListePfadProgramm(ListeLänge) = myDataGrid.Rows(row).Cells("Pfad_Einzell").Value
                ListeBC(ListeLänge) = myDataGrid.Rows(row).Cells("Barcode_Einzell").Value
                ListeBild(ListeLänge) = myDataGrid.Rows(row).Cells("BildPfad_Einzell").Value

                Select Case myDataGrid.Rows(row).DefaultCellStyle.ForeColor
                    Case APPSetting.FarbeFrei, Color.Black
                        ListStatus(ListeLänge) = 0
                    Case Else
                        ListStatus(ListeLänge) = 1

                End Select

                ListeLänge = ListeLänge + 1
            Next

            ' Each entry raises RowCount once before it is written. Four entries take RowCount
            ' from 1 to 5, and the closing decrement leaves 4 rows, one per entry.
            myDataGrid.RowCount = 1
            ' Schreiben in das Message-Grid
            For row = 0 To ListeLänge - 1

                myDataGrid.RowCount += 1

                myDataGrid.Rows(row).Cells("Programm_Einzell").Value = ListeProgramm(row)
                myDataGrid.Rows(row).Cells("Pfad_Einzell").Value = ListePfadProgramm(row)
                myDataGrid.Rows(row).Cells("Barcode_Einzell").Value = ListeBC(row)
                myDataGrid.Rows(row).Cells("BildPfad_Einzell").Value = ListeBild(row)
                ' The blank entry has status 0 and an empty picture path, so it is shown in the
                ' free colour with the start image.
                If ListStatus(row) = 0 Then
                    TextFarbe = APPSetting.FarbeFrei
                Else
                    TextFarbe = APPSetting.FarbeGesperrt
                End If
                myDataGrid.Rows(row).DefaultCellStyle.ForeColor = TextFarbe

                '-- Prüft, ob eine Grafik existiert und lädt diese, die Grafik muss im gleichen Verzeichnis sein
                If IO.File.Exists(ListeBild(row)) Then
                    CType(myDataGrid("Grafik_Einzell", row), DataGridViewImageCell).Value = PicResizeByWidth(ListeBild(row), 200)
                    myDataGrid.Rows(row).Cells("BildPfad_Einzell").Value = ListeBild(row)
                Else
                    myDataGrid.Rows(row).Cells("Grafik_Einzell").Value = Image.FromFile(APPAdresse & "Start.jpg")
                End If

            Next
            myDataGrid.RowCount -= 1
            ' Shrinks the name, path, barcode and picture arrays back to one element once the grid
            ' is rebuilt.
            ReDim ListeProgramm(0)
            ReDim ListePfadProgramm(0)
            ReDim ListeBC(0)
            ReDim ListeBild(0)

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the grid to the settings file that the loader reads at start-up, using the same line
    ''' format and the same colour-based lock flag as the list save.
    ''' </summary>
    Public Sub SchaltflaecheEinzelllaufSpeichern()
        Dim funcName As String = New StackTrace().GetFrame(0).GetMethod().Name
        Dim istgesperrt As Integer

        Try
            Dim myDatagrid As DataGridView = frmHaupt.dgvMessauftragEinzell
            Dim einzellListe As List(Of String) = New List(Of String)

            If myDatagrid.RowCount > 0 Then
                For Each row As DataGridViewRow In myDatagrid.Rows

                    If row.IsNewRow Then Continue For

                    If Not String.IsNullOrEmpty(CStr(row.Cells("Programm_Einzell").FormattedValue)) Then

                        Select Case row.DefaultCellStyle.ForeColor
                            Case APPSetting.FarbeFrei, Color.Black
                                istgesperrt = 0
                            Case Else
                                istgesperrt = 1
                        End Select

                        einzellListe.Add(String.Join(New String({";"c}), {row.Cells("Programm_Einzell").FormattedValue, row.Cells("Pfad_Einzell").FormattedValue, row.Cells("Barcode_Einzell").FormattedValue, row.Cells("BildPfad_Einzell").FormattedValue,
                                                                 istgesperrt}))
                    End If
                Next
            End If

            Dim fileName As String = Path.Combine(APPSetting.FolderAlleUserEinstellungen, "EinzellaufEinrichtung.ini")
            ' Unlike the list save, this also writes when no row has a program, so the settings
            ' file is then left without entries.
            WriteFileContent(funcName, fileName, einzellListe, Nothing)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

End Module
