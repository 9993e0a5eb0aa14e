Imports System.ComponentModel
Imports System.IO
Imports PCDLRN
Imports CsPcdParser

''' <summary>
''' Partial class: the designer half builds the controls, and this half gives them their column
''' names, data, events and automation calls. Almost all state it reads and writes lives in shared
''' members outside the class (PalettenDeklarierteVariablen, PalettenDeklarierteBereiche, PP_Bild,
''' ExtraFiles, PCD, APPSetting), so changes made here are visible to the main form after closing.
''' </summary>
Public Class FrmConfigurator
    ''' <summary>
    ''' Leaves routineFile Nothing. Load then passes Nothing to Path.ChangeExtension, which returns
    ''' Nothing, and the timer keeps both routine buttons disabled because the routine name is
    ''' empty.
    ''' </summary>
    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.

    End Sub
    ''' <summary>
    ''' Stores the routine path. The config file name, the routine opened through automation and the
    ''' file handed to the parser are all derived from this one value.
    ''' </summary>
    Public Sub New(routine As String)

        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        routineFile = routine
    End Sub

#Region "Declarations"

    ''' <summary>
    ''' The three grids that are treated alike. They are double buffered and formatted at load, and
    ''' they drive the "has data" test for BtCreateConfig. That test uses Rows.Count &gt; 1 because
    ''' a grid that allows adding rows always shows one empty new row.
    ''' </summary>
    Private dgvs As DataGridView()
    Private routineFile As String
    ''' <summary>
    ''' Same path as the routine with the extension replaced, e.g. Part1.prg becomes Part1.cfg.
    ''' Import reads another file but never changes this field, so saving and deleting always act on
    ''' the routine's own .cfg.
    ''' </summary>
    Private configFile As String
    ''' <summary>
    ''' Title prefix. The write-progress display overwrites Text, and the title is restored from
    ''' this value afterwards.
    ''' </summary>
    Private baseTitle As String
    ''' <summary>
    ''' A System.Timers.Timer raises Elapsed on a thread-pool thread when no SynchronizingObject is
    ''' set, which is why its handler marshals to the UI thread.
    ''' </summary>
    Private WithEvents TimerEnableControls As Timers.Timer

#End Region

#Region "Form-Handles"

    ''' <summary>
    ''' Order matters here. FormatDgv renames the grid columns before CfgDateiLesen and
    ''' EintraegeDarstellen run, because both address cells by the new names. The timer is started
    ''' last, so its first tick finds dgvs already filled.
    ''' </summary>
    Private Sub FrmConfigurator_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try

            ' ChangeExtension replaces only the last extension; a path without one gets ".cfg"
            ' appended.
            configFile = System.IO.Path.ChangeExtension(routineFile, ".cfg")
            baseTitle = Lng.PalettenlaufKonfigurieren(1) & "          " & configFile

            ' Only DgvAdditionalItems has AllowDrop set, so only it gets DragEnter. The two text
            ' grids get the painting hook that frames names containing spaces.
            dgvs = {grtProgrammVariable, grtProgrammBereiche, DgvAdditionalItems}

            For Each dgv As DataGridView In dgvs
                mdlFunktionenBerechnungen.DoubleBuffered(dgv, True)
                DgvFormat(dgv)
                If dgv Is DgvAdditionalItems Then
                    AddHandler DgvAdditionalItems.DragEnter,
                        AddressOf Control_DragEnter
                Else
                    AddHandler dgv.CellPainting,
                        AddressOf Dgv_CellPainting

                End If
            Next

            ' The designer column names (Programmvariablen, Bereiche, Kommentar, ...) differ from
            ' the names used everywhere below, e.g. "Variablen" and "TextFuerAnzeige", so this
            ' call must come before any cell access by name.
            FormatDgv()

            ' Deleting is only offered when the routine's .cfg is already on disk.
            BtRemoveConfig.Enabled = IO.File.Exists(configFile)
            ' Clamps to 0 so the dialog is not placed partly off-screen when the main form sits at
            ' a negative position, e.g. Left = -8 gives 0.
            Left = If(FrmHaupt.Left < 0, 0, FrmHaupt.Left)
            Top = If(FrmHaupt.Top < 0, 0, FrmHaupt.Top)
            Text = baseTitle

            BtCreateConfig.Text = Lng.PalettenlaufKonfigurieren(5)
            BtImportConfig.Text = Lng.PalettenlaufKonfigurieren(6)
            BtRemoveConfig.Text = Lng.PalettenlaufKonfigurieren(7)
            but_Schliessen.Text = Lng.PalettenlaufKonfigurieren(8)
            but_BildZuweisen.Text = Lng.PalettenlaufKonfigurieren(9)
            BtSendAssignmentsToPrg.Text = Lng.PalettenlaufKonfigurieren(10)
            LblSearchLines.Text = Lng.PalettenlaufKonfigurieren(11)
            BtGetAssignmentsFromPrg.Text = Lng.PalettenlaufKonfigurieren(12)
            BtAddFiles.Text = Lng.PalettenlaufKonfigurieren(19)
            BtAddFolders.Text = Lng.PalettenlaufKonfigurieren(20)
            BtRemoveItems.Text = Lng.PalettenlaufKonfigurieren(21)
            ChbCloseRoutine.Text = Lng.PalettenlaufKonfigurieren(22)

            ' Setting Checked raises CheckedChanged, which writes the same value back to
            ' APPSetting; the round trip changes nothing.
            ChbCloseRoutine.Checked = APPSetting.CloseRoutineWhenConfigDone

            ' Shows the saved search range for existing assignments. The box is validated only
            ' when it loses focus.
            TbxSearchLines.Text = APPSetting.AnzahlDerZeilenDieBeimVarieblenInsProgrammSchreibenDurchsuchtWerdenObExistieren
            Dim tps = New ToolTip() With {.ShowAlways = True}
            tps.SetToolTip(ChbCloseRoutine, Lng.Context(24))

            ' Reads the routine's config into the shared state and then displays it. False makes
            ' EintraegeDarstellen keep an ExtraFiles list that already belongs to this routine.
            CfgDateiLesen(configFile)
            EintraegeDarstellen(False)

            ' Raising TopMost and resetting it through BeginInvoke brings the dialog to the front
            ' once. The reset is queued until the current message has been handled, after which
            ' other windows may cover the dialog again.
            TopMost = True

            BeginInvoke(Sub() TopMost = False)
            ' Button enabling is re-evaluated every 200 ms. The first Elapsed comes only after one
            ' interval, so the handler added on the next line is attached in time.
            TimerEnableControls = New Timers.Timer With {.Interval = 200, .Enabled = True}
            AddHandler TimerEnableControls.Elapsed, AddressOf TimerEnableControls_Tick

        Catch ex As Exception
            ' Only the stack trace is passed on, not the message.
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Runs on a thread-pool thread every 200 ms. It stops the timer while it works so ticks cannot
    ''' overlap, and restarts it at the end. If anything throws, the timer stays stopped and the
    ''' button states are no longer updated.
    ''' </summary>
    Private Sub TimerEnableControls_Tick(sender As Object, e As EventArgs)
        Dim t As System.Timers.Timer = sender
        Try
            t.Enabled = False
            ' Both routine buttons need a routine path; with the parameterless constructor they
            ' stay disabled.
            Dim ok As Boolean = Not String.IsNullOrEmpty(routineFile)
            ' Controls may only be touched on the UI thread, so an Elapsed call is marshalled with
            ' Invoke. The Else branch repeats the same updates for a call that already runs on the
            ' UI thread.
            If InvokeRequired Then
                Invoke(Sub()
                           BtSendAssignmentsToPrg.Enabled = ok
                           BtGetAssignmentsFromPrg.Enabled = ok
                           Dim hasData As Boolean = dgvs.Any(Function(x) x.Rows.Count > 1)
                           BtCreateConfig.Enabled = hasData
                           BtRemoveConfig.Enabled = IO.File.Exists(configFile)

                       End Sub)
            Else
                BtSendAssignmentsToPrg.Enabled = ok
                BtGetAssignmentsFromPrg.Enabled = ok
                Dim hasData As Boolean = dgvs.Any(Function(x) x.Rows.Count > 1)
                BtCreateConfig.Enabled = hasData
                BtRemoveConfig.Enabled = IO.File.Exists(configFile)

            End If
            t.Enabled = True

        Catch
            t.Enabled = False
        End Try
    End Sub

    ''' <summary>
    ''' Empties the run variable table and the program count before writing. CfgDateiLesen then
    ''' rereads the new file so that the shared state matches what is on disk.
    ''' </summary>
    Private Sub BtCreateConfig_Click(sender As Object, e As EventArgs) Handles BtCreateConfig.Click
        Try
            Me.UseWaitCursor = True
            ' New String(-1, -1) {} is a two-dimensional array with zero rows and zero columns,
            ' not Nothing.
            LaufvariablenPalettenlauf = New String(-1, -1) {}
            DefinierteAnzahlDerProgramme = 0
            ' BtRemoveConfig is refreshed right away instead of waiting for the next timer tick.
            If WriteCfgFile(configFile) Then
                BtRemoveConfig.Enabled = File.Exists(configFile)
                ' The success notice is shown only when the file was written and could also be
                ' read back.
                If CfgDateiLesen(configFile) Then
                    InfoDateiWurdeErzeugt()

                End If
            End If

            TopMost = True

            BeginInvoke(Sub() TopMost = False)

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)

        Finally
            Me.UseWaitCursor = False
        End Try
    End Sub

    ''' <summary>
    ''' Writes the sections [Variablen], [Bereiche] and [Bild], then per-row extras through IniWrite
    ''' under "Additional values", then an [Additional files] list. Returns whether the file exists
    ''' afterwards, not whether anything was written: with every grid empty an older file is still
    ''' reported as success.
    ''' </summary>
    Private Function WriteCfgFile(sFile As String) As Boolean
        Dim hasContent As Boolean
        ' Name of this method, used as the caption of the access-denied message box.
        Dim procName As String = New StackTrace().GetFrame(0).GetMethod().Name
        Try
            ' The StreamWriter truncates an existing file, so it is opened only when there is a
            ' data row or an image path. Otherwise the old file is left in place and the IniWrite
            ' calls below write into it.
            If grtProgrammVariable.Rows.Count > 1 Or grtProgrammBereiche.Rows.Count > 1 Or Not String.IsNullOrEmpty(PP_Bild) Then
                Using sw As New StreamWriter(sFile)
                    If grtProgrammVariable.Rows.Count > 1 Then
                        sw.WriteLine("[Variablen]")
                        With grtProgrammVariable
                            ' RowCount - 2 stops before the trailing new row, e.g. RowCount 4
                            ' writes rows 0 to 2.
                            For i As Integer = 0 To .RowCount - 2
                                Dim varName As String = .Rows(i).Cells("Variablen").FormattedValue?.ToString
                                If Not String.IsNullOrWhiteSpace(varName) Then
                                    Dim comment As String = .Rows(i).Cells("TextFuerAnzeige").FormattedValue?.ToString
                                    If Not String.IsNullOrWhiteSpace(comment) Then
                                        ' Line format is the upper-cased name, plus "=comment"
                                        ' when a comment is present: "lot" with comment "Lot no."
                                        ' is written as "LOT=Lot no.", and "lot" without a comment
                                        ' as "LOT".
                                        sw.WriteLine($"{varName.ToUpper}={comment}")
                                    Else
                                        sw.WriteLine(varName.ToUpper)
                                    End If
                                    ' Records that the writer created content, which later decides
                                    ' whether the file list is appended or replaces the file.
                                    hasContent = True
                                End If
                            Next
                        End With
                    End If

                    If grtProgrammBereiche.Rows.Count > 1 Then
                        With grtProgrammBereiche
                            sw.WriteLine("[Bereiche]")
                            For i As Integer = 0 To .RowCount - 2
                                ' Cell names here are the grtProgrammBereiche names set in
                                ' FormatDgv; "TextFuerAnzeige" and "EintraegeNullen" exist in both
                                ' grids.
                                Dim flagName As String = .Rows(i).Cells("Bereiche").FormattedValue?.ToString
                                If Not String.IsNullOrWhiteSpace(flagName) Then
                                    Dim comment As String = .Rows(i).Cells("TextFuerAnzeige").FormattedValue?.ToString
                                    If Not String.IsNullOrWhiteSpace(comment) Then
                                        sw.WriteLine($"{flagName.ToUpper}={comment}")
                                    Else
                                        sw.WriteLine(flagName.ToUpper)
                                    End If
                                    hasContent = True
                                End If
                            Next
                        End With
                    End If

                    ' Only the image path is written; the image itself is not copied.
                    If Not String.IsNullOrEmpty(PP_Bild) Then
                        sw.WriteLine("[Bild]")
                        sw.WriteLine(PP_Bild)
                        hasContent = True
                    End If
                End Using
            End If

            ' Per-row extras are keyed by grid row index, not by a running count. With rows 0 and
            ' 2 filled and row 1 blank, the keys end in _0 and _2.
            With grtProgrammVariable
                For i As Integer = 0 To .RowCount - 2
                    If Not String.IsNullOrWhiteSpace(.Rows(i).Cells("Variablen").FormattedValue?.ToString) Then
                        Dim value As String = .Rows(i).Cells("VordefinierteEintraege").FormattedValue?.ToString
                        IniWrite("Additional values", "ProgrammVariable_VordefinierteEintraege_" & i, value, sFile)
                        ' The checkbox's formatted value is a Boolean text; CBool parses it and
                        ' CStr turns it back into "True" or "False".
                        value = CStr(CBool(.Rows(i).Cells("EintraegeNullen").FormattedValue?.ToString))
                        IniWrite("Additional values", "ProgrammVariable_EintraegeNullen_" & i, value, sFile)
                        value = CStr(CBool(.Rows(i).Cells("AlleGleich").FormattedValue?.ToString))
                        IniWrite("Additional values", "ProgrammVariable_AlleGleich_" & i, value, sFile)
                    End If
                Next
            End With

            With grtProgrammBereiche
                For i As Integer = 0 To .RowCount - 2
                    ' Only rows with a non-empty flag name get a reset entry.
                    If .Rows(i).Cells("Bereiche").FormattedValue?.ToString <> "" Then
                        Dim reset As Boolean = CBool(.Rows(i).Cells("EintraegeNullen").FormattedValue?.ToString)
                        IniWrite("Additional values", "ProgrammBereiche_EintraegeNullen_" & i, reset, sFile)
                    End If
                Next
            End With

            ' When ExtraFiles is Nothing, the lifted comparison yields Nothing, which If treats as
            ' False, so no section is written.
            If ExtraFiles?.Items.Count > 0 Then
                Dim lines As New List(Of String) From {"[Additional files]"}
                lines.AddRange(ExtraFiles.Items.Select(Function(x) x.Path).ToArray)
                ' If the writer produced sections, the list is appended after them. Otherwise
                ' WriteAllLines replaces the whole file, so it then holds only the [Additional
                ' files] section.
                If hasContent Then
                    File.AppendAllLines(sFile, lines)
                Else
                    File.WriteAllLines(sFile, lines)
                End If
            End If

            Return File.Exists(sFile)

        Catch ex As UnauthorizedAccessException
            ' Access errors such as a read-only folder are shown to the user under a top-most
            ' owner. All other errors only go to WriteError.
            MessageBox.Show(New Form With {.TopMost = True}, ex.Message, procName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Drops ExtraFiles so the next dialog rebuilds the list for whatever routine it gets. The main
    ''' form is shown again after the optional routine close.
    ''' </summary>
    Private Sub FrmConfigurator_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ExtraFiles = Nothing
        If APPSetting.CloseRoutineWhenConfigDone Then
            FrmHaupt.CloseRoutine(False)
        End If
        FrmHaupt.Show()
    End Sub

    ''' <summary>
    ''' Imports another .cfg into the shared state and grids. ExtraFiles is cleared first, so
    ''' EintraegeDarstellen(True) keeps whatever list the read leaves or else creates an empty one
    ''' for routineFile.
    ''' </summary>
    Private Sub BtImportConfig_Click(sender As Object, e As EventArgs) Handles BtImportConfig.Click
        Try
            ' The "*.cfg*" pattern also matches extensions that only begin with cfg; the second
            ' entry shows all files.
            Dim ofd As New OpenFileDialog With {.Multiselect = False,
                                                .FileName = "",
                                                .Filter = $"{Lng.SpeichernLadenMenu(8)} (*.cfg)|*.cfg*|{Lng.SpeichernLadenMenu(9)}|*.*",
                                                .InitialDirectory = PfadPalettenlaufStarten}

            ' Nothing is cleared when the dialog is cancelled.
            If ofd.ShowDialog = DialogResult.OK Then
                Dim previousFiles = ExtraFiles
                ExtraFiles = Nothing
                If CfgDateiLesen(ofd.FileName) Then
                    EintraegeDarstellen(True)
                Else
                    ExtraFiles = previousFiles
                End If
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Gives the designer columns the names that every other method uses and sets their localized
    ''' headers. Both grids reuse "TextFuerAnzeige" and "EintraegeNullen", so the same name means a
    ''' different column depending on the grid.
    ''' </summary>
    Private Sub FormatDgv()
        Try
            Dim dgv = grtProgrammVariable

            dgv.Columns(0).Name = "Variablen"
            dgv.Columns(1).Name = "VordefinierteEintraege"
            dgv.Columns(2).Name = "TextFuerAnzeige"
            dgv.Columns(3).Name = "EintraegeNullen"
            dgv.Columns(4).Name = "AlleGleich"

            dgv.Columns("Variablen").HeaderText = Lng.PalettenlaufKonfigurieren(3)
            dgv.Columns("EintraegeNullen").HeaderText = Lng.PalettenlaufKonfigurieren(13)
            dgv.Columns("VordefinierteEintraege").HeaderText = Lng.PalettenlaufKonfigurieren(14)
            dgv.Columns("TextFuerAnzeige").HeaderText = Lng.PalettenlaufKonfigurieren(15)
            dgv.Columns("AlleGleich").HeaderText = Lng.PalettenlaufKonfigurieren(16)

            ' Bottom padding and no wrapping keep the first two headers on one line.
            dgv.Columns(0).HeaderCell.Style.Padding = New Padding(0, 0, 0, 5)
            dgv.Columns(0).HeaderCell.Style.WrapMode = DataGridViewTriState.[False]
            dgv.Columns(1).HeaderCell.Style.Padding = New Padding(0, 0, 0, 5)
            dgv.Columns(1).HeaderCell.Style.WrapMode = DataGridViewTriState.[False]

            ' The AlleGleich column is hidden when the main form's selected tab text equals either
            ' of the first two localized tab captions.
            Select Case FrmHaupt.RegisterKarten.SelectedTab.Text
                Case Lng.Registerkarten(1), Lng.Registerkarten(2)
                    dgv.Columns(4).Visible = False
            End Select

            dgv = grtProgrammBereiche

            dgv.Columns(0).Name = "Bereiche"
            dgv.Columns(1).Name = "TextFuerAnzeige"
            dgv.Columns(2).Name = "EintraegeNullen"

            dgv.Columns("Bereiche").HeaderText = Lng.PalettenlaufKonfigurieren(4)
            dgv.Columns("TextFuerAnzeige").HeaderText = Lng.PalettenlaufKonfigurieren(15)
            dgv.Columns("EintraegeNullen").HeaderText = Lng.PalettenlaufKonfigurieren(13)

            dgv.Columns(0).HeaderCell.Style.Padding = New Padding(0, 0, 0, 5)
            dgv.Columns(0).HeaderCell.Style.WrapMode = DataGridViewTriState.[False]
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Raised for every cell that is drawn. It sets the AlleGleich tooltip on every row, so rows
    ''' added later get it on the next repaint, and it numbers the row being formatted. Any error is
    ''' swallowed.
    ''' </summary>
    Private Sub GrtProgrammVariable_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles grtProgrammVariable.CellFormatting

        Try
            Dim dgv = DirectCast(sender, DataGridView)

            For i As Integer = 0 To dgv.RowCount - 1
                For j As Integer = 0 To dgv.ColumnCount - 1
                    dgv.Rows(i).Cells("AlleGleich").ToolTipText = Lng.PalettenlaufKonfigurieren(17)
                Next
            Next
            AddRowNumber(dgv, dgv.Rows(e.RowIndex))

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Only numbers the row; there is no tooltip column in this grid.
    ''' </summary>
    Private Sub GrtProgrammBereiche_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles grtProgrammBereiche.CellFormatting
        Dim dgv = DirectCast(sender, DataGridView)
        AddRowNumber(dgv, dgv.Rows(e.RowIndex))
    End Sub

    Private Sub DgvAdditionalItems_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles DgvAdditionalItems.CellFormatting
        Dim dgv = DirectCast(sender, DataGridView)
        AddRowNumber(dgv, dgv.Rows(e.RowIndex))

    End Sub
    ''' <summary>
    ''' Rebuilds both grids, the picture and the extra-files binding from the shared configuration
    ''' state. isImport decides whether an existing ExtraFiles list is kept regardless of routine
    ''' (True) or replaced when it belongs to another routine (False).
    ''' </summary>
    Private Sub EintraegeDarstellen(isImport As Boolean)

        Try

            ' Clearing first means a missing or empty array leaves the grid with only its new row.
            grtProgrammVariable.Rows.Clear()
            grtProgrammBereiche.Rows.Clear()

            pic_Teil.Image = Nothing

            If PalettenDeklarierteVariablen IsNot Nothing Then
                ' Im Grid anzeigen
                Dim dgv = grtProgrammVariable

                Dim length As Integer = PalettenDeklarierteVariablen.Length
                If length > 0 Then
                    ' RowCount includes the new row, so it is length + 1: three variables give
                    ' RowCount 4, with rows 0 to 2 filled and row 3 as the new row.
                    dgv.RowCount = length + 1

                    For i As Integer = 0 To length - 1
                        dgv.Rows(i).Cells("Variablen").Value = PalettenDeklarierteVariablen(i).Name
                        dgv.Rows(i).Cells("VordefinierteEintraege").Value = PalettenDeklarierteVariablen(i).VorauswahlString
                        dgv.Rows(i).Cells("TextFuerAnzeige").Value = PalettenDeklarierteVariablen(i).Kommentar
                        dgv.Rows(i).Cells("EintraegeNullen").Value = PalettenDeklarierteVariablen(i).BeimStartNullen
                        dgv.Rows(i).Cells("AlleGleich").Value = PalettenDeklarierteVariablen(i).ForAll
                    Next

                End If
            End If

            If PalettenDeklarierteBereiche IsNot Nothing Then
                ' Im Grid anzeigen
                Dim dgv = grtProgrammBereiche

                Dim length As Integer = PalettenDeklarierteBereiche.Length
                If length > 0 Then
                    dgv.RowCount = length + 1

                    For i As Integer = 0 To length - 1
                        dgv.Rows(i).Cells("Bereiche").Value = PalettenDeklarierteBereiche(i).Name
                        dgv.Rows(i).Cells("TextFuerAnzeige").Value = PalettenDeklarierteBereiche(i).Kommentar
                        dgv.Rows(i).Cells("EintraegeNullen").Value = PalettenDeklarierteBereiche(i).BeimStartNullen
                    Next
                End If
            End If

            ' A configured image whose file is gone is skipped silently; an existing one is loaded
            ' scaled to width 200.
            If PP_Bild <> "" AndAlso IO.File.Exists(PP_Bild) Then
                pic_Teil.Image = PicResizeByWidth(PP_Bild, 200)
            End If

            ' Without a routine path, no extra-files list is created or bound.
            If Not String.IsNullOrEmpty(routineFile) Then
                Select Case isImport
                    Case True
                        If ExtraFiles Is Nothing Then
                            ExtraFiles = New AdditionalFiles(routineFile) With {.Items = New BindingList(Of Item)}
                        End If
                    Case False
                        ' If ForRoutine is Nothing, the comparison yields Nothing instead of
                        ' False, so an existing list is kept. The path comparison ignores case.
                        If ExtraFiles Is Nothing OrElse ExtraFiles.ForRoutine?.Equals(routineFile, StringComparison.OrdinalIgnoreCase) = False Then
                            ExtraFiles = New AdditionalFiles(routineFile) With {.Items = New BindingList(Of Item)}
                        End If
                End Select

                ' Rebinding also updates the create button and the visibility of the remove
                ' button.
                AddSource(ExtraFiles.Items)
            End If

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try

    End Sub
#End Region

#Region "Button-Handles"
    ''' <summary>
    ''' Deletes the routine's configuration. Only when RemoveConfig returns True does it clear the
    ''' main form's run tables and picture, the shared arrays, both grids and the extra files, and
    ''' then delete the .cfg.
    ''' </summary>
    Private Sub BtRemoveConfig_Click(sender As Object, e As EventArgs) Handles BtRemoveConfig.Click
        Try
            If IO.File.Exists(configFile) Then
                If RemoveConfig(IO.Path.GetFileName(routineFile)) Then
                    With FrmHaupt
                        .grb_BereicheTabelle.Visible = False
                        .grb_VariablenTabelle.Visible = False
                        .dgvMessauftragPalettenlaufBereiche.RowCount = 0
                        .dgvMessauftragPalettenlaufVariablenShow.RowCount = 0
                        .pic_Teil.Image = Nothing

                    End With
                    pic_Teil.Image = Nothing
                    ' Empty arrays rather than Nothing, so code that reads Length still works.
                    PalettenDeklarierteBereiche = {}
                    PalettenDeklarierteVariablen = {}
                    LaufvariablenPalettenlauf = New String(-1, -1) {}

                    ClearDgv(grtProgrammVariable)
                    ClearDgv(grtProgrammBereiche)
                    ' The .cfg is deleted only after RemoveConfig succeeded and the UI has been
                    ' reset.
                    IO.File.Delete(configFile)
                    ' A fresh, empty list for the same routine replaces the old one, so the files
                    ' grid shows nothing.
                    ExtraFiles = New AdditionalFiles(routineFile) With {.Items = New BindingList(Of Item)}
                    AddSource(ExtraFiles.Items)
                    BtRemoveConfig.Enabled = IO.File.Exists(configFile)
                    ' Disabled until the next timer tick re-checks the grids.
                    BtCreateConfig.Enabled = False

                    InfoConfigRemoved(IO.Path.GetFileName(routineFile))

                End If
            End If

            TopMost = True

            BeginInvoke(Sub() TopMost = False)

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Leaves a single row and blanks every cell in it: checkbox cells get False, all others an
    ''' empty string. dgv(i, 0) indexes column first, then row.
    ''' </summary>
    Private Sub ClearDgv(dgv As DataGridView)
        Try
            dgv.RowCount = 1
            For i As Integer = 0 To dgv.ColumnCount - 1
                Dim cell = dgv(i, 0)
                cell.Value = If(TypeOf cell Is DataGridViewCheckBoxCell,
                                CType(False, Object),
                                CType("", Object))
            Next
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Picks a part image. Cancelling, or a file that does not load as a bitmap, clears PP_Bild, so
    ''' the next save writes no [Bild] section.
    ''' </summary>
    Private Sub But_BildZuweisen_Click(sender As Object, e As EventArgs) Handles but_BildZuweisen.Click

        Try
            Dim resultLoad = LoadImageByOFD()

            If resultLoad.Result = DialogResult.OK Then
                Dim bmp = GetImageFromFile(resultLoad.File)

                pic_Teil.Image = bmp
                PP_Bild = If(bmp Is Nothing, "", resultLoad.File)
            Else
                PP_Bild = ""
                pic_Teil.Image = Nothing
            End If

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try

    End Sub

    ''' <summary>
    ''' Checks for an existing assignment in the PartProgram, starting on
    ''' <paramref name="startCmd"/>
    ''' </summary>
    ''' <returns><c>True</c> If an assignment exists else <c>false.</c> </returns>
    Private Function VariableExists(startCmd As Integer,
                                    assignmentID As String) As Boolean

        Try

            ' Looks for an existing assignment to assignmentID among commands startCmd up to the
            ' saved search range, limited to Commands.Count. With a range of 10, 25 commands and
            ' startCmd 2, items 2 to 10 are checked. Only flow-control commands are compared, by
            ' their left side.
            Dim activePartProgram As PCDLRN.PartProgram = PCD.App?.ActivePartProgram
            Dim cmds As PCDLRN.Commands = activePartProgram?.Commands
            If activePartProgram Is Nothing OrElse cmds Is Nothing Then Return False
            Dim endlines As Integer = APPSetting.AnzahlDerZeilenDieBeimVarieblenInsProgrammSchreibenDurchsuchtWerdenObExistieren
            If cmds.Count < endlines Then
                endlines = cmds.Count
            End If
            ' Commands are indexed from 1, as the loop in GetAssignmentsFromPrg shows, so the
            ' start is raised to at least 1.
            Dim searchFrom As Integer = Math.Max(1, startCmd)
            ' A start past the range means nothing is checked, and the name counts as absent.
            If searchFrom > endlines Then Return False
            For i As Integer = searchFrom To endlines
                Dim cmd As PCDLRN.Command = cmds.Item(i)
                If cmd.IsFlowControl AndAlso assignmentID = cmd.FlowControlCommand.GetLeftSideOfExpression() Then Return True
            Next
        Catch ex As Exception
            ' An error during the search is logged and the name counts as absent, so the
            ' assignment is added.
            WriteError(ex.StackTrace, True, False)
        End Try

        Return False
    End Function


    ''' <summary>
    ''' Shows "(current/total)" after the title. The write loop runs on the UI thread, so Refresh
    ''' and DoEvents are needed for the title to repaint between automation calls. DoEvents also
    ''' handles other input, which is why the caller disables its buttons first.
    ''' </summary>
    Private Sub UpdateWriteAssignmentsUi(current As Integer, total As Integer)
        Text = baseTitle & " - " & Lng.PalettenlaufKonfigurieren(10) & $" ({current}/{total})"
        Me.Refresh()
        System.Windows.Forms.Application.DoEvents()
    End Sub

    Private Sub RestoreConfiguratorTitle()
        Text = baseTitle
    End Sub

    ''' <summary>
    ''' Polls every 50 ms until timeoutMs: 5000 gives 101 rounds (0, 50, ..., 5000), about 5 s plus
    ''' message handling. It returns the first active program whose Commands can be read and, when
    ''' expectedRoutine is given, whose FullName matches it ignoring case. Any exception from the
    ''' automation calls counts as not ready yet.
    ''' </summary>
    Private Function WaitForPartProgramReady(timeoutMs As Integer,
                                             Optional expectedRoutine As String = Nothing) As PCDLRN.PartProgram
        For elapsed As Integer = 0 To timeoutMs Step 50
            System.Windows.Forms.Application.DoEvents()

            Dim activePartProgram As PCDLRN.PartProgram = Nothing
            Try
                activePartProgram = PCD.App?.ActivePartProgram
            Catch
                activePartProgram = Nothing
            End Try

            If activePartProgram IsNot Nothing Then
                Dim commands As PCDLRN.Commands = Nothing
                Try
                    commands = activePartProgram.Commands
                Catch
                    commands = Nothing
                End Try

                If commands IsNot Nothing Then
                    ' Without an expected routine, any active program with readable Commands is
                    ' accepted.
                    If String.IsNullOrEmpty(expectedRoutine) Then
                        Return activePartProgram
                    End If

                    Dim fullName As String = String.Empty
                    Try
                        fullName = activePartProgram.FullName
                    Catch
                        fullName = String.Empty
                    End Try

                    If String.Equals(fullName, expectedRoutine, StringComparison.OrdinalIgnoreCase) Then
                        Return activePartProgram
                    End If
                End If
            End If

            Threading.Thread.Sleep(50)
        Next

        ' Nothing tells the caller the wait ran out.
        Return Nothing
    End Function

    Private Sub BtSendAssignmentsToPrg_Click(sender As Object, e As EventArgs) Handles BtSendAssignmentsToPrg.Click
        SendAssignmentsToPrg()
    End Sub

    ''' <summary>
    ''' Inserts ASSIGNMENT commands after the routine's second command: each flag name set to 0,
    ''' each variable set to an empty string literal, then CURRUN and CURCOMMENT. A name is only
    ''' added when VariableExists finds no assignment to it within the search range.
    ''' </summary>
    Private Sub SendAssignmentsToPrg()

        ' Remembers the timer state so Finally can restore it, including after an early Exit Sub.
        Dim timerWasEnabled As Boolean = TimerEnableControls IsNot Nothing AndAlso TimerEnableControls.Enabled

        Try
            Me.UseWaitCursor = True
            ' Buttons are disabled and the timer is stopped because DoEvents in the progress
            ' update would otherwise let the 200 ms tick enable them again during the write.
            BtSendAssignmentsToPrg.Enabled = False
            BtGetAssignmentsFromPrg.Enabled = False
            BtCreateConfig.Enabled = False
            If TimerEnableControls IsNot Nothing Then TimerEnableControls.Enabled = False

            If PCD.App Is Nothing Then Exit Sub

            ' Each grid contributes its rows minus the new row, plus 2 steps for CURRUN and
            ' CURCOMMENT. 3 flag rows and 5 variable rows give 2 + 4 + 2 = 8.
            Dim totalSteps As Integer = Math.Max(0, grtProgrammBereiche.RowCount - 1) +
                                        Math.Max(0, grtProgrammVariable.RowCount - 1) +
                                        2
            Dim currentStep As Integer = 0
            UpdateWriteAssignmentsUi(currentStep, totalSteps)

            ' An already active program is used as it is only when it is routineFile.
            PCD.Part = PCD.App.ActivePartProgram

            ' With no active program or another one, the routine is opened offline and the wait
            ' requires that exact file. Otherwise there is a short wait for the routine to be
            ' ready, and the current one is kept if it does not become ready.
            If PCD.Part Is Nothing OrElse Not String.Equals(PCD.Part.FullName, routineFile, StringComparison.OrdinalIgnoreCase) Then
                PCD.App.PartPrograms.Open(routineFile, "OFFLINE")
                PCD.Part = WaitForPartProgramReady(5000, routineFile)
            Else
                Dim readyPart = WaitForPartProgramReady(1500, routineFile)
                If readyPart IsNot Nothing Then PCD.Part = readyPart
            End If

            If PCD.Part Is Nothing Then
                ' Handled by the TimeoutException branch below as a logged warning, not as an
                ' error.
                Throw New TimeoutException(Lng.KommentareFuerMSGBOX(121))
            End If

            If PCD.Part IsNot Nothing Then
                PCD.Cmds = PCD.Part.Commands
                ' Insertion starts after command 2. Each new command becomes the next insertion
                ' point, so the commands keep the order of the grid rows.
                PCD.Cmd = PCD.Cmds.Item(2)
                PCD.Cmds.InsertionPointAfter(PCD.Cmd)

                Dim dgv = grtProgrammBereiche

                For i As Integer = 0 To dgv.RowCount - 2
                    currentStep += 1
                    UpdateWriteAssignmentsUi(currentStep, totalSteps)
                    ' In VB, Nothing = "" is True, so empty cells are skipped along with empty
                    ' strings.
                    If Not dgv.Rows(i).Cells(0).Value = "" Then
                        If Not VariableExists(2, dgv.Rows(i).Cells(0).Value) Then

                            PCD.Cmd = PCD.Cmds.Add(OBTYPE.ASSIGNMENT, True)
                            PCD.Cmd.PutText(dgv.Rows(i).Cells(0).Value, ENUM_FIELD_TYPES.DEST_EXPR, 0)
                            ' Flags start at 0.
                            PCD.Cmd.PutText(0, ENUM_FIELD_TYPES.SRC_EXPR, 0)

                            PCD.Cmds.InsertionPointAfter(PCD.Cmd)
                        End If
                    End If
                Next

                dgv = grtProgrammVariable

                For i As Integer = 0 To dgv.RowCount - 2
                    currentStep += 1
                    UpdateWriteAssignmentsUi(currentStep, totalSteps)
                    If Not dgv.Rows(i).Cells(0).Value = "" Then
                        If Not VariableExists(2, dgv.Rows(i).Cells(0).Value) Then

                            PCD.Cmd = PCD.Cmds.Add(OBTYPE.ASSIGNMENT, True)
                            PCD.Cmd.PutText(dgv.Rows(i).Cells(0).Value, ENUM_FIELD_TYPES.DEST_EXPR, 0)
                            ' The interpolated text is two double quotes, i.e. an empty string
                            ' literal in the routine's expression.
                            PCD.Cmd.PutText($"""""", ENUM_FIELD_TYPES.SRC_EXPR, 0)

                            PCD.Cmds.InsertionPointAfter(PCD.Cmd)
                        End If
                    End If
                Next
                ' CURRUN and CURCOMMENT are always added when missing and are counted as the last
                ' two steps.
                currentStep += 1
                UpdateWriteAssignmentsUi(currentStep, totalSteps)
                If Not VariableExists(2, "CURRUN") Then
                    PCD.Cmd = PCD.Cmds.Add(OBTYPE.ASSIGNMENT, True)
                    PCD.Cmd.PutText("CURRUN", ENUM_FIELD_TYPES.DEST_EXPR, 0)
                    PCD.Cmd.PutText($"""""", ENUM_FIELD_TYPES.SRC_EXPR, 0)
                    PCD.Cmds.InsertionPointAfter(PCD.Cmd)
                End If

                currentStep += 1
                UpdateWriteAssignmentsUi(currentStep, totalSteps)
                If Not VariableExists(2, "CURCOMMENT") Then
                    PCD.Cmd = PCD.Cmds.Add(OBTYPE.ASSIGNMENT, True)
                    PCD.Cmd.PutText("CURCOMMENT", ENUM_FIELD_TYPES.DEST_EXPR, 0)
                    PCD.Cmd.PutText($"""""", ENUM_FIELD_TYPES.SRC_EXPR, 0)
                    PCD.Cmds.InsertionPointAfter(PCD.Cmd)
                End If
            End If

        Catch ex As TimeoutException
            ' A timeout is logged with the routine path and shown as a warning under the product
            ' name and version.
            WriteLogFile($"PRC: BtSendAssignmentsToPrg_Click; Timeout while sending assignments. Routine='{routineFile}'",
                         "SendAssignmentsToPrg")
            MessageBox.Show(ex.Message,
                            $"{System.Windows.Forms.Application.ProductName} {AppVersion}",
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Warning)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        Finally
            ' Finally runs on every path, so the title, timer and cursor are restored even after
            ' an early exit or an error.
            RestoreConfiguratorTitle()
            If TimerEnableControls IsNot Nothing Then
                TimerEnableControls.Enabled = timerWasEnabled
            End If
            Me.UseWaitCursor = False
        End Try
    End Sub
    ''' <summary>
    ''' The setting chooses between parsing the routine file and reading through the live automation
    ''' app.
    ''' </summary>
    Private Sub BtGetAssignmentsFromPrg_Click(sender As Object, e As EventArgs) Handles BtGetAssignmentsFromPrg.Click
        GetAssignmentsFromPrg(APPSetting.AssignmentParsing)
    End Sub

    ''' <summary>
    ''' Fills the grids from the assignments in the routine. Each distinct name counts once, at its
    ''' first assignment: a value of exactly "0" or "1" puts it into the flags grid, anything else
    ''' into the variables grid. A = 0 followed by A = "X" is listed as a flag only.
    ''' </summary>
    Private Sub GetAssignmentsFromPrg(usePcdParsing As Boolean)
        Try
            Dim list1 As New List(Of String)
            Dim list2 As New List(Of String)
            Dim key As String = Nothing

            ' Both grids are cleared before reading, so a failure or timeout leaves them empty.
            grtProgrammBereiche.Rows.Clear()
            grtProgrammVariable.Rows.Clear()

            If usePcdParsing Then
                Dim assignmentParser = CsPcdParser.ParserFactory.CreateAssignmentParser(False)
                ' The routine file is parsed directly; no automation app is needed on this path.
                Dim assignmentInfo = assignmentParser.ParseFile(routineFile)
                For Each assignment In assignmentInfo.Assignments
                    key = assignment.Name
                    If Not list1.Contains(key) AndAlso Not list2.Contains(key) Then
                        Dim strItem As String = assignment.Value
                        If strItem = "0" OrElse strItem = "1" Then
                            list2.Add(key)
                            grtProgrammBereiche.Rows.Add()
                            ' Rows.Add inserts before the new row, so the added row sits at Count
                            ' - 2 and the new row at Count - 1.
                            grtProgrammBereiche.Rows(grtProgrammBereiche.Rows.Count - 2).Cells(0).Value = key
                        Else
                            list1.Add(key)
                            grtProgrammVariable.Rows.Add()
                            grtProgrammVariable.Rows(grtProgrammVariable.Rows.Count - 2).Cells(0).Value = key
                        End If
                    End If
                Next
            Else
                ' Exits without a message when no automation app is available; the grids stay
                ' empty.
                If PCD.App Is Nothing Then Exit Sub

                PCD.Part = PCD.App.ActivePartProgram

                If PCD.Part Is Nothing OrElse Not String.Equals(PCD.Part.FullName, routineFile, StringComparison.OrdinalIgnoreCase) Then
                    PCD.App.PartPrograms.Open(routineFile, "OFFLINE")
                    PCD.Part = WaitForPartProgramReady(5000, routineFile)
                Else
                    Dim readyPart = WaitForPartProgramReady(1500, routineFile)
                    If readyPart IsNot Nothing Then PCD.Part = readyPart
                End If

                If PCD.Part Is Nothing Then
                    Throw New TimeoutException(Lng.KommentareFuerMSGBOX(121))
                End If

                PCD.Cmds = PCD.Part.Commands

                ' One-based loop over every command in the routine, not limited by the search
                ' range.
                For i As Integer = 1 To PCD.Cmds.Count
                    PCD.Cmd = PCD.Cmds.Item(i)
                    ' Only ASSIGNMENT commands are read, through their flow-control left and right
                    ' sides.
                    If PCD.Cmd.Type = OBTYPE.ASSIGNMENT Then
                        key = PCD.Cmd.FlowControlCommand.GetLeftSideOfExpression
                        If Not list1.Contains(key) AndAlso
                        Not list2.Contains(key) Then
                            ' Exact text match: "1.0" or " 1" is not taken as a flag and goes to
                            ' the variables grid.
                            Dim strItem As String = PCD.Cmd.FlowControlCommand.GetRightSideOfExpression.ToString
                            If strItem = "0" OrElse strItem = "1" Then
                                list2.Add(key)
                                grtProgrammBereiche.Rows.Add()
                                grtProgrammBereiche.Rows(grtProgrammBereiche.Rows.Count - 2).Cells(0).Value = key
                            Else
                                list1.Add(key)
                                grtProgrammVariable.Rows.Add()
                                grtProgrammVariable.Rows(grtProgrammVariable.Rows.Count - 2).Cells(0).Value = key
                            End If
                        End If
                    End If
                Next

            End If

        Catch ex As TimeoutException
            WriteLogFile($"PRC: BtGetAssignmentsFromPrg_Click; Timeout while reading assignments. Routine='{routineFile}'",
                         "GetAssignmentsFromPrg")
            MessageBox.Show(ex.Message,
                            $"{System.Windows.Forms.Application.ProductName} {AppVersion}",
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Warning)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub
    Private Sub ChbCloseRoutine_CheckedChanged(sender As Object, e As EventArgs) Handles ChbCloseRoutine.CheckedChanged
        APPSetting.CloseRoutineWhenConfigDone = ChbCloseRoutine.Checked
    End Sub

    ''' <summary>
    ''' Applies the search range when the box loses focus. Non-numeric text and values below 10 both
    ''' become 10: "abc" gives 10, "4" gives 10, "25" stays 25.
    ''' </summary>
    Private Sub TbxSearchLines_LostFocus(sender As Object, e As EventArgs) Handles TbxSearchLines.LostFocus
        Try
            Dim value As Integer
            If Not Integer.TryParse(TbxSearchLines.Text, value) Then
                value = 10
            End If
            ' Wert darf nicht unter 10 gehen
            value = Math.Max(10, value)

            ' Zurück in die TextBox und Einstellungen sichern
            TbxSearchLines.Text = value.ToString()
            APPSetting.AnzahlDerZeilenDieBeimVarieblenInsProgrammSchreibenDurchsuchtWerdenObExistieren = value
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)

        End Try
    End Sub

    ''' <summary>
    ''' Writes the 1-based index into the row header and widens the header column to the text width
    ''' plus 35 pixels. The width only grows and is never reduced. Errors are swallowed.
    ''' </summary>
    Private Sub AddRowNumber(dgv As DataGridView, row As DataGridViewRow)
        Try

            ' Nicht darstellen für die letzte Zeile, wenn wir im Editmodus sind 
            If row.IsNewRow() Then Exit Sub

            ' Row index 0 is shown as "1".
            Dim rowNumber As String = (row.Index + 1).ToString()
            dgv.Rows(row.Index).HeaderCell.Value = rowNumber
            ' make the column width big enough to accommodate the row numbers.
            Dim size = TextRenderer.MeasureText(rowNumber, dgv.Font)
            If dgv.RowHeadersWidth < size.Width + 35 Then
                dgv.RowHeadersWidth = size.Width + 35
            End If

        Catch ex As Exception

        End Try
    End Sub

    Private Sub BtAddFiles_Click(sender As Object, e As EventArgs) Handles BtAddFiles.Click
        AddAdditionalItems(False)
    End Sub

    Private Sub BtAddFolders_Click(sender As Object, e As EventArgs) Handles BtAddFolders.Click
        AddAdditionalItems(True)
    End Sub

    ''' <summary>
    ''' A mouse press in the files grid first drops a leading item that has no path. A right click
    ''' also opens the multi-file picker.
    ''' </summary>
    Private Sub DgvAdditionalFiles_CellMouseDown(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DgvAdditionalItems.CellMouseDown
        Try
            ' Boolean? is Nothing when Items is Nothing, True when Items has entries and False
            ' when it is empty.
            Dim itemExists As Boolean? = ExtraFiles.Items?.Count > 0
            If itemExists OrElse itemExists Is Nothing Then
                If ExtraFiles.Items(0).Path Is Nothing AndAlso
               itemExists IsNot Nothing Then
                    ExtraFiles.Items.RemoveAt(0)
                End If
            End If

            If e.Button = MouseButtons.Right Then
                AddAdditionalItems(False)
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Adds the chosen files or folders to ExtraFiles, skipping paths already present by exact,
    ''' case-sensitive match. It expects ExtraFiles to exist; EintraegeDarstellen creates it when a
    ''' routine path is set.
    ''' </summary>
    Private Sub AddAdditionalItems(addFolders As Boolean)
        Try
            Dim pathes As String() = {}
            Select Case addFolders
                Case True
                    Dim ofdFolder As New OpenFolderDialog With {.AllowMultiselect = True}

                    If ofdFolder.ShowDialog = DialogResult.OK Then
                        pathes = ofdFolder.SelectedFolders
                    End If
                Case Else
                    Dim ofdFiles As New OpenFileDialog With {.Multiselect = True}

                    If ofdFiles.ShowDialog = DialogResult.OK Then
                        pathes = ofdFiles.FileNames
                    End If
            End Select

            ' Cancelling leaves the array empty, and nothing changes.
            If pathes.Length > 0 Then
                For Each path As String In pathes
                    If Not ExtraFiles.Items.Any(Function(x) x.Path IsNot Nothing AndAlso
                                           x.Path.Equals(path)) Then
                        ExtraFiles.Items.Add(New Item With {.Path = path})
                    End If
                Next

                ' Rebinding refreshes the grid and the create and remove buttons.
                AddSource(ExtraFiles.Items)

            End If

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Adds dropped files and folders to ExtraFiles. If the list is missing or belongs to another
    ''' routine, it is recreated for routineFile, compared ignoring case as in EintraegeDarstellen.
    ''' </summary>
    Private Sub DgvAdditionalFiles_DragDrop(sender As Object, e As DragEventArgs) Handles DgvAdditionalItems.DragDrop
        Try
            ' Exits when sender is not a DataGridView, since TryCast then returns Nothing.
            If sender IsNot TryCast(sender, DataGridView) Then Exit Sub

            Dim destDgv = CType(sender, DataGridView)

            ' FileDrop data is an array holding the full path of each dropped file or folder.
            Dim pathes = CType(e.Data.GetData(DataFormats.FileDrop), String())
            If pathes.Count > 0 Then
                If ExtraFiles Is Nothing OrElse ExtraFiles.ForRoutine?.Equals(routineFile, StringComparison.OrdinalIgnoreCase) = False Then
                    ExtraFiles = New AdditionalFiles(routineFile) With {.Items = New BindingList(Of Item)}
                End If
                ' Same leading placeholder removal as in the mouse-down handler.
                Dim itemExists As Boolean? = ExtraFiles.Items?.Count > 0
                If itemExists OrElse itemExists Is Nothing Then
                    If ExtraFiles.Items(0).Path Is Nothing AndAlso
                   itemExists IsNot Nothing Then
                        ExtraFiles.Items.RemoveAt(0)
                    End If
                End If

                For Each path As String In pathes
                    If Not ExtraFiles.Items.Any(Function(x) x.Path IsNot Nothing AndAlso
                                           x.Path.Equals(path)) Then
                        ExtraFiles.Items.Add(New Item With {.Path = path})
                    End If
                Next
                AddSource(ExtraFiles.Items)

            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Removes the rows of all selected cells, which for the bound grid also removes the items from
    ''' ExtraFiles.Items. The selection is copied to an array first because removing rows changes
    ''' SelectedCells. The new row is never removed.
    ''' </summary>
    Private Sub BtRemoveItems_Click(sender As Object, e As EventArgs) Handles BtRemoveItems.Click
        Try

            Dim dgv = DgvAdditionalItems
            Dim cells = dgv.SelectedCells.Cast(Of DataGridViewCell).ToArray
            For Each cell As DataGridViewCell In cells
                Dim rowIndex As Integer = cell.RowIndex
                If Not dgv.Rows(rowIndex).IsNewRow Then
                    dgv.Rows.RemoveAt(rowIndex)
                End If
            Next

            ' The remove button hides itself once the list is empty.
            BtRemoveItems.Visible = ExtraFiles?.Items.Count > 0
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Binds the extra-files list to its grid. Setting DataSource to Nothing first forces the
    ''' columns to be rebuilt for the new list. The first column gets the localized header and fills
    ''' the width.
    ''' </summary>
    Private Sub AddSource(source As BindingList(Of Item))
        Dim dgv = DgvAdditionalItems
        Try
            dgv.SuspendLayout()

            dgv.DataSource = Nothing

            dgv.DataSource = source

            If source IsNot Nothing Then
                dgv.Columns(0).HeaderText = Lng.PalettenlaufKonfigurieren(18)
                dgv.Columns(0).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            End If

            ' Enabled when any of the three grids has a row besides the new row.
            BtCreateConfig.Enabled = dgvs.Any(Function(x) x.Rows.Count > 1)
            BtRemoveItems.Visible = source.Count > 0
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        Finally
            dgv.ResumeLayout()
        End Try
    End Sub

    ''' <summary>
    ''' Frames first-column cells whose text contains a space in red. The cell is painted here, and
    ''' e.Handled stops the grid from painting it again over the frame.
    ''' </summary>
    Private Sub Dgv_CellPainting(sender As Object, e As DataGridViewCellPaintingEventArgs)
        Try
            If e.RowIndex > -1 AndAlso
                e.ColumnIndex = 0 Then

                Dim value = e.Value?.ToString
                If Not String.IsNullOrEmpty(value) AndAlso value.Contains(" ") Then
                    ' Hintergrund zeichnen
                    e.Paint(e.CellBounds, DataGridViewPaintParts.Background Or DataGridViewPaintParts.ContentBackground Or
                        DataGridViewPaintParts.ContentForeground Or DataGridViewPaintParts.ErrorIcon Or DataGridViewPaintParts.Focus Or
                        DataGridViewPaintParts.SelectionBackground)
                    ' Roten Rahmen um die Zelle zeichnen
                    Using pen As New Pen(Color.Red, 1)
                        Dim rect As Rectangle = e.CellBounds
                        ' Shrinking by 1 keeps the right and bottom edges of the frame inside the
                        ' cell bounds.
                        rect.Width -= 1
                        rect.Height -= 1
                        e.Graphics.DrawRectangle(pen, rect)
                    End Using
                    ' Signalisiert, dass diese Zelle nicht mehr weiter bearbeitet werden soll
                    e.Handled = True
                End If
            End If
        Catch ex As Exception
            Debugger.Break()
        End Try
    End Sub

#Region "Stammdaten"

    ''' <summary>
    ''' Detaches the drag handler and stops the timer, so no later tick calls Invoke on a form that
    ''' is closing.
    ''' </summary>
    Private Sub FrmPalettenlaufKonfigurieren_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Try
            RemoveHandler DgvAdditionalItems.DragEnter,
                AddressOf Control_DragEnter

            If TimerEnableControls IsNot Nothing Then
                TimerEnableControls.Enabled = False
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)

        End Try
    End Sub

    ''' <summary>
    ''' Closing runs FormClosing and then FormClosed, which shows the main form again.
    ''' </summary>
    Private Sub But_Schliessen_Click(sender As Object, e As EventArgs) Handles but_Schliessen.Click
        Close()
    End Sub

#End Region
#End Region

End Class
