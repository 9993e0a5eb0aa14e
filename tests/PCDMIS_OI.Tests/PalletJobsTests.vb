' Tests the pallet features of the main window end to end. A routine with its .cfg and .val files
' is written into a fresh settings folder, and the window's private handlers are called through
' Run. Modal dialogs are answered by Answering(Of T) from a timer while the handler blocks. Runs
' are waited for by polling APPSetting.WirdGemessen, and their effect is checked in the per-place
' routine copies saved into the folder. The constructor repeats the program's start sequence for
' each test. ClosingMessageBoxes, wrapped around each action, returns the captions of the message
' boxes so tests can count them.
Imports System.Reflection
Imports System.Threading

''' <summary>Pallet run, multi-pallet, probe check and the variables dialogs, run on the
''' host stand-in with a small part program.</summary>
Public Class PalletJobsTests

    Private ReadOnly Folder As String
    Private ReadOnly Main As FrmHaupt

    ''' <summary>What the start has done behind the licence check: settings read, the window set up, its start
    ''' timer's steps run. The window's Load (the licence check) is taken off, as the routines show the window again.</summary>
    Public Sub New()
        Folder = NewSettingsFolder()
        Main = MainForm()
        RemoveLoadHandler(Main)
        MainKey = "PCDMIS-OI\"
        ' The program directory with a trailing separator, taken from the location of the main
        ' assembly.
        APPAdresse = Path.GetDirectoryName(GetType(FrmHaupt).Assembly.Location) & Path.DirectorySeparatorChar
        ' The folder path is saved before EinstellungenLesen so the settings are read from this
        ' test's folder.
        SaveSetting(MainKey, "\Settings\", "FolderAlleEinstellungen", Folder)
        Mdl_Settings.EinstellungenLesen()
        ' Single-pallet mode is the starting point, and the multi-pallet tests tick it themselves.
        Main.RbMultiPallet.Checked = False
        ' Settings the runs here rest on (the settings store is shared with the other tests): a saved
        ' copy of the routine beside it per place, no local copy, no stop after N routines.
        With APPSetting
            .AktuellerLaufPalette = 1
            .ProgrammkopieAnlegen = True
            .ProgrammkopiePfadGesetzt = False
            .PfadTeil_1 = "" : .PfadTeil_2 = "" : .PfadTeil_3 = "" : .PfadTeil_4 = ""
            .MessungMitLokalerProgrammKopie = False
            .ShutDownCounter = 0
            .KurzberichtAnzeigen = False
            .BestaetigungBeiPPStartManuellOhneBestaetigungPalettenlauf = False
            .BarcodeNichtSplitten = True
            .ProbeValidation = True
        End With
        Main.CreateControl()
        ' Reading Handle forces the window handle when CreateControl did not create one. The start
        ' timer and any call marshalled onto the window need it.
        If Not Main.IsHandleCreated Then Dim handle = Main.Handle
        ' The start's set-up; the start timer it starts shows the window and reads the user.
        ClosingMessageBoxes(Sub()
                                Main.StarteinstellungenHauptForm()
                                ' Waits until the start timer has switched itself off, which means
                                ' its steps have run.
                                WaitFor(Function() Not Main.TimerStarttimer.Enabled)
                            End Sub)
    End Sub

    ''' <summary>Calls a (private) member of the main window as the program does.</summary>
    Private Function Run(name As String, ParamArray args As Object()) As Object
        ' The member is matched by both name and argument count because a name alone can be
        ' overloaded. First throws if no member matches.
        Dim m = GetType(FrmHaupt).GetMethods(BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public) _
                    .First(Function(x) x.Name = name AndAlso x.GetParameters().Length = args.Length)
        Return m.Invoke(Main, args)
    End Function

    ''' <summary>A pallet routine: probe and tip, manual alignment A1, DCC mode, DCC alignment A2, with its .cfg
    ''' (variable SERIAL) and .val (rows of 2 places in X, 50 apart, a serial number each).</summary>
    Private Function PalletRoutine(Optional rows As Integer = 1) As String
        Dim prg = Path.Combine(Folder, "Part.PRG")
        File.WriteAllLines(prg, {"GET_PROBE_DATA/PROBE1", "SET_ACTIVE_TIP/T1A0B0", "MAN_DCC_MODE/,MODE_TYPE=0", "START_ALIGN/A1", "END_ALIGN/",
                                 "MAN_DCC_MODE/,MODE_TYPE=1", "START_ALIGN/A2", "END_ALIGN/", "DIM/D1,10,10.01,0.1,-0.1"})
        File.WriteAllLines(Path.ChangeExtension(prg, ".cfg"), {"[Variablen]", "SERIAL=Serial number"})
        ' For rows = 2 there are 4 clamping places (2 per row times 2 rows) with the keys
        ' Value0_0=S-100 through Value0_3=S-400, using 0-based keys.
        File.WriteAllLines(Path.ChangeExtension(prg, ".val"), {
            "[File settings]", $"Number of clamping places={2 * rows}", "Number of areas=0", "Number of values=1",
            "[Values settings]"}.Concat(Enumerable.Range(0, 2 * rows).Select(Function(i) $"Value0_{i}=S-{i + 1}00")).Concat({
            "[File settings pallet]", "Fixture direction=X", "Row direction=Y", "Fixture direction counter=2",
            $"Row direction counter={rows}", "Offset fixture direction=50", "Offset fixture row direction=0"}))
        ' The probe file pairs tip T1A0B0 with the current time. The probe-check test rewrites it
        ' without a time to get the uncalibrated case.
        File.WriteAllText(Path.Combine(Folder, "PROBE1.prb"), "T1A0B0," & Date.Now.ToString("yyyy-MM-dd HH:mm:ss"))
        Return prg
    End Function

    ''' <summary>Runs action; when the program shows a dialog of type T (modal: a timer ticks inside its
    ''' loop), answer(dialog) is called once on it. Neither the main window nor a window shown before action is it.</summary>
    Private Shared Sub Answering(Of T As Form)(answer As Action(Of T), action As Action)
        Dim done = False
        ' Windows already visible are left out, so a dialog from an earlier step is not answered
        ' again.
        Dim shownBefore = Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Visible).ToList()
        Dim tmr As New Windows.Forms.Timer With {.Interval = 200}
        AddHandler tmr.Tick, Sub()
                                 ' With T as Form, any new visible window matches, and that is how
                                 ' file dialogs are caught.
                                 Dim dlg = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(f) f.Visible AndAlso f IsNot PCDMIS_OI.My.MyProject.Forms.FrmHaupt AndAlso Not shownBefore.Contains(f))
                                 ' The done flag stops a later tick from calling answer again
                                 ' while the click from the first answer is still running.
                                 If dlg Is Nothing OrElse done Then Return
                                 done = True
                                 answer(dlg)
                             End Sub
        tmr.Start()
        Try
            action()
        Finally
            ' Disposing the timer also stops it, in Finally, so a failing action does not leave it
            ' running.
            tmr.Dispose()
        End Try
        ' This is checked after action returns: the dialog must have appeared at least once during
        ' it.
        Assert.True(done, GetType(T).Name & " not shown")
    End Sub

    ''' <summary>The saved copy of the routine run on a pallet place (ProgrammkopieSpeichern names it after the place).</summary>
    Private Function PlaceCopy(place As Integer) As String
        ' The underscore after the number keeps place 1 from matching the copy for place 10.
        ' Single() fails if there is no copy or more than one.
        Return File.ReadAllText(Directory.GetFiles(Folder, $"*FixtureSpace_{place}_*CopyOf_Part.PRG").Single())
    End Function

    ''' <summary>Picks the pallet routine with BtLoadRoutine in its file dialog, starts the pallet run and answers
    ''' the pallet variables dialog; returns the values its first row showed.</summary>
    Private Function RunPallet(prg As String, Optional answer As Action(Of FrmVariablePalettenlaufEinrichten) = Nothing) As String
        Dim shown As String = Nothing
        Dim boxes = ClosingMessageBoxes(Sub()
                                            ' The load button's file dialog is answered with prg,
                                            ' and the selected-routine label must then show that
                                            ' path.
                                            Answering(Of Form)(Sub(dlg) ChooseFile(dlg, prg), Sub() Run("BtLoadRoutine_MouseDown", Main.BtLoadRoutine, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)))
                                            Assert.Equal(prg, Main.lbl_AusgewaehltesProgramm.Text)
                                            Answering(Of FrmVariablePalettenlaufEinrichten)(
                                                Sub(dlg)
                                                    ' Row 0 is read before any edit: its display text,
                                                    ' then one value per place, joined with commas.
                                                    shown = String.Join(",", dlg.dgvVariablePalettenlaufEinrichten.Rows(0).Cells.Cast(Of DataGridViewCell).Select(Function(c) c.Value))
                                                    answer?.Invoke(dlg)
                                                    ' OK closes the dialog and lets the run go on, and
                                                    ' the outer action then waits for up to 30 seconds
                                                    ' for it to finish.
                                                    dlg.BtOk.PerformClick()
                                                End Sub,
                                                Sub()
                                                    Run("But_Palettenprogramm_Start_Click", Main.but_Palettenprogramm_Start, EventArgs.Empty)
                                                    Assert.True(WaitFor(Function() Not APPSetting.WirdGemessen, 30000))
                                                End Sub)
                                        End Sub)
        ' Any message box during the whole load-and-run sequence fails the test.
        Assert.Empty(boxes)
        Return shown
    End Function

    <Fact>
    Public Sub PalletRun_WritesPalletBlockIntoRoutineAndStepsPlaces()
        ' Two rows of two places give four places and four routine copies.
        Dim prg = PalletRoutine(2)
        PCD.App = New PCDLRN.Application()
        Main.Register_2()

        Dim shown = RunPallet(prg)

        Assert.Equal("Serial number,S-100,S-200,S-300,S-400", shown)
        Dim place1 = PlaceCopy(1), place2 = PlaceCopy(2), place3 = PlaceCopy(3)
        Assert.Contains("LABEL_CMD/VORRICHTUNG", place1)
        Assert.Contains("ASSIGN/SERIAL=""S-100""", place1)
        Assert.Contains("ASSIGN/CURRUN=""1""", place1)
        ' VX is the place's X offset: 0 for place 1 and 50 for place 2, because the
        ' fixture-direction offset is 50.
        Assert.Contains("ASSIGN/VX=""0""", place1)
        Assert.Contains("ASSIGN/SERIAL=""S-200""", place2)
        Assert.Contains("ASSIGN/VX=""50""", place2)
        ' The second row is walked back from the right: place 3 is its first place.
        Assert.Contains("ASSIGN/SERIAL=""S-300""", place3)
        Assert.Contains("ASSIGN/VX=""50""", place3)
        Assert.Contains("ASSIGN/CURROWNUMBER=""2""", place3)
        Assert.Contains("ASSIGN/PARTNUMBERINROW=""1""", place3)
        ' Place 4, the last of the four, carries LASTFIXTUREPLACE True.
        Assert.Contains("ASSIGN/LASTFIXTUREPLACE=""True""", PlaceCopy(4))
        ' The block follows the DCC mode; the DCC alignment after it is based on the block's HA.
        Assert.Contains("MODE_TYPE=1" & vbLf & "SET_COMMENT", place1.Replace(vbCrLf, vbLf))
        Assert.Contains("START_ALIGN/A2,REF_ID=HA", place1)
    End Sub

    <Fact>
    Public Sub PalletRun_HitsLearnedByHandSkipsManualAlignmentFromSecondPlace()
        Dim prg = PalletRoutine()
        PCD.App = New PCDLRN.Application()
        Main.Register_2()
        ' This is a global flag, so it is reset in Finally to keep it from reaching later tests.
        LearnHitsManualyOnFirstPlace = True
        Try
            RunPallet(prg)
        Finally
            LearnHitsManualyOnFirstPlace = False
        End Try

        ' The jump past the manual alignment stays off on the first place and is on for the next.
        Assert.Contains("~GOTO_COMMAND", PlaceCopy(1))
        Assert.DoesNotContain("~GOTO_COMMAND", PlaceCopy(2))
        ' The tilde-free check together with the tilde check shows that the jump is present and
        ' active on place 2.
        Assert.Contains("GOTO_COMMAND", PlaceCopy(2))
    End Sub

    <Fact>
    Public Sub PlaceStepping_WalksTheRowsInSerpentineOrder()
        ' A release list of 2 rows by 3 columns, used by the row and column lookup.
        File.WriteAllLines(Path.Combine(Folder, "ForTestReleasedList.ini"), {"[Settings]", "RowCount=2", "ColumnCount=3"})
        Main.Lbl_SpannplatzRichtung.Text = "X"
        Main.Lbl_ReihenRichtung.Text = "Y"
        Main.tbx_SpannplatzRichtungAnzahlDerVersaetze.Text = "3"
        Main.tbx_ReihenRichtungAnzahlDerVersaetze.Text = "2"
        ' The start offsets are X 5 and Y 7, with a step of 10 between places in X and 20 between
        ' rows in Y.
        APPSetting.StartOffsetX = 5 : APPSetting.StartOffsetY = 7
        Main.tbx_SpannplatzRichtungOffset.Text = "10"
        Main.tbx_ReihenRichtungOffset.Text = "20"
        Dim rowCol = GetType(mdlPalettenLauf).GetMethod("MyMeasurePlaceRowCol", BindingFlags.Static Or BindingFlags.NonPublic)
        Dim steps As New List(Of String)
        For place = 1 To 6
            Main.tbx_AktuellerLauf.Text = place.ToString()
            StarteinstellungenPalettenlauf()
            ' MyMeasurePlaceRowCol is private and static, and its result's Row and Col are read
            ' late-bound. dX and dY are the offsets after StarteinstellungenPalettenlauf.
            Dim cell = rowCol.Invoke(Nothing, {place})
            steps.Add($"{dX}/{dY}@{cell.Row},{cell.Col}")
        Next
        ' Bottom row left to right, then the upper row right to left.
        Assert.Equal({"5/7@1,0", "15/7@1,1", "25/7@1,2", "25/27@0,2", "15/27@0,1", "5/27@0,0"}, steps)
    End Sub

    ''' <summary>Answers a file dialog (Mono's CommonDialog form) with fileName.</summary>
    Private Shared Sub ChooseFile(dlg As Form, fileName As String)
        Dim all = dlg.Controls.Cast(Of Control)()
        ' The file-name box is the editable ComboBox of exactly that type. Subclassed boxes and
        ' drop-down-list boxes are skipped.
        all.OfType(Of ComboBox)().First(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown).Text = fileName
        ' The accept button is found by its caption, Save or Open.
        all.OfType(Of Button)().First(Function(b) b.Text = "Save" OrElse b.Text = "Open").PerformClick()
    End Sub

    <Fact>
    Public Sub MultiPallet_AddsTypedAndDroppedPalletsSavesTheSetAndRunsIt()
        Dim prg = PalletRoutine()
        PCD.App = New PCDLRN.Application()
        ' One list line: routine Part.PRG, folder, barcode P1, an empty picture and 0.
        File.WriteAllText(Path.Combine(Folder, "PalettenprogrammeListe.ini"), $"Part.PRG;{Folder};P1;;0")
        PalettenlaufProgrammeListeFormatierung()
        SchaltflaechePalettenprogrammListeLaden()
        Main.RegisterKarten.SelectedTab = Main.PalettenLaufRegister
        Main.Register_2()
        APPSetting.EinstellungenPasswort = "geheim"
        Answering(Of Form)(Sub(dlg)
                               dlg.Controls.OfType(Of TextBox)().Single().Text = "geheim"
                               DirectCast(dlg.AcceptButton, Button).PerformClick()
                           End Sub, Sub() Run("SicherheitMenu_Click", Main.SicherheitMenu, EventArgs.Empty))
        Assert.True(Freigabe)
        APPSetting.UebergebenImPalettenlauf = True
        Dim json = Path.Combine(Folder, "set.json")
        Dim leftClick As New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)
        ' Lists the per-place copies in MultiPallet.TempPath, or none while no run has set that
        ' path.
        Dim copies = Function() If(MultiPallet.TempPath Is Nothing, {}, Directory.GetFiles(MultiPallet.TempPath, "*CopyOf_Part.PRG"))

        Dim boxes = ClosingMessageBoxes(
            Sub()
                Main.RbMultiPallet.Checked = True
                Main.TbStartCode.Text = "P1"
                ' Enter in the start-code box adds the pallet for code P1 as scanned, and the drop
                ' then adds the same routine without a code.
                Run("TbStartCode_KeyDown", Main.TbStartCode, New KeyEventArgs(Keys.Enter))
                Run("DgvDragDrop", Main.DgvMultiPallet, New DragEventArgs(New DataObject(DataFormats.FileDrop, {prg}), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy))
                ' Saving the set goes through a file dialog answered with the JSON path, which is
                ' read back at the end.
                Answering(Of Form)(Sub(dlg) ChooseFile(dlg, json), Sub() Run("PbSaveMultiPallet_MouseDown", Main.PbSaveMultiPallet, leftClick))
                Answering(Of FrmVariablesMultiPallet)(
                    Sub(dlg)
                        ' BtNext_MouseDown is private. The first call accepts pallet 1, then
                        ' pallet 2's first value is set to S-222 and accepted.
                        Dim nextPallet = GetType(FrmVariablesMultiPallet).GetMethod("BtNext_MouseDown", BindingFlags.Instance Or BindingFlags.NonPublic)
                        nextPallet.Invoke(dlg, {dlg.BtNext, leftClick})
                        ' A condition that never holds makes WaitFor simply wait 1000 ms, letting
                        ' the dialog move on to the next pallet.
                        WaitFor(Function() False, 1000)
                        dlg.DgvVariables(1, 0).Value = "S-222"
                        nextPallet.Invoke(dlg, {dlg.BtNext, leftClick})
                    End Sub,
                    Sub()
                        Run("ButStartPalletRun_MouseDown", Main.butStartPalletRun, leftClick)
                        ' Four copies are expected: 2 places on each of the 2 pallets.
                        Assert.True(WaitFor(Function() copies().Length = 4 AndAlso Not APPSetting.WirdGemessen, 30000))
                    End Sub)
            End Sub)

        Assert.Empty(boxes)
        Dim saved = Utils.Mdl_JsonHandling.ReadJsonFile(Of PalletRun.Root)(json).MultiPallet.Pallets
        Assert.Equal({"P1", Nothing}, saved.Select(Function(p) p.ScanCode))
        Assert.Equal({True, False}, saved.Select(Function(p) p.LoadedUsingScanner))
        Dim texts = copies().Select(Function(f) File.ReadAllText(f)).ToList()
        ' Place 2 of each pallet is at 50 in X, so two texts match.
        Assert.Equal(2, texts.Where(Function(t) t.Contains("ASSIGN/VX=""50""")).Count)
        Assert.Contains(texts, Function(t) t.Contains("ASSIGN/SERIAL=""S-100"""))
        Assert.Contains(texts, Function(t) t.Contains("ASSIGN/SERIAL=""S-222"""))
    End Sub

    <Fact>
    Public Sub MultiPallet_StartOffsetPickedInTheGridIsTheOffsetTheRunUses()
        Dim prg = PalletRoutine()
        ' Two defined offsets, O1 and O2, which the grid's combo box lists in this order, so index
        ' 1 is O2.
        Utils.Mdl_JsonHandling.WriteJsonFile(Path.Combine(Folder, "DefinedStartOffsets.json"), New PalletRun.OffsetRoot With {
            .Defined = New PalletRun.Cls_Defined With {.StartOffsets = New ComponentModel.BindingList(Of PalletRun.Cls_StartOffset) From {
                New PalletRun.Cls_StartOffset With {.ID = "O1", .X = 10, .Y = 20, .Z = 30},
                New PalletRun.Cls_StartOffset With {.ID = "O2", .X = 110, .Y = 120, .Z = 130}}}})
        ' A saved set of one pallet with its own start offset (1, 2, 3).
        Dim json = Path.Combine(Folder, "set.json")
        Utils.Mdl_JsonHandling.WriteJsonFile(json, New PalletRun.Root With {.MultiPallet = New PalletRun.Multi With {
            .Name = "Set", .Pallets = New ComponentModel.BindingList(Of PalletRun.Multi.ClsPallets) From {
                New PalletRun.Multi.ClsPallets With {
                    .PalletNumber = 1, .PalletName = "Part", .Routine = prg, .Alignment = "",
                    .StartOffset = New PalletRun.Multi.ClsStartOffset With {.X = 1, .Y = 2, .Z = 3},
                    .Columns = New PalletRun.Multi.ClsGrid With {.Axis = "X", .Count = 2, .Offset = 50},
                    .Rows = New PalletRun.Multi.ClsGrid With {.Axis = "Y", .Count = 1, .Offset = 0},
                    .Place = New ComponentModel.BindingList(Of PalletRun.Multi.ClsPlace),
                    .TempValFile = New PalletRun.Multi.ClsFile With {.Content = File.ReadAllLines(Path.ChangeExtension(prg, ".val"))}}}}})
        ' The value read here is assigned back in Finally.
        Dim flags = APPSetting.MultiplePallet
        APPSetting.MultiplePallet.UseDefinedStartOffset = True
        APPSetting.MultiplePallet.PresetDefinedStartOffset = False
        Try
            ' The start reads the defined start offsets and the multi-pallet flags.
            ClosingMessageBoxes(Sub()
                                    ' The start runs again so that it reads
                                    ' DefinedStartOffsets.json and the flags just set.
                                    Main.StarteinstellungenHauptForm()
                                    WaitFor(Function() Not Main.TimerStarttimer.Enabled)
                                End Sub)
            Main.RegisterKarten.SelectedTab = Main.PalettenLaufRegister
            Main.Register_2()
            Dim grid = Main.DgvMultiPallet
            Dim combo As ComboBox = Nothing
            ' Captures the combo box the grid shows for the edited cell.
            AddHandler grid.EditingControlShowing, Sub(s, e) combo = TryCast(e.Control, ComboBox)

            Dim boxes = ClosingMessageBoxes(
                Sub()
                    Main.RbMultiPallet.Checked = True
                    Answering(Of Form)(Sub(dlg) ChooseFile(dlg, json), Sub() Run("PbLoadMultiPallet_MouseDown", Main.PbLoadMultiPallet, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)))
                    Assert.Equal(1, grid.RowCount)
                    ' The user opens the row's start offset box and picks the second defined offset.
                    grid.CurrentCell = grid(grid.Columns("StartOffset").Index, 0)
                    ' True selects the cell text. BeginEdit returns False when the cell cannot be
                    ' edited.
                    Assert.True(grid.BeginEdit(True))
                    Assert.NotNull(combo)
                    combo.SelectedIndex = 1
                    ' Setting SelectedIndex in code does not raise SelectionChangeCommitted, which
                    ' only a user's pick raises, so the protected raiser is invoked directly.
                    GetType(ComboBox).GetMethod("OnSelectionChangeCommitted", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(combo, {EventArgs.Empty})
                End Sub)

            Assert.Empty(boxes)
            Assert.Equal("O2", MultiPallet.CurPallet.StartOffset.ID)
            ' The picked offset O2 (110, 120, 130) replaces the pallet's own 1, 2, 3 in the run
            ' settings.
            Assert.Equal({110.0, 120.0, 130.0}, {APPSetting.StartOffsetX, APPSetting.StartOffsetY, APPSetting.StartOffsetZ})
        Finally
            APPSetting.MultiplePallet = flags
        End Try
    End Sub

    <Fact>
    Public Sub ProbeCheck_UncalibratedTipStopsThePalletRunBeforeTheRoutineOpens()
        Dim prg = PalletRoutine()
        ' A tip line without a time leaves the tip uncalibrated.
        File.WriteAllText(Path.Combine(Folder, "PROBE1.prb"), "T1A0B0")
        Dim host As New PCDLRN.Application()
        PCD.App = host
        Main.Register_2()

        Dim boxes = ClosingMessageBoxes(Sub()
                                            ' Selecting the routine succeeds; the probe is checked
                                            ' only when the run starts.
                                            Assert.True(Main.ProgrammFuerPaletteAuswahl(prg, False))
                                            Run("But_Palettenprogramm_Start_Click", Main.but_Palettenprogramm_Start, EventArgs.Empty)
                                        End Sub)

        ' One message about the probe appears, no part program is opened, no run is active and no
        ' copy is written.
        Assert.Single(boxes)
        Assert.Equal(0, host.PartPrograms.Count)
        Assert.False(APPSetting.WirdGemessen)
        Assert.False(File.Exists(Path.Combine(Folder, "Part_copy.PRG")))
    End Sub

    <Fact>
    Public Sub BarcodeWithAlwaysStart_RunsTheConfiguredPalletRoutine()
        Dim prg = PalletRoutine()
        ' An other routine, picked by hand before, is the one the pallet page shows.
        Dim other = Path.Combine(Folder, "Other.PRG")
        ' Other.PRG gets the same .PRG, .cfg and .val contents, so only its name differs.
        For Each ext In {".PRG", ".cfg", ".val"}
            File.Copy(Path.ChangeExtension(prg, ext), Path.ChangeExtension(other, ext))
        Next
        PCD.App = New PCDLRN.Application()
        Main.RegisterKarten.SelectedTab = Main.PalettenLaufRegister
        Main.Register_2()
        APPSetting.NachEinscannenImmerEinProgrammStartenPalettenlauf = True
        ' With always-start on, any scanned code runs this configured routine instead of the one
        ' picked by hand.
        APPSetting.StartProgrammNamePalettenlauf = prg

        Dim boxes = ClosingMessageBoxes(Sub()
                                            Answering(Of Form)(Sub(dlg) ChooseFile(dlg, other), Sub() Run("BtLoadRoutine_MouseDown", Main.BtLoadRoutine, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)))
                                            Assert.Equal(other, Main.lbl_AusgewaehltesProgramm.Text)
                                            Answering(Of FrmVariablePalettenlaufEinrichten)(
                                                Sub(dlg) dlg.BtOk.PerformClick(),
                                                Sub()
                                                    ' Setting the text triggers the scan handling, and
                                                    ' the box is cleared once the code has been taken.
                                                    Main.tbxBarkodeStart.Text = "ANY"
                                                    Assert.True(WaitFor(Function() Main.tbxBarkodeStart.Text = ""))
                                                    Assert.True(WaitFor(Function() Not APPSetting.WirdGemessen, 30000))
                                                End Sub)
                                        End Sub)

        Assert.Empty(boxes)
        Assert.Equal(prg, Main.lbl_AusgewaehltesProgramm.Text)
        ' Place 2's copy holds S-200, the second value of the configured routine's .val.
        Assert.Contains("ASSIGN/SERIAL=""S-200""", PlaceCopy(2))
    End Sub

    <Fact>
    Public Sub BarcodeOfAPalletRoutineThatCannotBeSelected_StartsNoRun()
        Dim prg = PalletRoutine()
        ' The list maps barcode B1 to Gone.PRG, which does not exist in Folder.
        File.WriteAllText(Path.Combine(Folder, "PalettenprogrammeListe.ini"), $"Gone.PRG;{Folder};B1;;0")
        PalettenlaufProgrammeListeFormatierung()
        SchaltflaechePalettenprogrammListeLaden()
        Dim host As New PCDLRN.Application()
        PCD.App = host
        Main.RegisterKarten.SelectedTab = Main.PalettenLaufRegister
        Main.Register_2()
        APPSetting.NachEinscannenImmerEinProgrammStartenPalettenlauf = False
        APPSetting.BildBeiBCAnzeigen = False

        ' A routine picked by hand before, then the scan of a row whose routine is gone.
        Dim boxes = ClosingMessageBoxes(Sub()
                                            Answering(Of Form)(Sub(dlg) ChooseFile(dlg, prg), Sub() Run("BtLoadRoutine_MouseDown", Main.BtLoadRoutine, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)))
                                            Main.tbxBarkodeStart.Text = "B1"
                                            Assert.True(WaitFor(Function() Main.tbxBarkodeStart.Text = ""))
                                        End Sub)

        ' Only the selection's routine-not-found message: no pallet run starts to report it again.
        Assert.Single(boxes)
        Assert.False(APPSetting.WirdGemessen)
        Assert.Equal(0, host.PartPrograms.Count)
    End Sub

    <Fact>
    Public Sub SingleLeftClickOnAPalletListRoutine_LoadsItOnce()
        File.WriteAllText(Path.Combine(Folder, "PalettenprogrammeListe.ini"), $"Gone.PRG;{Folder};B1;;0")
        PalettenlaufProgrammeListeFormatierung()
        SchaltflaechePalettenprogrammListeLaden()
        Main.RegisterKarten.SelectedTab = Main.PalettenLaufRegister
        Main.Register_2()
        APPSetting.ProgrammMitDoppelklickStarten = False
        APPSetting.StartMitBarCodeActiv = False
        Dim grid = Main.dgvMessauftragListenPalettenlauf
        ' Column 1, row 0, a single left click.
        Dim click As New DataGridViewCellMouseEventArgs(1, 0, 0, 0, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))

        ' A left click raises mouse-down, then click.
        Dim boxes = ClosingMessageBoxes(Sub()
                                            Run("DgvMessauftragListenPalettenlauf_CellMouseDown", grid, click)
                                            Run("DgvMessauftragListenPalettenlauf_CellMouseClick", grid, click)
                                        End Sub)

        ' The routine is gone: one load, so its not-found message once.
        Assert.Single(boxes)
    End Sub

    <Fact>
    Public Sub FixtureGrid_NewReleaseListBlocksThePlacesTheGridShowsBlocked()
        Dim prg = PalletRoutine()
        Dim releaseList = Path.Combine(Folder, "ForTestReleasedList.ini")
        Main.Register_2()
        Main.RegisterKarten.SelectedTab = Main.PalettenLaufRegister
        ClosingMessageBoxes(Sub() Assert.True(Main.ProgrammFuerPaletteAuswahl(prg, False)))
        ' An already open fixture view is closed by the button first, so the click below opens it
        ' fresh.
        If Main.dgvFictureAssignment.Visible Then Run("ButConfigPallet_Click", Main.butConfigPallet, EventArgs.Empty)
        ' The all places box is unticked and no release list is left when the fixture view opens.
        Main.ChkAllPlaces.Checked = False
        File.Delete(releaseList)

        Run("ButConfigPallet_Click", Main.butConfigPallet, EventArgs.Empty)

        ' Each fixture cell's Tag names its picture, and two places give two cells.
        Dim pictures = Main.dgvFictureAssignment.Rows.Cast(Of DataGridViewRow)().SelectMany(Function(r) r.Cells.Cast(Of DataGridViewCell)()).Select(Function(c) CStr(c.Tag)).ToList()
        Assert.Equal(2, pictures.Count)
        Assert.All(pictures, Sub(t) Assert.StartsWith("BlockedForMeasure", t))
        ' Opening the view writes a new release list with both places marked as not released.
        Assert.Equal({"False", "False"}, {IniRead("ReleaseStatus", "1", "", releaseList), IniRead("ReleaseStatus", "2", "", releaseList)})
    End Sub

    <Fact>
    Public Sub PalletVariablesDialog_EditedValueLandsInValFileAndSavedRoutine()
        Dim prg = PalletRoutine()
        PCD.App = New PCDLRN.Application()
        Main.Register_2()

        ' Column VariablenWerte2 holds place 2's value, so only place 2 changes.
        RunPallet(prg, Sub(dlg) dlg.dgvVariablePalettenlaufEinrichten.Rows(0).Cells("VariablenWerte2").Value = "S-999")

        ' Value0_1 is place 2's key, because the keys count from 0.
        Assert.Contains("Value0_1=S-999", File.ReadAllLines(Path.ChangeExtension(prg, ".val")))
        Assert.Contains("ASSIGN/SERIAL=""S-100""", PlaceCopy(1))
        Assert.Contains("ASSIGN/SERIAL=""S-999""", PlaceCopy(2))
    End Sub

End Class
