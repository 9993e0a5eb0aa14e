' Tests the settings dialog, settings round trips through the registry and the ini file, the log
' files, the password release of a locked list row, and the process watch list. Started builds a
' main window as it stands after a start: it stores the settings folder in the registry, runs
' UserRights, reads the settings and the start set-up, then stops the start timer and hides the
' window. Run calls any method by name on a given object, and Answering fills in and confirms
' plain dialogs from a timer while an action waits on them. The tests join file names straight
' onto NewSettingsFolder's result, so that folder ends with a separator.
Imports System.Reflection

Public Class SettingsJobsTests

    ''' <summary>
    ''' Instance and static, public and private, so Run finds both private handlers and shared
    ''' routines.
    ''' </summary>
    Private Const Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic

    ''' <summary>Calls a (private) handler or routine as the program does.</summary>
    Private Shared Function Run(target As Object, name As String, ParamArray args() As Object) As Object
        ' Looks up the method on the object's runtime type; for a static method the target is
        ' ignored.
        Return target.GetType().GetMethod(name, Flags).Invoke(target, args)
    End Function

    ''' <summary>
    ''' The main window as it stands after a start behind the licence check: the settings folder of
    ''' NewSettingsFolder chosen as the ini store and read, then the start settings. Its Load (the
    ''' licence check) is taken off, as the program shows the window from dialogs and WriteError.
    ''' </summary>
    Private Shared Function Started() As FrmHaupt
        Dim main = MainForm()
        RemoveLoadHandler(main)
        MainKey = "PCDMIS-OI\"
        APPAdresse = Path.GetDirectoryName(GetType(FrmHaupt).Assembly.Location) & Path.DirectorySeparatorChar
        SaveSetting(MainKey, "\Settings\", "APPEinstellungenPfadWaehlbar", "True")
        ' The folder stored here is whatever FolderAlleUserEinstellungen holds at this point, so
        ' each test calls NewSettingsFolder before Started.
        SaveSetting(MainKey, "\Settings\", "FolderAlleEinstellungen", APPSetting.FolderAlleUserEinstellungen)
        ClosingMessageBoxes(Sub()
                                Run(main, "UserRights")
                                EinstellungenLesen()
                                main.StarteinstellungenHauptForm()
                            End Sub)
        ' The start timer's next steps are held back here; the logging test starts it again to
        ' have the user read.
        main.TimerStarttimer.Stop()
        main.Hide()
        Return main
    End Function

    <Fact>
    Public Sub SettingsMenu_OpensTheSettingsDialogAndOkSavesIt()
        Dim folder = NewSettingsFolder()
        ' One start offset, A1, which the settings dialog is expected to show as its first grid
        ' row.
        File.WriteAllText(folder & "DefinedStartOffsets.json", "{""Defined"":{""StartOffsets"":[{""ID"":""A1"",""X"":1.5,""Y"":2,""Z"":0}]}}")
        Dim main = Started()
        ' No password has been set, so Security releases the lock without asking and raises no
        ' message box.
        Assert.Empty(ClosingMessageBoxes(Sub() Run(main, "SicherheitMenu_Click", main.SicherheitMenu, EventArgs.Empty)))
        Assert.True(Freigabe)
        Dim dlg = PCDMIS_OI.My.MyProject.Forms.FrmEinstellungen
        Assert.Empty(ClosingMessageBoxes(Sub() Run(main, "EinstellungenMenu_Click", main.EinstellungenMenu, EventArgs.Empty)))
        Assert.True(dlg.Visible)
        Assert.Equal(6, dlg.tabsEinstellungen.TabPages.Count)
        Assert.True(dlg.RbFile.Checked)
        Assert.StartsWith(folder, dlg.TbEinstellungenpfad.Text)
        Assert.Equal("A1", dlg.DgvStartOffsets.Rows(0).Cells("ID").Value)

        dlg.chk_APPImmerVorne.Checked = True
        dlg.tbxShutDownCounter.Text = "7"
        ' No host connection exists before OK.
        Assert.Null(PCD.App)
        Assert.Empty(ClosingMessageBoxes(Sub() Run(dlg, "But_Uebernehmen_Click", dlg, EventArgs.Empty)))
        Assert.False(dlg.Visible)
        Assert.True(main.Visible)
        ' OK shows the main window again, so it is hidden for what follows.
        main.Hide()
        Assert.Contains("APPImmerVorne=True", File.ReadAllLines(folder & "PCDMIS-OI.ini"))
        Assert.Contains("ShutDownCounter=7", File.ReadAllLines(folder & "PCDMIS-OI.ini"))
    End Sub

    <Fact>
    Public Sub Start_SettingsFolderWithoutSeparator_ReadsTheStartAddOnFromItsIniFile()
        ' A first start: no settings folder stored yet, and the folder as the engine gives it, without
        ' a trailing separator; its ini file switches on the add-on at the program's start.
        Dim folder = NewSettingsFolder()
        File.WriteAllLines(folder & "PCDMIS-OI.ini", {"[AppSettings]", "UseAddOns.UseAddOnStartOfOperatorInterface=True", "UseAddOnStartOfOperatorInterface.ListOfUsedMethod=Main"})
        ' The trailing separator is removed, so the program has to add it before it appends the
        ' ini file name.
        APPSetting.FolderAlleUserEinstellungen = folder.TrimEnd(Path.DirectorySeparatorChar)
        Dim main = MainForm()
        MainKey = "PCDMIS-OI\"
        SaveSetting(MainKey, "\Settings\", "APPEinstellungenPfadWaehlbar", "True")
        SaveSetting(MainKey, "\Settings\", "FolderAlleEinstellungen", "")

        Dim boxes = ClosingMessageBoxes(Sub() Run(main, "UserRights"))

        ' The start add-on is called, and as it is not installed here, reported missing.
        Assert.Single(boxes)
        Assert.StartsWith(Lng.KommentareFuerMSGBOX(85) & ":", boxes(0))
    End Sub

    <Fact>
    Public Sub SettingsRoundTrip_Registry()
        NewSettingsFolder()
        Started()
        ' Path choice is switched off, so the values written next go to the registry.
        APPSetting.APPEinstellungenPfadWaehlbar = False
        APPSetting.APPImmerVorne = True
        APPSetting.FarbeNichtMessen = Drawing.Color.FromArgb(255, 1, 2, 3)
        ClosingMessageBoxes(Sub() EinstellungenSchreiben())
        APPSetting.APPImmerVorne = False
        APPSetting.FarbeNichtMessen = Drawing.Color.White
        APPSetting.APPEinstellungenPfadWaehlbar = True

        Assert.Empty(ClosingMessageBoxes(Sub() EinstellungenLesen()))

        Assert.False(APPSetting.APPEinstellungenPfadWaehlbar)
        Assert.True(APPSetting.APPImmerVorne)
        ' Colours are compared by ToArgb, because Color equality also compares how a colour was
        ' made, not only its channels.
        Assert.Equal(Drawing.Color.FromArgb(255, 1, 2, 3).ToArgb, APPSetting.FarbeNichtMessen.ToArgb)
        ' The registry outlives the test, so path choice is set back to True for the tests that
        ' follow.
        SaveSetting(MainKey, "\Settings\", "APPEinstellungenPfadWaehlbar", "True")
    End Sub

    <Fact>
    Public Sub SettingsRoundTrip_IniFile()
        Dim folder = NewSettingsFolder()
        ' Started stores path choice as True, so these settings are written to PCDMIS-OI.ini in
        ' the test folder.
        Started()
        APPSetting.PCDMIS_AutoStart = True
        APPSetting.FarbeNichtMessen = Drawing.Color.FromArgb(255, 4, 5, 6)
        ClosingMessageBoxes(Sub() EinstellungenSchreiben())
        APPSetting.PCDMIS_AutoStart = False
        APPSetting.FarbeNichtMessen = Drawing.Color.White

        Assert.Empty(ClosingMessageBoxes(Sub() EinstellungenLesen()))

        Assert.True(File.Exists(folder & "PCDMIS-OI.ini"))
        Assert.True(APPSetting.PCDMIS_AutoStart)
        Assert.Equal(Drawing.Color.FromArgb(255, 4, 5, 6).ToArgb, APPSetting.FarbeNichtMessen.ToArgb)
    End Sub

    <Fact>
    Public Sub Logging_WritesDebugTxtOperatorInterfaceLogAndPPLog()
        Dim folder = NewSettingsFolder()
        Dim main = Started()
        DebugMode = True
        WriteLogFile("log line")
        DebugMode = False
        ' The log line carries the calling method's name after "PRC:", here the test's own name.
        Assert.Contains("PRC: Logging_WritesDebugTxtOperatorInterfaceLogAndPPLog; log line", File.ReadAllText(LogFileName))

        ' WriteError shows the main window and a message box, hence the single box and the Hide.
        Dim boxes = ClosingMessageBoxes(Sub() WriteError("error text", True, False))
        main.Hide()
        Assert.Single(boxes)
        Assert.Contains("error text", File.ReadAllText(folder & "Debug.txt"))

        APPSetting.LogDateiSchreiben = True
        StartArt = "Manual-Singles"
        ' The start's own next step reads the user: its start timer, stopped in Started, runs on.
        main.TimerStarttimer.Start()
        WaitFor(Function() Not main.TimerStarttimer.Enabled)
        Run(main, "LogProgrammSchreiben", "C:\Parts\Logging.PRG")
        ' The line holds StartArt, four spaces, the user read by the start timer, spaces, the
        ' routine path and an opening parenthesis.
        Assert.Matches("Manual-Singles    " & Environment.UserName & " +C:\\Parts\\Logging.PRG \(", File.ReadAllText(folder & "PP.log"))
    End Sub

    ''' <summary>Answers each plain dialog (the password prompt) with the given entries and OK.</summary>
    Private Shared Function Answering(action As Action, ParamArray entries() As String) As List(Of String)
        ' A Windows Forms timer ticks on the UI thread, so it still fires while a modal dialog
        ' pumps messages.
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                   ' Only windows of the exact type Form with an accept button are
                                   ' answered, so the program's own dialog classes are left alone.
                                   If f.GetType() Is GetType(Form) AndAlso f.AcceptButton IsNot Nothing Then
                                       Dim boxes = f.Controls.OfType(Of TextBox).ToList()
                                       ' Text boxes are filled in control order; fewer entries
                                       ' than boxes raises an index error.
                                       For i = 0 To boxes.Count - 1 : boxes(i).Text = entries(i) : Next
                                       DirectCast(f.AcceptButton, Button).PerformClick()
                                   End If
                               Next
                           End Sub
        t.Start()
        Try
            Return ClosingMessageBoxes(action)
        Finally
            t.Dispose()
        End Try
    End Function

    <Fact>
    Public Sub SecurityPassword_ReleasesTheLockOfAListRow()
        Dim folder = NewSettingsFolder()
        ' A single list row for routine Locked, which the tests lock and release.
        File.WriteAllText(folder & "EinzellaufEinrichtung.ini", "Locked;C:\Parts\Locked.PRG;;;0" & vbCrLf)
        Dim main = Started()
        APPSetting.EinstellungenPasswort = "geheim"
        Freigabe = False
        main.RegisterKarten.SelectedTab = main.EinzelllaufRegister
        main.dgvMessauftragEinzell.CurrentCell = main.dgvMessauftragEinzell.Rows(0).Cells("Programm_Einzell")
        Dim row = main.dgvMessauftragEinzell.Rows(0)
        Dim lockRow = Sub() Run(main, "ProgrammSperrenEndsperrenMenu_Click", main.ProgrammSperrenEndsperrenMenu, EventArgs.Empty)

        ' A wrong password gives one message box, and the lock menu then changes nothing: the lock
        ' stays in place and the row keeps its colour.
        Assert.Single(Answering(Sub() Run(main, "SicherheitMenu_Click", main.SicherheitMenu, EventArgs.Empty), "falsch"))
        lockRow()
        Assert.False(Freigabe)
        Assert.NotEqual(APPSetting.FarbeGesperrt, row.DefaultCellStyle.ForeColor)

        Assert.Empty(Answering(Sub() Run(main, "SicherheitMenu_Click", main.SicherheitMenu, EventArgs.Empty), "geheim"))
        ' Once released, the lock menu locks the row, colours it FarbeGesperrt and marks the
        ' loaded list as changed; a second click frees it again.
        lockRow()
        Assert.True(Freigabe)
        Assert.Equal(APPSetting.FarbeGesperrt, row.DefaultCellStyle.ForeColor)
        Assert.True(GeladeneListeGeaendert)
        lockRow()
        Assert.Equal(APPSetting.FarbeFrei, row.DefaultCellStyle.ForeColor)

        ' Released, Security takes a new password twice (two empty entries remove it) and locks again.
        Assert.Empty(Answering(Sub() Run(main, "SicherheitMenu_Click", main.SicherheitMenu, EventArgs.Empty), "", ""))
        Assert.False(Freigabe)
        Assert.Equal("", APPSetting.EinstellungenPasswort)
    End Sub

    <Fact>
    Public Sub ProcessWatchList_ShowsARunningListedProcess_ClosesWhenItIsDeletedFromTheList()
        Dim folder = NewSettingsFolder()
        File.WriteAllText(folder & "ProcessList.prl", "PCDQDAS" & vbCrLf)
        Dim main = Started()
        ' The watched process is the one the program runs in.
        Dim own = Process.GetCurrentProcess().ProcessName
        Dim setup = PCDMIS_OI.My.MyProject.Forms.FrmListeDerProzesseEinrichten
        Assert.Empty(ClosingMessageBoxes(Sub()
                                             setup.Show()
                                             With setup.grt_ProzesslisteEinrichtung
                                                 ' With the grid's new row last, rows are PCDQDAS and
                                                 ' the new row; adding one and writing into row
                                                 ' RowCount - 2 (index 1) fills the row just added.
                                                 .RowCount += 1
                                                 .Rows(.RowCount - 2).Cells("Liste").Value = own
                                             End With
                                             Run(setup, "OK_Button_Click", setup, EventArgs.Empty)
                                         End Sub))
        PCDMIS_OI.My.MyProject.Forms.FrmEinstellungen.Close()
        Assert.Equal({"PCDQDAS", own}, File.ReadAllLines(folder & "ProcessList.prl"))

        File.WriteAllText(folder & "Watch.PRG", "DIM/D1,1,1,0.1,0.1" & vbCrLf)
        ' The end-of-run tick is given an open routine in PCD.Part.
        PCD.Part = New PCDLRN.Application().PartPrograms.Open(folder & "Watch.PRG", "CMM1")
        Dim shown = PCDMIS_OI.My.MyProject.Forms.FrmAnzeigeDerProzesse
        Assert.Empty(ClosingMessageBoxes(Sub() Run(main, "TimerProgrammEndeEinfachlauf_Tick", main.TimerProgrammEndeEinfachlauf, EventArgs.Empty)))
        Assert.True(shown.Visible)
        ' The test process's own name, listed in the watch list, is shown with ".exe", and the end
        ' timer keeps running while it runs.
        Assert.Equal({own & ".exe"}, shown.lbxProzesse.Items.Cast(Of String))
        Assert.True(main.TimerProgrammEndeEinfachlauf.Enabled)

        ' Deleted from the list in the setup dialog, no listed process runs any more.
        setup = PCDMIS_OI.My.MyProject.Forms.FrmListeDerProzesseEinrichten
        Assert.Empty(ClosingMessageBoxes(Sub()
                                             setup.Show()
                                             ' Row 1 holds the test process's name, and Delete
                                             ' removes the selected row.
                                             setup.grt_ProzesslisteEinrichtung.Rows(1).Cells("Liste").Selected = True
                                             Run(setup, "Grt_ProzesslisteEinrichtung_KeyDown", setup.grt_ProzesslisteEinrichtung, New KeyEventArgs(Keys.Delete))
                                             Run(setup, "OK_Button_Click", setup, EventArgs.Empty)
                                         End Sub))
        PCDMIS_OI.My.MyProject.Forms.FrmEinstellungen.Close()
        Assert.Equal({"PCDQDAS"}, File.ReadAllLines(folder & "ProcessList.prl"))
        Assert.Empty(ClosingMessageBoxes(Sub() Run(main, "TimerProgrammEndeEinfachlauf_Tick", main.TimerProgrammEndeEinfachlauf, EventArgs.Empty)))
        main.TimerProzesseGeschlossenEinfachlauf.Stop()
        ' With no listed process running, the tick closes the process window and stops the end
        ' timer.
        Assert.False(shown.Visible)
        Assert.False(main.TimerProgrammEndeEinfachlauf.Enabled)
    End Sub
End Class
