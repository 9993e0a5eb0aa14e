' Lets the user build the .cfg file that sits beside the active part program, made of a variables
' grid, an areas grid, an optional part picture and a bound list of extra files and folders. On
' load the form reads that file with CfgDateiLesen and shows the shared globals
' (PalettenDeklarierteVariablen, PalettenDeklarierteBereiche, PP_Bild, ExtraFiles) through
' EintraegeDarstellen. Creating a config writes the grids with WriteCfgFile and then reads the
' file back. Variable names can also be collected from the program's assignment commands or
' inserted into it through the PCDLRN command API. A 200 ms timer keeps the buttons matched to
' whether a program is open and whether any grid holds data.
Imports System.ComponentModel
Imports System.IO
Imports PCDLRN

Public Class FrmPalettenlaufKonfigurieren
    ''' <summary>
    ''' Path of the .cfg belonging to the active program. It is the program path with its extension
    ''' replaced, so Part1.prg gives Part1.cfg. It is set again on load, on create and on remove.
    ''' </summary>
    Private configFile As String

    ''' <summary>
    ''' The three grids handled as a group. Double buffering, formatting and the "any grid has a
    ''' real row" checks all run over this array.
    ''' </summary>
    Private dgvs As DataGridView()

    ''' <summary>
    ''' Gives each grid double buffering and the shared format. It also attaches the drag-enter
    ''' handler that FormClosing removes again.
    ''' </summary>
    Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        dgvs = {grtProgrammVariable, grtProgrammBereiche, DgvAdditionalItems}

        For Each DGV In dgvs

            Call mdlFunktionenBerechnungen.DoubleBuffered(DGV, True)
            Call DgvFormat(DGV)

        Next

        AddHandler DgvAdditionalItems.DragEnter, AddressOf MdlDGV.Control_DragEnter

    End Sub

    ''' <summary>
    ''' Runs the startup in order: it names the columns, locates the config, sets the position and
    ''' captions, reads and shows the entries, and then starts the polling timer. Any exception is
    ''' logged and the rest of the startup is skipped.
    ''' </summary>
    Private Sub Frm_PalettenlaufKonfigurieren_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try

            ' The null-conditional leaves PCD.Part as Nothing when no program is active.
            ' Path.ChangeExtension then returns Nothing and File.Exists returns False, so the
            ' remove button stays disabled.
            PCD.Part = PCD.App?.ActivePartProgram

            dgvs = {grtProgrammVariable, grtProgrammBereiche, DgvAdditionalItems}
            ' The columns must be named before EintraegeDarstellen and WriteCfgFile address cells
            ' by name.
            FormatDgv()


            configFile = Path.ChangeExtension(PCD.Part?.FullName, ".cfg")
            BtRemoveConfig.Enabled = File.Exists(configFile)

            ' Places the form at the main form's corner, clamped so that a negative coordinate
            ' becomes 0 and the form stays on screen.
            Left = IIf(FrmHaupt.Left < 0, 0, FrmHaupt.Left)
            Top = IIf(FrmHaupt.Top < 0, 0, FrmHaupt.Top)
            Text = Lng.PalettenlaufKonfigurieren(1) & "          " & configFile
            BtCreateConfig.Text = Lng.PalettenlaufKonfigurieren(5)
            BtImportConfig.Text = Lng.PalettenlaufKonfigurieren(6)
            BtRemoveConfig.Text = Lng.PalettenlaufKonfigurieren(7)
            but_Schliessen.Text = Lng.PalettenlaufKonfigurieren(8)
            but_BildZuweisen.Text = Lng.PalettenlaufKonfigurieren(9)
            butVariablenInsProgramm.Text = Lng.PalettenlaufKonfigurieren(10)
            lblAnzahlDerZeilenDieNachVariablenDurchsuchtWerden.Text = Lng.PalettenlaufKonfigurieren(11)
            butVariablenAusProgrammLesen.Text = Lng.PalettenlaufKonfigurieren(12)
            BtAddFiles.Text = Lng.PalettenlaufKonfigurieren(19)
            BtAddFolders.Text = Lng.PalettenlaufKonfigurieren(20)
            BtRemoveItems.Text = Lng.PalettenlaufKonfigurieren(21)
            tbxAnzahlDerZeilenDieNachVariablenDurchsuchtWerden.Text = APPSetting.AnzahlDerZeilenDieBeimVarieblenInsProgrammSchreibenDurchsuchtWerdenObExistieren
            ' The result is not checked. EintraegeDarstellen shows whatever the globals hold
            ' afterwards, even when reading failed or no file exists.
            Dim result = CfgDateiLesen(configFile)
            EintraegeDarstellen(False)
            ' Setting TopMost on and then off brings the form to the front without keeping it
            ' above other windows.
            TopMost = True
            System.Threading.Thread.Sleep(10)
            TopMost = False
            ' The timer polls every 200 ms instead of reacting to events. Its handler disables the
            ' timer while it works and turns it back on afterwards.
            TimerEnableControls = New System.Timers.Timer With {.Interval = 200, .Enabled = True}
            AddHandler TimerEnableControls.Elapsed, AddressOf TimerEnableControls_Tick
        Catch ex As Exception

            WriteError(ex.StackTrace, True, False)

        End Try

    End Sub

    ''' <summary>
    ''' Polling timer that FormClosing stops. Its Elapsed event is raised off the UI thread, so the
    ''' handler marshals onto the form.
    ''' </summary>
    Private WithEvents TimerEnableControls As System.Timers.Timer
    ''' <summary>
    ''' Updates the button states. The timer is paused during the update so that ticks cannot
    ''' overlap. After any exception it stays off for good.
    ''' </summary>
    Private Sub TimerEnableControls_Tick(ByVal sender As Object, ByVal e As EventArgs)
        Dim timer As System.Timers.Timer = CType(sender, System.Timers.Timer)

        Try
            timer.Enabled = False

            ' This is read once on the timer thread, but the remove-button check reads PCD.Part
            ' again inside the UI delegate.
            Dim partOpen = PCD.Part IsNot Nothing
            If InvokeRequired Then
                Invoke(New Action(Sub()
                                      butVariablenInsProgramm.Enabled = partOpen
                                      butVariablenAusProgrammLesen.Enabled = partOpen
                                      ' Each grid keeps a trailing new-entry row, so a count above
                                      ' 1 means at least one real row exists.
                                      Dim anyRows = dgvs.Any(Function(x) x.Rows.Count > 1)
                                      BtCreateConfig.Enabled = anyRows
                                      BtRemoveConfig.Enabled = If(Not PCD.Part Is Nothing, File.Exists(Path.ChangeExtension(PCD.Part.FullName, ".cfg")), False)
                                  End Sub))
            Else
                butVariablenInsProgramm.Enabled = partOpen
                butVariablenAusProgrammLesen.Enabled = partOpen
                Dim anyRows = dgvs.Any(Function(x) x.Rows.Count > 1)
                BtCreateConfig.Enabled = anyRows
                BtRemoveConfig.Enabled = If(Not PCD.Part Is Nothing, File.Exists(Path.ChangeExtension(PCD.Part.FullName, ".cfg")), False)
            End If

            timer.Enabled = True
        Catch ex As Exception
            'Ignore
            timer.Enabled = False
        End Try
    End Sub

    ''' <summary>
    ''' Resets the run variables and the program count, and re-reads the active program so the file
    ''' goes next to the program open right now. It then writes the file and reads it back. The
    ''' created message appears only if both steps succeed.
    ''' </summary>
    Private Sub BtCreateConfig_Click(sender As Object, e As EventArgs) Handles BtCreateConfig.Click

        Try
            Me.UseWaitCursor = True

            ' Empties the two-dimensional run-variable array by giving it zero rows and zero
            ' columns.
            ReDim LaufvariablenPalettenlauf(-1, -1)
            DefinierteAnzahlDerProgramme = 0
            PCD.Part = PCD.App.ActivePartProgram
            If PCD.Part IsNot Nothing Then

                configFile = Path.ChangeExtension(PCD.Part.FullName, ".cfg")

                If WriteCfgFile(configFile) Then
                    BtRemoveConfig.Enabled = File.Exists(configFile)
                    If CfgDateiLesen(configFile) Then InfoDateiWurdeErzeugt()
                End If
            End If

            TopMost = True
            System.Threading.Thread.Sleep(10)
            TopMost = False
        Catch ex As Exception

            WriteError(ex.StackTrace, True, False)

        Finally

            Me.UseWaitCursor = False

        End Try

    End Sub

    ''' <summary>
    ''' Writes the config in stages. Stage one is a new file with the [Variablen], [Bereiche] and
    ''' [Bild] sections. Stage two adds per-row options under "Additional values" through IniWrite.
    ''' Stage three is the [Additional files] list, appended or written fresh. It returns whether
    ''' the file exists afterwards, not whether anything was written. Access-denied errors are shown
    ''' to the user and other errors are logged; both return False.
    ''' </summary>
    Private Function WriteCfgFile(sFile As String) As Boolean

        Dim writingDone As Boolean
        ' Frame 0 is this method itself, so the error box caption reads WriteCfgFile.
        Dim currentMethod = New System.Diagnostics.StackTrace().GetFrame(0).GetMethod().Name

        Try

            ' The writer is opened only when some section has content. Opening it replaces any
            ' existing file.
            If grtProgrammVariable.Rows.Count > 1 Or grtProgrammBereiche.Rows.Count > 1 Or Not String.IsNullOrEmpty(PP_Bild) Then
                Using aufzeichnung = New StreamWriter(sFile)
                    If grtProgrammVariable.Rows.Count > 1 Then
                        aufzeichnung.WriteLine("[Variablen]")
                        With grtProgrammVariable
                            ' The loop stops at RowCount - 2 so the trailing new-entry row is
                            ' skipped. Rows with an empty name are also skipped.
                            For i = 0 To .RowCount - 2
                                If Not .Rows(i).Cells("Variablen").Value = "" Then
                                    Dim displayText = .Rows(i).Cells("TextFuerAnzeige").Value
                                    If Not (Not displayText = "" AndAlso Not displayText = Nothing) OrElse displayText = String.Empty Then
                                        aufzeichnung.WriteLine(.Rows(i).Cells("Variablen").Value.ToString.ToUpper)
                                    Else
                                        ' Names are upper-cased and the display text is kept as
                                        ' typed. A row "abc" with text "Part no" becomes ABC=Part
                                        ' no, and a row without text becomes just ABC.
                                        aufzeichnung.WriteLine(.Rows(i).Cells("Variablen").Value.ToString.ToUpper & "=" & .Rows(i).Cells("TextFuerAnzeige").Value)
                                    End If
                                    writingDone = True
                                End If
                            Next
                        End With
                    End If

                    If grtProgrammBereiche.Rows.Count > 1 Then
                        With grtProgrammBereiche
                            aufzeichnung.WriteLine("[Bereiche]")
                            For i = 0 To .RowCount - 2
                                If Not .Rows(i).Cells("Bereiche").Value = "" Then
                                    Dim displayText = .Rows(i).Cells("TextFuerAnzeige").Value
                                    If Not (Not displayText = "" AndAlso Not displayText = Nothing) OrElse displayText = String.Empty Then
                                        aufzeichnung.WriteLine(.Rows(i).Cells("Bereiche").Value.ToString.ToUpper)
                                    Else
                                        aufzeichnung.WriteLine(.Rows(i).Cells("Bereiche").Value.ToString.ToUpper & "=" & .Rows(i).Cells("TextFuerAnzeige").Value)
                                    End If
                                    writingDone = True
                                End If
                            Next
                        End With
                    End If

                    If Not String.IsNullOrEmpty(PP_Bild) Then
                        aufzeichnung.WriteLine("[Bild]")
                        aufzeichnung.WriteLine(PP_Bild)
                        writingDone = True
                    End If
                End Using
            End If

            Dim eintrag = ""

            With grtProgrammVariable
                ' Key suffixes use the grid row index, so skipped empty rows leave gaps. Rows 0
                ' "A", 1 empty and 2 "B" produce keys ending _0 and _2.
                For i = 0 To .RowCount - 2
                    If Not .Rows(i).Cells("Variablen").Value = "" Then
                        eintrag = .Rows(i).Cells("VordefinierteEintraege").FormattedValue.ToString
                        IniWrite("Additional values", "ProgrammVariable_VordefinierteEintraege_" & i, eintrag, sFile)
                        ' FormattedValue of a checkbox cell is converted to Boolean and stored as
                        ' its text.
                        eintrag = CStr(CBool(.Rows(i).Cells("EintraegeNullen").FormattedValue))
                        IniWrite("Additional values", "ProgrammVariable_EintraegeNullen_" & i, eintrag, sFile)
                        eintrag = CStr(CBool(.Rows(i).Cells("AlleGleich").FormattedValue))
                        IniWrite("Additional values", "ProgrammVariable_AlleGleich_" & i, eintrag, sFile)
                    End If
                Next

            End With

            With grtProgrammBereiche
                For i = 0 To .RowCount - 2
                    If Not .Rows(i).Cells("Bereiche").Value = "" Then
                        eintrag = CStr(CBool(.Rows(i).Cells("EintraegeNullen").FormattedValue))
                        IniWrite("Additional values", "ProgrammBereiche_EintraegeNullen_" & i, eintrag, sFile)
                    End If
                Next
            End With

            ' When neither grid nor picture produced output, the file list is written as a new
            ' file. Otherwise it is appended after the sections already written.
            If ExtraFiles?.Items.Count > 0 Then
                Dim additionalLines As New List(Of String)({"[Additional files]"})
                additionalLines.AddRange(ExtraFiles.Items.Select(Function(x) x.Path).ToArray)
                If writingDone Then File.AppendAllLines(sFile, additionalLines) Else File.WriteAllLines(sFile, additionalLines)
            End If

            Return File.Exists(sFile)
        Catch ex As UnauthorizedAccessException
            MessageBox.Show(New Form With {.TopMost = True},
                ex.Message, currentMethod, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try

        Return False

    End Function

    ''' <summary>
    ''' Reads a chosen .cfg from any location into the globals and shows it. The displayed file path
    ''' is not changed.
    ''' </summary>
    Private Sub BtImportConfig_Click(sender As Object, e As EventArgs) Handles BtImportConfig.Click

        Try

            Dim fileDlg As New OpenFileDialog() With {
                    .Multiselect = False,
                    .FileName = "",
                    .Filter = $"{Lng.SpeichernLadenMenu(8)} (*.cfg)|*.cfg*|{Lng.SpeichernLadenMenu(9)}|*.*",
                    .InitialDirectory = PfadPalettenlaufStarten
                    }

            With fileDlg

                If .ShowDialog = Windows.Forms.DialogResult.OK Then
                    ' Clearing ExtraFiles first means EintraegeDarstellen builds a fresh list
                    ' bound to the current program unless the read has filled it again.
                    ExtraFiles = Nothing
                    Dim result = CfgDateiLesen(.FileName)
                    If result Then EintraegeDarstellen(True)
                End If

            End With

        Catch ex As Exception

            WriteError(ex.StackTrace, True, False)

        End Try

    End Sub

    ''' <summary>
    ''' Names the columns by position so the rest of the form can address cells by name. The
    ''' designer column order must therefore match these indices.
    ''' </summary>
    Private Sub FormatDgv()

        Try
            With grtProgrammVariable
                .Columns(0).Name = "Variablen"
                .Columns(1).Name = "VordefinierteEintraege"
                .Columns(2).Name = "TextFuerAnzeige"
                .Columns(3).Name = "EintraegeNullen"
                .Columns(4).Name = "AlleGleich"
                .Columns("Variablen").HeaderText = Lng.PalettenlaufKonfigurieren(3)
                .Columns("EintraegeNullen").HeaderText = Lng.PalettenlaufKonfigurieren(13)
                .Columns("VordefinierteEintraege").HeaderText = Lng.PalettenlaufKonfigurieren(14)
                .Columns("TextFuerAnzeige").HeaderText = Lng.PalettenlaufKonfigurieren(15)
                .Columns("AlleGleich").HeaderText = Lng.PalettenlaufKonfigurieren(16)
                .Columns(0).HeaderCell.Style.Padding = New System.Windows.Forms.Padding(0, 0, 0, 5)
                .Columns(0).HeaderCell.Style.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
                .Columns(1).HeaderCell.Style.Padding = New System.Windows.Forms.Padding(0, 0, 0, 5)
                .Columns(1).HeaderCell.Style.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]

                ' The "all same" column is hidden when the main form's selected tab is either of
                ' the first two localized register tabs.
                Select Case FrmHaupt.RegisterKarten.SelectedTab.Text
                    Case Lng.Registerkarten(1), Lng.Registerkarten(2)
                        .Columns(4).Visible = False
                End Select

            End With

            With grtProgrammBereiche
                .Columns(0).Name = "Bereiche"
                .Columns(1).Name = "TextFuerAnzeige"
                .Columns(2).Name = "EintraegeNullen"
                .Columns("Bereiche").HeaderText = Lng.PalettenlaufKonfigurieren(4)
                .Columns("TextFuerAnzeige").HeaderText = Lng.PalettenlaufKonfigurieren(15)
                .Columns("EintraegeNullen").HeaderText = Lng.PalettenlaufKonfigurieren(13)
                .Columns(0).HeaderCell.Style.Padding = New System.Windows.Forms.Padding(0, 0, 0, 5)
                .Columns(0).HeaderCell.Style.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
            End With

        Catch ex As Exception

            WriteError(ex.StackTrace, True, False)

        End Try

    End Sub

    ''' <summary>
    ''' On every formatting event this sets the "all same" tooltip on every row and numbers the
    ''' formatted row. Errors are swallowed so that painting is never interrupted.
    ''' </summary>
    Private Sub GrtProgrammVariable_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles grtProgrammVariable.CellFormatting

        Try

            Dim DataGridView1 As DataGridView = CType(sender, DataGridView)
            For i = 0 To DataGridView1.RowCount - 1
                For j = 0 To DataGridView1.ColumnCount - 1
                    DataGridView1.Rows(i).Cells("AlleGleich").ToolTipText = Lng.PalettenlaufKonfigurieren(17)
                Next
            Next

            AddRowNumber(DataGridView1, DataGridView1.Rows(e.RowIndex))

        Catch ex As Exception

        End Try

    End Sub

    Private Sub GrtProgrammBereiche_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles grtProgrammBereiche.CellFormatting

        Dim DataGridView1 As DataGridView = CType(sender, DataGridView)
        AddRowNumber(DataGridView1, DataGridView1.Rows(e.RowIndex))

    End Sub

    Private Sub DgvAdditionalItems_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles DgvAdditionalItems.CellFormatting
        Dim DataGridView1 As DataGridView = CType(sender, DataGridView)
        AddRowNumber(DataGridView1, DataGridView1.Rows(e.RowIndex))
    End Sub

    ''' <summary>
    ''' Rebuilds both grids and the picture from the globals. It then decides whether to keep or
    ''' replace the extra-files list and rebinds it. isImport is True only when the call comes from
    ''' importing a file.
    ''' </summary>
    Private Sub EintraegeDarstellen(isImport As Boolean)
        Dim performAddSource As Boolean = True
        Try
            grtProgrammVariable.Rows.Clear()
            grtProgrammBereiche.Rows.Clear()
            pic_Teil.Image = Nothing

            If PalettenDeklarierteVariablen IsNot Nothing Then

                Dim itemsCount = PalettenDeklarierteVariablen.Length
                With grtProgrammVariable
                    If itemsCount <> 0 Then
                        ' One more row than there are items leaves the trailing new-entry row in
                        ' place. Three variables give RowCount 4 with rows 0 to 2 filled.
                        .RowCount = itemsCount + 1
                        For i = 0 To itemsCount - 1
                            .Rows(i).Cells("Variablen").Value = PalettenDeklarierteVariablen(i).Name
                            .Rows(i).Cells("VordefinierteEintraege").Value = PalettenDeklarierteVariablen(i).VorauswahlString
                            .Rows(i).Cells("TextFuerAnzeige").Value = PalettenDeklarierteVariablen(i).Kommentar
                            .Rows(i).Cells("EintraegeNullen").Value = PalettenDeklarierteVariablen(i).BeimStartNullen
                            .Rows(i).Cells("AlleGleich").Value = PalettenDeklarierteVariablen(i).ForAll
                        Next
                    End If
                End With
            End If

            If PalettenDeklarierteBereiche IsNot Nothing Then

                Dim itemsCount = PalettenDeklarierteBereiche.Length
                With grtProgrammBereiche
                    If itemsCount <> 0 Then
                        .RowCount = itemsCount + 1
                        For i = 0 To itemsCount - 1
                            .Rows(i).Cells("Bereiche").Value = PalettenDeklarierteBereiche(i).Name
                            .Rows(i).Cells("TextFuerAnzeige").Value = PalettenDeklarierteBereiche(i).Kommentar
                            .Rows(i).Cells("EintraegeNullen").Value = PalettenDeklarierteBereiche(i).BeimStartNullen
                        Next
                    End If
                End With
            End If

            ' A picture path that no longer exists leaves the picture empty. Existing pictures are
            ' scaled to a width of 200.
            If PP_Bild <> "" AndAlso File.Exists(PP_Bild) Then pic_Teil.Image = mdlFunktionenBerechnungen.PicResizeByWidth(PP_Bild, 200)

            If PCD.Part IsNot Nothing Then
                ' performAddSource is always True, so the first case is the import path. On import
                ' an existing list is kept whichever program it names.
                Select Case isImport
                    Case performAddSource
                        If ExtraFiles Is Nothing Then
                            ExtraFiles = New AdditionalFiles(PCD.Part.FullName) With {
                                .Items = New BindingList(Of Item)
                            }
                        End If
                    Case Else
                        ' AndAlso binds tighter than OrElse, so the list is replaced when it is
                        ' missing or when it names a different program than the active one.
                        If ExtraFiles Is Nothing OrElse ExtraFiles?.ForRoutine IsNot Nothing AndAlso Not ExtraFiles.ForRoutine.Equals(PCD.Part?.FullName) Then
                            ExtraFiles = New AdditionalFiles(PCD.Part.FullName) With {
                                .Items = New BindingList(Of Item)
                            }
                        End If
                End Select
                AddSource(ExtraFiles.Items)
            End If

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try

    End Sub

    ''' <summary>
    ''' After RemoveConfig succeeds, this clears the main form's palette tables and picture, this
    ''' form's picture, grids and globals, and then deletes the file. It gives the program a new
    ''' empty extra-files list and updates the buttons.
    ''' </summary>
    Private Sub BtRemoveConfig_Click(sender As Object, e As EventArgs) Handles BtRemoveConfig.Click

        Try

            ' The file follows the program now held in PCD.Part, whose name the question shows.
            configFile = Path.ChangeExtension(PCD.Part?.FullName, ".cfg")
            If File.Exists(configFile) Then
                If RemoveConfig(PCD.Part.Name) Then
                    With FrmHaupt
                        .grb_BereicheTabelle.Visible = False
                        .grb_VariablenTabelle.Visible = False
                        .dgvMessauftragPalettenlaufBereiche.RowCount = 0
                        .dgvMessauftragPalettenlaufVariablenShow.RowCount = 0
                        .pic_Teil.Image = Nothing
                    End With
                    pic_Teil.Image = Nothing
                    ReDim PalettenDeklarierteBereiche(-1)
                    ReDim PalettenDeklarierteVariablen(-1)
                    ReDim LaufvariablenPalettenlauf(-1, -1)
                    ' Each grid is left with one row whose cells are blanked rather than emptied
                    ' of rows.
                    ClearDgv(grtProgrammVariable)
                    ClearDgv(grtProgrammBereiche)
                    File.Delete(configFile)
                    ExtraFiles = New AdditionalFiles(PCD.Part.FullName) With {
                        .Items = New BindingList(Of Item)
                    }
                    AddSource(ExtraFiles.Items)
                    BtRemoveConfig.Enabled = File.Exists(configFile)
                    BtCreateConfig.Enabled = False
                    InfoConfigRemoved(PCD.Part.Name)
                End If
            End If

            'Bring to front to say hello
            Me.TopMost = True
            System.Threading.Thread.Sleep(10)
            Me.TopMost = False

        Catch ex As Exception

            WriteError(ex.StackTrace, True, False)

        End Try

    End Sub

    ''' <summary>
    ''' Cuts the grid to one row and resets that row's cells: checkbox cells become False and all
    ''' other cells become an empty string.
    ''' </summary>
    Private Sub ClearDgv(dgv As DataGridView)

        Dim DgvClear As DataGridViewCell
        Try
            dgv.RowCount = 1
            For i = 0 To dgv.ColumnCount - 1
                DgvClear = dgv(i, 0)
                DgvClear.Value = IIf(TypeOf DgvClear Is DataGridViewCheckBoxCell, False, "")
            Next
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try

    End Sub

    ''' <summary>
    ''' Cancelling the dialog also removes the current picture. PP_Bild keeps the path only when the
    ''' file actually loaded as an image.
    ''' </summary>
    Private Sub But_BildZuweisen_Click(sender As Object, e As EventArgs) Handles but_BildZuweisen.Click

        Try

            Dim result As DlgResult = LoadImageByOFD()

            If result.Result = DialogResult.OK Then
                Dim img As Image = GetImageFromFile(result.File)
                pic_Teil.Image = img
                PP_Bild = If(img IsNot Nothing, result.File, "")
            Else
                PP_Bild = ""
                pic_Teil.Image = Nothing
            End If

        Catch ex As Exception

            WriteError(ex.StackTrace, True, False)
        End Try

    End Sub

    ''' <summary>
    ''' Checks whether a flow-control command from StartKommando up to the search limit has VarID as
    ''' its left side. With a limit of 10 and a 6-command program, commands 2 through 6 are checked.
    ''' It returns False if nothing matches or on error.
    ''' </summary>
    Private Function VariableExists(StartKommando As Integer, VarID As String) As Boolean

        Try
            Dim part As PartProgram = PCD.App.ActivePartProgram
            Dim cmds As Commands = part.Commands
            ' The search limit is lowered to the program's command count for this call only;
            ' APPSetting keeps its value.
            Dim endlines As Integer = APPSetting.AnzahlDerZeilenDieBeimVarieblenInsProgrammSchreibenDurchsuchtWerdenObExistieren
            If cmds.Count < endlines Then endlines = cmds.Count
            Dim cmd As Command

            For i As Integer = StartKommando To endlines
                cmd = cmds.Item(i)
                If cmd.IsFlowControl Then
                    If VarID = cmd.FlowControlCommand.GetLeftSideOfExpression() Then
                        ' The COM references are released before returning.
                        cmd = Nothing : cmds = Nothing : part = Nothing
                        Return True
                    End If
                End If
            Next
            cmd = Nothing : cmds = Nothing : part = Nothing

        Catch ex As Exception

            WriteError(ex.StackTrace, True, False)

        End Try

        Return False

    End Function


    ''' <summary>
    ''' Inserts the missing declarations after the program's second command. Area names are assigned
    ''' 0, variable names and CURRUN and CURCOMMENT are assigned an empty string. Each new command
    ''' becomes the insertion point, so the entries keep grid order, areas first.
    ''' </summary>
    Private Sub ButVariablenInsProgramm_Click(sender As Object, e As EventArgs) Handles butVariablenInsProgramm.Click

        Try
            PCD.Part = PCD.App?.ActivePartProgram
            If PCD.Part Is Nothing Then Return

            PCD.Cmds = PCD.Part.Commands
            PCD.Cmd = PCD.Cmds.Item(2)
            PCD.Cmds.InsertionPointAfter(PCD.Cmd)

            Dim retVal As String = ""

            With grtProgrammBereiche
                For i = 0 To .RowCount - 2
                    If Not .Rows(i).Cells(0).Value = "" Then
                        ' The existence check only covers the commands within the configured
                        ' search limit. A variable assigned further down is treated as missing and
                        ' added again near the top.
                        If Not VariableExists(2, .Rows(i).Cells(0).Value) Then
                            PCD.Cmd = PCD.Cmds.Add(OBTYPE.ASSIGNMENT, True)
                            retVal = PCD.Cmd.PutText(.Rows(i).Cells(0).Value, ENUM_FIELD_TYPES.DEST_EXPR, 0)
                            retVal = PCD.Cmd.PutText(0, ENUM_FIELD_TYPES.SRC_EXPR, 0)
                            PCD.Cmds.InsertionPointAfter(PCD.Cmd)
                        End If
                    End If
                Next
            End With

            With grtProgrammVariable
                For i = 0 To .RowCount - 2
                    If Not .Rows(i).Cells(0).Value = "" Then
                        If Not VariableExists(2, .Rows(i).Cells(0).Value) Then
                            PCD.Cmd = PCD.Cmds.Add(OBTYPE.ASSIGNMENT, True)
                            retVal = PCD.Cmd.PutText(.Rows(i).Cells(0).Value, ENUM_FIELD_TYPES.DEST_EXPR, 0)
                            ' The doubled quotes make the source expression the two-character text
                            ' "", which is an empty string literal in the program.
                            retVal = PCD.Cmd.PutText("""""", ENUM_FIELD_TYPES.SRC_EXPR, 0)
                            PCD.Cmds.InsertionPointAfter(PCD.Cmd)
                        End If
                    End If
                Next
                If Not VariableExists(2, "CURRUN") Then
                    PCD.Cmd = PCD.Cmds.Add(OBTYPE.ASSIGNMENT, True)
                    retVal = PCD.Cmd.PutText("CURRUN", ENUM_FIELD_TYPES.DEST_EXPR, 0)
                    retVal = PCD.Cmd.PutText("""""", ENUM_FIELD_TYPES.SRC_EXPR, 0)
                    PCD.Cmds.InsertionPointAfter(PCD.Cmd)
                End If
                If Not VariableExists(2, "CURCOMMENT") Then
                    PCD.Cmd = PCD.Cmds.Add(OBTYPE.ASSIGNMENT, True)
                    retVal = PCD.Cmd.PutText("CURCOMMENT", ENUM_FIELD_TYPES.DEST_EXPR, 0)
                    retVal = PCD.Cmd.PutText("""""", ENUM_FIELD_TYPES.SRC_EXPR, 0)
                    PCD.Cmds.InsertionPointAfter(PCD.Cmd)
                End If
            End With

        Catch ex As Exception

            WriteError(ex.StackTrace, True, False)

        End Try

    End Sub

    ''' <summary>
    ''' Enforces a minimum of 10 for the search limit. "abc" and "5" both become 10, and "25" is
    ''' stored as 25 in both the box and APPSetting.
    ''' </summary>
    Private Sub TbxAnzahlDerZeilenDieNachVariablenDurchsuchtWerden_LostFocus(sender As Object, e As EventArgs) Handles tbxAnzahlDerZeilenDieNachVariablenDurchsuchtWerden.LostFocus

        Try

            Select Case IsNumeric(tbxAnzahlDerZeilenDieNachVariablenDurchsuchtWerden.Text)

                Case False
                    tbxAnzahlDerZeilenDieNachVariablenDurchsuchtWerden.Text = 10
                    APPSetting.AnzahlDerZeilenDieBeimVarieblenInsProgrammSchreibenDurchsuchtWerdenObExistieren = 10

                Case True
                    Select Case CDbl(tbxAnzahlDerZeilenDieNachVariablenDurchsuchtWerden.Text) < 10
                        Case True
                            tbxAnzahlDerZeilenDieNachVariablenDurchsuchtWerden.Text = 10
                            APPSetting.AnzahlDerZeilenDieBeimVarieblenInsProgrammSchreibenDurchsuchtWerdenObExistieren = 10
                        Case False
                            APPSetting.AnzahlDerZeilenDieBeimVarieblenInsProgrammSchreibenDurchsuchtWerdenObExistieren = CInt(tbxAnzahlDerZeilenDieNachVariablenDurchsuchtWerden.Text)
                    End Select

            End Select

        Catch ex As Exception

            WriteError(ex.StackTrace, True, False)

        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds both grids from the program's assignment commands. A right side of exactly "0" or
    ''' "1" marks an area and anything else marks a variable. Only the first assignment of each name
    ''' counts, so V1 = 0 followed by V1 = "x" keeps V1 as an area.
    ''' </summary>
    Private Sub ButVariablenAusProgrammLesen_Click(sender As Object, e As EventArgs) Handles butVariablenAusProgrammLesen.Click


        Try

            Dim ListVariablen = New List(Of String)
            Dim ListBereiche = New List(Of String)
            Dim VarID As String = Nothing

            grtProgrammBereiche.Rows.Clear()
            grtProgrammVariable.Rows.Clear()

            PCD.Part = PCD.App.ActivePartProgram
            PCD.Cmds = PCD.Part?.Commands
            For i = 1 To PCD.Cmds?.Count
                PCD.Cmd = PCD.Cmds.Item(i)
                If PCD.Cmd.Type = OBTYPE.ASSIGNMENT Then
                    VarID = PCD.Cmd.FlowControlCommand.GetLeftSideOfExpression()
                    If Not ListVariablen.Contains(VarID) AndAlso Not ListBereiche.Contains(VarID) Then
                        Dim UsedVal = PCD.Cmd.FlowControlCommand.GetRightSideOfExpression.ToString
                        Select Case UsedVal
                            Case "0", "1"
                                ListBereiche.Add(VarID)
                                grtProgrammBereiche.Rows.Add()
                                ' After Rows.Add the new row sits just above the trailing
                                ' new-entry row, at Count - 2.
                                grtProgrammBereiche.Rows(grtProgrammBereiche.Rows.Count - 2).Cells(0).Value = VarID
                            Case Else
                                ListVariablen.Add(VarID)
                                grtProgrammVariable.Rows.Add()
                                grtProgrammVariable.Rows(grtProgrammVariable.Rows.Count - 2).Cells(0).Value = VarID
                        End Select
                    End If
                End If
            Next

        Catch ex As Exception

            WriteError(ex.StackTrace, True, False)
        End Try

    End Sub

    ''' <summary>
    ''' Linear, case-sensitive search for UsedValID in the list. It differs from the other
    ''' VariableExists only by its parameter types.
    ''' </summary>
    Private Function VariableExists(ListOfVariabelsID As List(Of String), UsedValID As String)

        Try

            For i As Integer = 0 To ListOfVariabelsID.Count - 1
                If UsedValID = ListOfVariabelsID(i) Then
                    Return True
                End If
            Next

        Catch ex As Exception

            WriteError(ex.StackTrace, True, False)
        End Try

        Return False

    End Function

    ''' <summary>
    ''' Writes the 1-based row number into the row header and widens the header to the text width
    ''' plus 35 pixels. The header never shrinks, and the new-entry row gets no number.
    ''' </summary>
    Private Sub AddRowNumber(ByVal dgv As DataGridView, ByVal row As DataGridViewRow)
        Try

            If row.IsNewRow Then Return

            Dim rowNumber As String = (row.Index + 1).ToString()
            dgv.Rows(row.Index).HeaderCell.Value = rowNumber
            Dim textSize As Size = TextRenderer.MeasureText(rowNumber, dgv.Font)

            If dgv.RowHeadersWidth < textSize.Width + 35 Then
                dgv.RowHeadersWidth = textSize.Width + 35
            End If

        Catch ex As Exception
            'Ignore
        End Try
    End Sub

    Private Sub BtAddFiles_Click(sender As Object, e As EventArgs) Handles BtAddFiles.Click
        AddAdditionalItems(False)
    End Sub
    Private Sub BtAddFolders_Click(sender As Object, e As EventArgs) Handles BtAddFolders.Click
        AddAdditionalItems(True)
    End Sub
    ''' <summary>
    ''' Before any click is handled, a leading item with no path is removed from the list. A right
    ''' click then opens the file picker.
    ''' </summary>
    Private Sub DgvAdditionalFiles_CellMouseDown(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DgvAdditionalItems.CellMouseDown
        Try
            Dim hasItems = ExtraFiles.Items?.Count > 0
            If hasItems AndAlso ExtraFiles.Items(0).Path Is Nothing Then ExtraFiles.Items.RemoveAt(0)
            If e.Button = MouseButtons.Right Then AddAdditionalItems(False)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Adds the picked files or folders to ExtraFiles, skipping paths already present by exact
    ''' string match, and rebinds the grid. Cancelling leaves the item array empty, so nothing
    ''' changes.
    ''' </summary>
    Private Sub AddAdditionalItems(addFolders As Boolean)
        Dim [continue] As Boolean = True
        Try

            Dim items As String() = {}
            Select Case addFolders
                ' [continue] is True, so this case runs when addFolders is True.
                Case [continue]
                    Dim dlg As New OpenFolderDialog() With {
                            .AllowMultiselect = True
                        }
                    If dlg.ShowDialog() = DialogResult.OK Then items = dlg.SelectedFolders
                Case Else
                    Dim dlg As New OpenFileDialog With {
                            .Multiselect = True
                            }
                    If dlg.ShowDialog() = DialogResult.OK Then items = dlg.FileNames
            End Select
            If items.Length > 0 Then
                For Each itemPath In items
                    Dim itemAlreadyAdded = ExtraFiles.Items.Any(Function(x) x.Path IsNot Nothing AndAlso x.Path.Equals(itemPath))
                    If itemAlreadyAdded.Equals(False) Then ExtraFiles.Items.Add(New Item With {.Path = itemPath})
                Next
                AddSource(ExtraFiles.Items)
            End If

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Adds dropped paths the same way the pickers do. It first makes sure the list belongs to the
    ''' active program and removes a leading item with no path.
    ''' </summary>
    Private Sub DgvAdditionalFiles_DragDrop(sender As Object, e As DragEventArgs) Handles DgvAdditionalItems.DragDrop
        Try

            If Not sender Is TryCast(sender, DataGridView) Then Return
            Dim dgv As DataGridView = TryCast(sender, DataGridView)

            Dim items() As String = TryCast(e.Data.GetData(DataFormats.FileDrop), String())

            If items.Count > 0 Then
                If ExtraFiles Is Nothing OrElse ExtraFiles?.ForRoutine IsNot Nothing AndAlso Not ExtraFiles.ForRoutine.Equals(PCD.Part?.FullName) Then
                    ExtraFiles = New AdditionalFiles(PCD.Part.FullName) With {
                        .Items = New BindingList(Of Item)
                    }
                End If
                If ExtraFiles.Items?.Count > 0 Then
                    If ExtraFiles.Items(0).Path Is Nothing Then ExtraFiles.Items.RemoveAt(0)
                End If
                For Each itemPath In items
                    Dim itemAlreadyAdded = ExtraFiles.Items.Any(Function(x) x.Path.Equals(itemPath))
                    If itemAlreadyAdded.Equals(False) Then ExtraFiles.Items.Add(New Item With {.Path = itemPath})
                Next
                AddSource(ExtraFiles.Items)
            End If

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub BtRemoveItems_Click(sender As Object, e As EventArgs) Handles BtRemoveItems.Click
        Try
            Dim dgv = DgvAdditionalItems
            ' The selection is copied first because removing rows changes the selected-cell
            ' collection. Removing a row from the bound grid also removes the item from the
            ' BindingList.
            For Each cell In dgv.SelectedCells.Cast(Of DataGridViewCell).ToArray
                Dim rowIndex As Integer = cell.RowIndex
                If dgv.Rows(rowIndex).IsNewRow Then Continue For
                dgv.Rows.RemoveAt(rowIndex)
            Next
            BtRemoveItems.Visible = ExtraFiles?.Items.Count > 0
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Rebinds the extra-files grid and refreshes the create and remove-items buttons. Layout is
    ''' suspended while this runs and resumed in Finally, even on error.
    ''' </summary>
    Private Sub AddSource(source As BindingList(Of Item))
        Dim dgv As DataGridView = DgvAdditionalItems
        Try
            dgv.SuspendLayout()
            ' Clearing the data source first forces a full rebind, even when the same list
            ' instance is passed again.
            dgv.DataSource = Nothing
            dgv.DataSource = source
            If source IsNot Nothing Then
                dgv.Columns(0).HeaderText = Lng.PalettenlaufKonfigurieren(18)
                dgv.Columns(0).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            End If
            ' Rows.Count > 1 counts the trailing new-entry row out, so any grid with a real row
            ' enables create.
            Dim enableDialogButtons = dgvs.Any(Function(x) x.Rows.Count > 1)
            BtCreateConfig.Enabled = enableDialogButtons
            BtRemoveItems.Visible = source.Count > 0
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        Finally
            dgv.ResumeLayout()
        End Try
    End Sub


    ''' <summary>
    ''' Detaches the handler added in the constructor and stops the polling timer so that no tick
    ''' runs against a closing form.
    ''' </summary>
    Private Sub FrmPalettenlaufKonfigurieren_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Try
            RemoveHandler DgvAdditionalItems.DragEnter, AddressOf MdlDGV.Control_DragEnter
            If TimerEnableControls IsNot Nothing Then TimerEnableControls.Enabled = False
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub But_Schliessen_Click(sender As Object, e As EventArgs) Handles but_Schliessen.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Drops the shared extra-files list so the next open starts without it, and shows the main
    ''' form again.
    ''' </summary>
    Private Sub Frm_PalettenlaufKonfigurieren_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ExtraFiles = Nothing
        FrmHaupt.Show()
    End Sub

End Class
