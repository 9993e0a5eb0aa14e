' Runs whole single runs and barcode starts on the main window FrmHaupt against a PCDLRN host with
' small part programs, then checks the status text, assigned variables, the host's open routines
' and the message boxes raised. xUnit builds a new instance for each test, so the constructor
' gives each test a fresh settings folder and a started window. Run and Field reach private
' handlers and fields by reflection, Routine writes part.prg, SingleRunRow loads one list row, and
' StartRun begins the measurement as the program's starts do. Most tests wrap their work in
' ClosingMessageBoxes and poll with WaitFor until APPSetting.WirdGemessen turns False, which ends
' a run.
Imports System.Reflection
Imports System.Threading

''' <summary>Barcode start, execution control, result rating, host process and abort handling, add-on
''' hooks of a run, run on the host stand-in with a small part program.</summary>
Public Class RunJobsTests

    ''' <summary>
    ''' The test's settings folder; part.prg and the single-run list are written here, and its path
    ''' is stored as FolderAlleEinstellungen before the settings are read.
    ''' </summary>
    Private ReadOnly Folder As String
    Private ReadOnly Main As FrmHaupt

    ''' <summary>What the start has done: settings read, the window set up, its start timer's steps run. The
    ''' window's Load (the licence check) is taken off, as routines show the window again.</summary>
    Public Sub New()
        Folder = NewSettingsFolder()
        Main = MainForm()
        RemoveLoadHandler(Main)
        ' Reading Handle creates the window's handle without showing the form.
        Dim handle = Main.Handle
        ' The registry key and the application folder are set before the settings are stored and
        ' read.
        MainKey = "PCDMIS-OI\"
        APPAdresse = Path.GetDirectoryName(GetType(FrmHaupt).Assembly.Location) & Path.DirectorySeparatorChar
        SaveSetting(MainKey, "\Settings\", "FolderAlleEinstellungen", Folder)
        Mdl_Settings.EinstellungenLesen()
        ' The start's set-up; the start timer it starts shows the window and reads the user.
        ClosingMessageBoxes(Sub()
                                Main.StarteinstellungenHauptForm()
                                ' The start timer switches itself off once its steps have run, so
                                ' waiting for that means the start has finished.
                                WaitFor(Function() Not Main.TimerStarttimer.Enabled)
                            End Sub)
    End Sub

    ''' <summary>
    ''' Finds an instance method of FrmHaupt by name, public or private, and invokes it on Main; an
    ''' unknown name gives Nothing and a NullReferenceException, and an exception inside the method
    ''' arrives wrapped in a TargetInvocationException.
    ''' </summary>
    Private Function Run(name As String, ParamArray args() As Object) As Object
        Return GetType(FrmHaupt).GetMethod(name, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic).Invoke(Main, args)
    End Function

    Private Property Field(name As String) As Object
        Get
            ' Only non-public instance fields are found with these flags.
            Return GetType(FrmHaupt).GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(Main)
        End Get
        Set(value As Object)
            GetType(FrmHaupt).GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(Main, value)
        End Set
    End Property

    ''' <summary>The part program file part.prg for the host stand-in.</summary>
    Private Function Routine(ParamArray lines() As String) As String
        Dim prg = Path.Combine(Folder, "part.prg")
        ' Each call overwrites part.prg in the test folder.
        File.WriteAllLines(prg, lines)
        Return prg
    End Function

    ''' <summary>The single-run tab with one row (routine part.prg, barcode) loaded from its list.</summary>
    Private Sub SingleRunRow(barcode As String)
        ' One list line holds the routine name, its folder and the barcode, separated by
        ' semicolons.
        File.WriteAllText(Path.Combine(Folder, "EinzellaufEinrichtung.ini"), $"part.prg;{Folder};{barcode};")
        mdlEinzelllauf.SchaltflaecheEinzelllaufLaden()
        Main.RegisterKarten.SelectedTab = Main.EinzelllaufRegister
        APPSetting.Lauftyp = "Einfachlauf"
    End Sub

    ''' <summary>
    ''' Goes through the commands from 1 to Count, since PCDLRN collections start at 1, and returns
    ''' the right side of the first assignment to name, quotes included: ASSIGN/SERIAL="SN42" gives
    ''' "SN42" in quotes. It returns Nothing when no command assigns name.
    ''' </summary>
    Private Shared Function Assigned(pp As PCDLRN.PartProgram, name As String) As String
        For i = 1 To pp.Commands.Count
            Dim f = pp.Commands.Item(i).FlowControlCommand
            If f IsNot Nothing AndAlso f.GetLeftSideOfExpression() = name Then Return f.GetRightSideOfExpression()
        Next
        Return Nothing
    End Function

    <Fact>
    Public Sub BarcodeFromFile_StartsTheRoutineOfItsRowWithTheSplitValues()
        ' Each variable starts as an empty string, so a filled value can only come from the run.
        Routine("ASSIGN/RUNTYPE=""""", "ASSIGN/PARTNO=""""", "ASSIGN/SERIAL=""""", "DIM/D1,10,10.01,0.05,0.05")
        Dim host As New PCDLRN.Application()
        SingleRunRow("P100")
        APPSetting.BarcodeNichtSplitten = False
        ' "P100-SN42" is split at "-"; PARTNO has number 1 and forms the start code P100, which
        ' matches the row's barcode, and SERIAL gets SN42.
        BarcodeSplitParameter = New Trennmuster With {.MusterType = MusterTypes.NachTrennzeichen, .TrennString = "-", .VariablenAnzahl = 2,
            .VariablenIDs = {"PARTNO", "SERIAL"}, .VariablenNummern = {"1", ""}}
        ' The barcode is written before reading is switched on, and the file is expected to be
        ' gone once it has been read.
        File.WriteAllText(APPSetting.BarcodeFileForReading, "P100-SN42")
        Dim pp As PCDLRN.PartProgram = Nothing
        Dim boxes = ClosingMessageBoxes(Sub()
                                            Run("MenueBarcodeFileReadingActivate_Click", Main.MenueBarcodeFileReadingActivate, EventArgs.Empty)
                                            Main.MenueBarcodeFileReadingActivateDoubleClick()
                                            WaitFor(Function()
                                                        ' Keeps the last routine the host reported, because
                                                        ' the host may drop it from ActivePartProgram after
                                                        ' the run.
                                                        pp = If(host.ActivePartProgram, pp)
                                                        Return pp IsNot Nothing AndAlso Assigned(pp, "SERIAL") = """SN42"""
                                                    End Function)
                                            ' A second wait follows, for the end of the run after
                                            ' SERIAL was assigned.
                                            WaitFor(Function() Not APPSetting.WirdGemessen)
                                        End Sub)
        Assert.Empty(boxes)
        Assert.True(APPSetting.StartMitBarCodeActiv)
        Assert.False(File.Exists(APPSetting.BarcodeFileForReading))
        Assert.Equal("""P100""", Assigned(pp, "PARTNO"))
        Assert.Equal("""EINFACHLAUF""", Assigned(pp, "RUNTYPE"))
        Assert.Equal(MessauftragErgfolgreich, Main.StatusText.Text)
    End Sub

    ''' <summary>The barcode setup dialog of a row, opened by a right click on its barcode cell, given a sample scan.</summary>
    Private Function SetUpBarcode(sample As String) As String
        Dim grid = Main.dgvMessauftragEinzell
        ' A right click on column 5 of row 0, the row's barcode cell, opens the setup dialog.
        Run("Grt_MessauftragEinzell_CellMouseDown", grid, New DataGridViewCellMouseEventArgs(5, 0, 5, 5, New MouseEventArgs(MouseButtons.Right, 1, 5, 5, 0)))
        Dim dlg = PCDMIS_OI.My.MyProject.Forms.FrmBarCodeEinrichten
        Assert.True(dlg.Visible)
        dlg.TbStartCodeInput.Text = sample
        dlg.GetType().GetMethod("OkClicked", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(dlg, Nothing)
        ' After OK the cell holds the start code worked out from the sample.
        Return CStr(grid("Barcode_Einzell", 0).Value)
    End Function

    <Fact>
    Public Sub BarcodeSplitRules_SetupDialogStoresTheStartCodeTheScanLooksUp()
        SingleRunRow("")
        APPSetting.BarcodeNichtSplitten = False
        Dim boxes = ClosingMessageBoxes(
            Sub()
                BarcodeSplitParameter = New Trennmuster With {.MusterType = MusterTypes.NachTrennzeichen, .TrennString = "-", .VariablenAnzahl = 3,
                    .VariablenIDs = {"PARTNO", "SERIAL", "LOT"}, .VariablenNummern = {"2", "1", ""}, .AbschnittsLaenge = {"", "", ""}, .AbschnittStart = {"", "", ""}}
                ' Sections P100, SN42 and L7 get numbers 2, 1 and none; joined by number order
                ' they give SN42 then P100, so the start code is SN42P100.
                Assert.Equal("SN42P100", SetUpBarcode("P100-SN42-L7"))
                Assert.Equal("SN42P100", CStr(Run("StartstringErmitteln", "P100-SN42-L7")))
                ' VariablenWert holds every section in list order, including the unnumbered LOT.
                Assert.Equal({"P100", "SN42", "L7"}, BarcodeSplitParameter.VariablenWert)
                BarcodeSplitParameter = New Trennmuster With {.MusterType = MusterTypes.NachLaenge, .TrennString = "-", .VariablenAnzahl = 3,
                    .VariablenIDs = {"PARTNO", "SERIAL", "LOT"}, .VariablenNummern = {"1", "", "2"}, .AbschnittStart = {"1", "5", "9"}, .AbschnittsLaenge = {"4", "4", "2"}}
                ' By length, positions 1 to 4 give P100, 5 to 8 give SN42 and 9 to 10 give L7;
                ' numbers 1 and 2 join P100 and L7 into P100L7.
                Assert.Equal("P100L7", SetUpBarcode("P100SN42L7"))
                Assert.Equal("P100L7", CStr(Run("StartstringErmitteln", "P100SN42L7")))
                Assert.Equal({"P100", "SN42", "L7"}, BarcodeSplitParameter.VariablenWert)
            End Sub)
        Assert.Empty(boxes)
    End Sub

    <Fact>
    Public Sub BarcodeSplitByLength_NumberedVariableWithoutSectionKeepsTheStartCode()
        Dim boxes = ClosingMessageBoxes(
            Sub()
                BarcodeSplitParameter = New Trennmuster With {.MusterType = MusterTypes.NachLaenge, .TrennString = "-", .VariablenAnzahl = 2,
                    .VariablenIDs = {"PARTNO", "SERIAL"}, .VariablenNummern = {"1", "2"}, .AbschnittStart = {"1", ""}, .AbschnittsLaenge = {"4", ""}}
                ' SERIAL has number 2 but no start or length, so only PARTNO's section P100
                ' (positions 1 to 4) forms the start code, and no message box appears.
                Assert.Equal("P100", CStr(Run("StartstringErmitteln", "P100SN42")))
            End Sub)
        Assert.Empty(boxes)
    End Sub

    ''' <summary>Starts part.prg as a single run from row 0, as the program's starts do, and pumps until the host runs it.</summary>
    Private Function StartRun(host As PCDLRN.Application) As PCDLRN.PartProgram
        SingleRunRow("")
        ProgrammVerzeichnis = Path.Combine(Folder, "part.prg")
        ' The run starts from row 0, set in a private field.
        Field("StartRowSingleType") = 0
        ' WirdGemessen is set before the preparation; the tests' waits take its return to False as
        ' the end of the run.
        APPSetting.WirdGemessen = True
        Main.MessungVorbereiten()
        ' Waits until the host's start event has passed or the run has already ended; the routine
        ' returned may then be Nothing.
        WaitFor(Function() CBool(Field("IsAfterOnStartEvent")) OrElse Not APPSetting.WirdGemessen)
        Return host.ActivePartProgram
    End Function

    <Fact>
    Public Sub ExecutionControl_CommentPromptAndMessageBoxAreMirroredAndAnsweredByContinue()
        ' The SET_COMMENT prompt has two hits, and the COMMENT/OPER line becomes a message box in
        ' the host.
        Routine("SET_COMMENT/,COMMENT_TYPE=3,COMMENT_FIELD[1]=Serial number?,N_HITS=2", "COMMENT/OPER,Clamp the part", "DIM/D1,10,10.01,0.05,0.05")
        Dim host As New PCDLRN.Application()
        ' The window is shown, as the start shows it; the prompt brings it forward.
        Main.Show()
        Dim pp As PCDLRN.PartProgram = Nothing
        Dim boxes = ClosingMessageBoxes(
            Sub()
                pp = StartRun(host)
                Assert.True(WaitFor(Function() Main.tbxMeinKommentar.Visible))
                Assert.True(Main.butContinue.Visible AndAlso Main.butCancel.Visible)
                ' While the prompt waits, Continue and Cancel are shown and Stop is hidden.
                Assert.False(Main.butStop.Visible)
                ' The erase-hit click is expected to bring N_HITS down from 2 to 1, as checked
                ' after the run.
                Run("ButEraseHit_Click", Main.butEraseHit, EventArgs.Empty)
                Main.tbxMeinKommentar.Text = "SN-4711"
                Run("ButContinue_Click", Main.butContinue, EventArgs.Empty)
                ' The host's message box comes next, with OK and Cancel.
                Assert.True(WaitFor(Function() Main.LblPcdMsg.Text = "Clamp the part"))
                Assert.True(Main.butContinue.Visible AndAlso Main.butCancel.Visible)
                Run("ButContinue_Click", Main.butContinue, EventArgs.Empty)
                WaitFor(Function() Not APPSetting.WirdGemessen)
            End Sub)
        Assert.Empty(boxes)
        Assert.Equal("SN-4711", pp.Commands.Item(1).CommentCommand.Input)
        Assert.Equal(1, pp.Commands.Item(1).Item(PCDLRN.ENUM_FIELD_TYPES.N_HITS, 0))
        Assert.False(Main.tbxMeinKommentar.Visible)
        Assert.Equal(MessauftragErgfolgreich, Main.StatusText.Text)
    End Sub

    <Fact>
    Public Sub ResultRating_DimensionAboveTheWarnLimitColoursTheRowCritical()
        ' The second value of D1 lies 0.01 from its first, and that of D2 lies 0.04, each with
        ' 0.05 beside it; D2 is the one expected to cross the warn limit of 50.
        Routine("DIM/D1,10,10.01,0.05,0.05", "DIM/D2,20,20.04,0.05,0.05")
        Dim host As New PCDLRN.Application()
        APPSetting.WarnGrenze = "50"
        Dim boxes = ClosingMessageBoxes(
            Sub()
                StartRun(host)
                WaitFor(Function() Not APPSetting.WirdGemessen)
            End Sub)
        Assert.Empty(boxes)
        Assert.Equal(EnumResult.Critical, APPSetting.Result)
        Assert.Equal(APPSetting.FarbeGemessen_CritEinzel, Main.dgvMessauftragEinzell.Rows(0).DefaultCellStyle.BackColor)
    End Sub

    <Fact>
    Public Sub HostProcess_RestartedAfterTheSetNumberOfRoutinesThenTheRoutineRuns()
        Routine("ASSIGN/RUNTYPE=""""", "DIM/D1,10,10.01,0.05,0.05")
        Dim host As New PCDLRN.Application()
        ' Both counters start at 2, and a restart is expected to leave the start counter at 1; the
        ' wait time of 1 keeps the host start short.
        APPSetting.ShutDownCounter = 2
        APPSetting.PartProgramStartCounter = 2
        APPSetting.WaitTimeOnStartPCDMIS = 1
        Dim boxes = ClosingMessageBoxes(
            Sub()
                StartRun(host)
                ' The version file appears in the settings folder during the host restart.
                Assert.True(WaitFor(Function() File.Exists(Path.Combine(Folder, "LastUsedPCDMISVersion.txt"))))
                ' A 20000 ms limit is given for this wait, as the restart takes longer.
                WaitFor(Function() APPSetting.PartProgramStartCounter = 1 AndAlso Not APPSetting.WirdGemessen, 20000)
            End Sub)
        Assert.Empty(boxes)
        Assert.Equal(1, APPSetting.PartProgramStartCounter)
        ' After the restart the program holds the very host object the test created.
        Assert.Same(host, PCD.App)
        Assert.Equal(MessauftragErgfolgreich, Main.StatusText.Text)
        ' The routine open in the host is closed from the file menu.
        Assert.True(Main.LoadRoutine(Path.Combine(Folder, "part.prg"), False))
        Assert.Equal(1, host.PartPrograms.Count)
        Run("ProgrammSchließenMenu_Click", Main.ProgrammSchließenMenu, EventArgs.Empty)
        Assert.Equal(0, host.PartPrograms.Count)
    End Sub

    <Fact>
    Public Sub AbortHandling_InterruptedRoutineOffersTheAbortOptionsAndAbortEndsTheRun()
        Routine("COMMENT/INPUT,Serial number?", "DIM/D1,10,10.01,0.05,0.05")
        ' A one-line sequence file that names part.prg and its folder; AblaufDateiOeffnen loads it
        ' as the run list.
        File.WriteAllText(Path.Combine(Folder, "seq.QMA"), $"1;part.prg;{Folder};1;;False")
        AblaufDateiOeffnen(Path.Combine(Folder, "seq.QMA"))
        Dim host As New PCDLRN.Application()
        Freigabe = False
        ' All three abort options are switched on, so the abort dialog is expected to show all
        ' three buttons.
        APPSetting.AbortOptionsMulti = New AbortOptions_ With {.Restart = True, .NextMR = True, .Abort = True}
        Dim dlg = PCDMIS_OI.My.MyProject.Forms.FrmBeimPPAbbruch
        Dim boxes = ClosingMessageBoxes(
            Sub()
                Run("But_MessungStarten_Click", Main.but_MessungStarten, EventArgs.Empty)
                Assert.True(WaitFor(Function() Main.tbxMeinKommentar.Visible))
                ' Cancel on the input prompt interrupts the routine and opens the abort dialog.
                Run("ButCancel_Click", Main.butCancel, EventArgs.Empty)
                Assert.True(WaitFor(Function() dlg.Visible))
                Assert.True(dlg.BtRestart.Visible AndAlso dlg.BtNext.Visible AndAlso dlg.BtAbort.Visible)
                dlg.GetType().GetMethod("BtAbort_Click", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(dlg, {dlg.BtAbort, EventArgs.Empty})
                ' Lets pending window messages run, so the abort finishes before the asserts.
                Application.DoEvents()
            End Sub)
        Assert.Empty(boxes)
        Assert.Equal(0, host.PartPrograms.Count)
        Assert.False(dlg.Visible)
        Assert.Equal(MessauftragWurdeUnterbrochen, Main.StatusText.Text)
    End Sub

    <Fact>
    Public Sub AddOnHooks_ASingleRunReachesItsFourPoints_AMissingAddOnIsReported()
        Routine("DIM/D1,10,10.01,0.05,0.05")
        Dim host As New PCDLRN.Application()
        ' The routine is closed at the end, which gives the two closing points and leaves the host
        ' with no routine.
        APPSetting.ProgrammAmEndeSchliessen = True
        ' The same hook object, calling a method named Main, is set for all four points; no add-on
        ' is installed, so each call is reported.
        Dim hook As New Options_ With {.Use = True, .ListOfUsedMethod = "Main"}
        APPSetting.UseAddOns.UseAddOnAfterPartProgramWasOpen = hook
        APPSetting.UseAddOns.UseAddOnBeforeProgramStart = hook
        APPSetting.UseAddOns.UseAddOnBeforeProgramClose = hook
        APPSetting.UseAddOns.UseAddOnIfProgramClosed = hook
        Dim boxes = ClosingMessageBoxes(
            Sub()
                StartRun(host)
                WaitFor(Function() Not APPSetting.WirdGemessen)
            End Sub)
        ' The run's four points (routine opened, before its start, before and after its closing) each report the missing add-on.
        Assert.Equal(4, boxes.Count)
        Assert.All(boxes, Sub(b) Assert.StartsWith(Lng.KommentareFuerMSGBOX(85) & ":", b))
        Assert.Equal(0, host.PartPrograms.Count)
    End Sub

End Class
