' Tests several main-window features by calling their private handlers through reflection: the
' update check against a LocalPage server, the barcode add-on, the updater library, the short
' report, the picture windows, the grid context window and the routine configurator. Most tests
' start from NewSettingsFolder and MainForm. Modal dialogs raised on the UI thread are dismissed
' by Answering or ClosingMessageBoxes. These tests change the global settings, the PCD value and
' the picture group. xUnit builds a new instance for each test and calls Dispose after it, so the
' snapshot taken at construction is put back after every test.
Imports System.Reflection
Imports System.Threading

''' <summary>Update check, the barcode add-on of part 002, part 001 as a library, short report,
''' pictures, grid context window and the routine configurator.</summary>
Public Class MiscJobsTests
    Implements IDisposable

    ' The tests change the program's global settings and host; they are put back for the tests after them.
    Private ReadOnly savedSettings As Einstellung = APPSetting
    Private ReadOnly savedPcd As PCD_ = PCD

    ''' <summary>
    ''' BildGruppe is not saved at construction; it is always reset to empty.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        APPSetting = savedSettings
        PCD = savedPcd
        BildGruppe = ""
    End Sub

    ''' <summary>
    ''' A Type target calls a static member with a null instance, and any other object calls the
    ''' member on its runtime type. GetMethod looks up by name alone, so an overloaded name raises
    ''' AmbiguousMatchException. Exceptions thrown by the member arrive wrapped in
    ''' TargetInvocationException.
    ''' </summary>
    Private Shared Function Run(target As Object, name As String, ParamArray args() As Object) As Object
        Dim t = If(TypeOf target Is Type, DirectCast(target, Type), target.GetType())
        Return t.GetMethod(name, BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic).Invoke(If(TypeOf target Is Type, Nothing, target), args)
    End Function

    ''' <summary>
    ''' Runs the action answering the program's dialogs: a message box gets Yes where it offers it (else it is
    ''' closed), a file dialog gets the next of the file names. Returns the captions of the message boxes.
    ''' </summary>
    Private Shared Function Answering(files As String(), action As Action) As List(Of String)
        Dim queue As New Queue(Of String)(files)
        Dim seen As New List(Of String)
        ' A WinForms timer ticks on the UI thread, and this includes the message loop a modal
        ' dialog runs. That is how it reaches dialogs that are shown while action is still
        ' blocked.
        Dim t As New Windows.Forms.Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               ' The list is copied with ToList because closing a form during the
                               ' loop changes OpenForms.
                               For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                   If Not f.Visible Then Continue For
                                   ' Each caption is recorded before the box is answered, so the
                                   ' returned list keeps the order in which the boxes appeared.
                                   If f.GetType().Name = "MessageBoxForm" Then
                                       seen.Add(f.Text)
                                       ' The "&" mnemonic marker is removed, so a button labelled
                                       ' "&Yes" matches. A box with no Yes button, such as one
                                       ' with only OK, is closed instead.
                                       Dim yes = f.Controls.OfType(Of Button).FirstOrDefault(Function(b) b.Text.Replace("&", "") = "Yes")
                                       If yes IsNot Nothing Then yes.PerformClick() Else f.Close()
                                   ElseIf f.GetType().Name = "DialogForm" AndAlso queue.Count > 0 Then
                                       ' The dialog form's private owner field holds the
                                       ' FileDialog object. Its private file-name box is filled
                                       ' and its open/save button is clicked, as a user would do.
                                       Dim dlg = f.GetType().GetField("owner", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)
                                       Dim field = Function(n As String) GetType(FileDialog).GetField(n, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dlg)
                                       CType(field("fileNameComboBox"), ComboBox).Text = queue.Dequeue()
                                       CType(field("openSaveButton"), Button).PerformClick()
                                   End If
                               Next
                           End Sub
        t.Start()
        Try
            ' The action runs on the UI thread, and the timer fires only while that thread pumps
            ' messages, for example inside a modal ShowDialog.
            action()
        Finally
            ' Stopping the timer in Finally means a failed action does not leave it answering
            ' dialogs during later tests.
            t.Stop()
            t.Dispose()
        End Try
        Return seen
    End Function

    ''' <summary>The single-run grid filled from its list file, one row a line "routine;folder;barcode;picture".</summary>
    Private Shared Function SingleRunGrid(folder As String, ParamArray lines() As String) As DataGridView
        PictureSize.Einzellauf = New BildParameter With {.Breite = 150, .Hoehe = 100}
        mdlEinzelllauf.GridMessauftragEinzellFormatierung()
        ' The list file is written after the grid has been formatted and before the loader reads
        ' it back into the grid rows.
        File.WriteAllLines(Path.Combine(folder, "EinzellaufEinrichtung.ini"), lines)
        mdlEinzelllauf.SchaltflaecheEinzelllaufLaden()
        Return MainForm().dgvMessauftragEinzell
    End Function

    ''' <summary>The start's update check against a page on 127.0.0.1 offering the given setup zip.</summary>
    Private Shared Function CheckUpdate(main As FrmHaupt, setupName As String) As LORROTIX.Updater
        Using page As New LocalPage()
            ' The listing page is served at the folder path with its trailing slash, and its only
            ' link names the setup zip.
            page.Add("PC-DMIS_Operator_Interface/", $"<html><a href=""{setupName}"">{setupName}</a></html>")
            ' Root ends in a slash, and TrimEnd removes it so the updater can add its own path
            ' after the root.
            APPSetting.UpdateRootUrl = page.Root.TrimEnd("/"c)
            ' RunUpdateCheckAsync is private and returns a Task. It is waited for by polling
            ' IsCompleted instead of blocking on Result.
            Dim check = DirectCast(Run(main, "RunUpdateCheckAsync"), Task)
            WaitFor(Function() check.IsCompleted)
            ' A few DoEvents rounds let UI work queued after the task finished (the update row and
            ' the label text) run before the test reads it.
            For i = 1 To 20 : Application.DoEvents() : Thread.Sleep(5) : Next
            ' The result is read from the form's private updater field. Returning inside Using
            ' still disposes the page and closes the listener.
            Return DirectCast(GetType(FrmHaupt).GetField("updater", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(main), LORROTIX.Updater)
        End Using
    End Function

    <Fact>
    Public Sub UpdateCheck_NewerSetupShowsTheUpdateRow_OlderKeepsItHidden_CloseHidesIt()
        NewSettingsFolder()
        Dim main = MainForm()
        ' Reading Handle forces the window handle to exist before the check updates the form.
        Dim handle = main.Handle
        Dim row = main.TlpHome.GetRow(main.TlpUpdate)
        ' The row is hidden first so the older-version assertion starts from height 0. The label's
        ' text is read while it still holds its {0} template.
        Run(main, "ShowHideUpdateRow", False)
        Dim text = main.LbUpdate.Text

        Dim older = CheckUpdate(main, "Setup_0.9.0.0.zip")
        Assert.False(older.UpdateAvailable)
        Assert.Equal(0, main.TlpHome.RowStyles(row).Height)

        Dim newer = CheckUpdate(main, "Setup_9.1.2.3.zip")
        Assert.True(newer.UpdateAvailable)
        Assert.Equal(New Version(9, 1, 2, 3), newer.DownloadVersion)
        Assert.True(main.TlpHome.RowStyles(row).Height > 0)
        Assert.Equal(text.Replace("{0}", "1.2.3"), main.LbUpdate.Text)

        Run(main, "BtClose_MouseDown", main.BtClose, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
        Assert.Equal(0, main.TlpHome.RowStyles(row).Height)
    End Sub

    <Fact>
    Public Sub BarcodeFromFile_RunsTheAddOnsMain_AndReportsAListedMethodItLacks()
        Dim folder = NewSettingsFolder()
        Dim main = MainForm()
        main.RegisterKarten.SelectedTab = main.EinzelllaufRegister
        APPSetting.WirdGemessen = False
        APPSetting.StartBarcodeReadingByHand = True
        APPSetting.BarcodeFileForReading = Path.Combine(folder, "barcode.txt")
        ' The file holds one line ending in CRLF. The text box must receive "P100" without the
        ' line ending, and the file must be deleted.
        File.WriteAllText(APPSetting.BarcodeFileForReading, "P100" & vbCrLf)
        ' Two methods separated by "|" are listed. Main gives the first message box, and the
        ' missing method gives the second.
        APPSetting.UseAddOns.UseAddOnAfterReceivedDataFromBarCodeReader = New Options_ With {.Use = True, .ListOfUsedMethod = "Main|Missing"}

        Dim boxes = ClosingMessageBoxes(Sub() Run(main, "TimerCopyBarcodeFromFile_Tick", Nothing, EventArgs.Empty))
        ' The tick starts this timer, and it is stopped so that no program start follows after the
        ' test.
        main.TimerBCProgrammStart.Stop()

        Assert.False(File.Exists(Path.Combine(folder, "Debug.txt")))
        Assert.Equal(2, boxes.Count)
        Assert.StartsWith("PCDOIAddOn_AfterReceivedDataFromBarCodeReader:", boxes(0))
        Assert.StartsWith("Missing:", boxes(1))
        Assert.Equal("P100", main.tbxBarkodeStart.Text)
        Assert.False(File.Exists(APPSetting.BarcodeFileForReading))
        ' This clears the scanned text the test left in the window.
        main.tbxBarkodeStart.Text = ""
    End Sub

    <Fact>
    Public Sub UpdaterLibrary_ThreePartSetupName_TakesTheVersionOfTheExeInTheZip_NoPageNoUpdate()
        NewSettingsFolder()
        MainForm()
        ' Any file with a version resource works here. This DLL's FileVersion becomes the version
        ' the updater must report for the zip.
        Dim exe = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Newtonsoft.Json.dll")
        Dim zip As New MemoryStream()
        ' The archive type is loaded by its assembly-qualified name and used late-bound (As
        ' Object), so no compile-time reference to System.IO.Compression is needed.
        Dim archiveType = Type.GetType("System.IO.Compression.ZipArchive, System.IO.Compression, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b77a5c561934e089")
        ' ZipArchiveMode value 1 is Create, and True is leaveOpen. Disposing the archive therefore
        ' writes its central directory while the MemoryStream stays usable for ToArray.
        Dim archive As Object = Activator.CreateInstance(archiveType, zip, [Enum].ToObject(archiveType.Assembly.GetType("System.IO.Compression.ZipArchiveMode"), 1), True)
        Using s As Stream = archive.CreateEntry("Setup.exe").Open()
            Dim bytes = File.ReadAllBytes(exe)
            s.Write(bytes, 0, bytes.Length)
        End Using
        ' Dispose must come before zip.ToArray(), or the zip bytes would be incomplete.
        archive.Dispose()

        Using page As New LocalPage()
            ' The link names the three-part version 2.0.0, but the expected version is the one
            ' inside the zip.
            page.Add("PC-DMIS_Operator_Interface/", "<html><a href=""Setup_2.0.0.zip"">Setup</a></html>")
            page.Add("PC-DMIS_Operator_Interface/Setup_2.0.0.zip", zip.ToArray())
            APPSetting.UpdateRootUrl = page.Root.TrimEnd("/"c)
            Dim updater = MdlUpdater.CheckUpdateAsync(Nothing, Nothing, Nothing).Result
            Assert.True(updater.UpdateAvailable)
            Assert.Equal(New Version(FileVersionInfo.GetVersionInfo(exe).FileVersion), updater.DownloadVersion)
            ' DownloadUrl is the root without its slash, then the listing path, then the href.
            Assert.Equal(page.Root & "PC-DMIS_Operator_Interface/Setup_2.0.0.zip", updater.DownloadUrl)
            Dim label As New Label With {.Text = "Version {0}"}
            MdlUpdater.ShowUpdateAvailable(updater, label, Nothing)
            Assert.Equal("Version " & updater.DownloadVersion.ToString().Substring(3), label.Text)
        End Using

        ' Nothing is served at this address, so the check yields no update instead of an
        ' exception.
        APPSetting.UpdateRootUrl = "http://127.0.0.1:9"
        Assert.False(MdlUpdater.CheckUpdateAsync(Nothing, Nothing, Nothing).Result.UpdateAvailable)
    End Sub

    <Fact>
    Public Sub ShortReport_WithoutTheResultConverterLicence_WritesNoReportAndShowsNone()
        Dim folder = NewSettingsFolder()
        Dim main = MainForm()
        APPSetting.FolderForErgebnisKonverterInfos = folder
        APPSetting.KurzberichtAnzeigen = True
        ' Precondition: the test environment has no valid result-converter licence.
        Assert.False(License.EKLizenzGueltig)

        Dim boxes = ClosingMessageBoxes(Sub() Run(main, "AnzeigeVorbereiten"))

        Assert.Empty(boxes)
        ' An empty report file name and no LastRunFile.dat show that nothing was written.
        Assert.Equal("", GetErKoFile())
        Assert.False(File.Exists(Path.Combine(folder, "LastRunFile.dat")))
        Assert.DoesNotContain(Application.OpenForms.Cast(Of Form), Function(f) TypeOf f Is FrmAnzeigeKurzReport AndAlso f.Visible)
    End Sub

    <Fact>
    Public Sub Pictures_BeforeABarcodeStart_PalletPicture_AndTheGroupPictureMenu()
        Dim folder = NewSettingsFolder()
        Dim main = MainForm()
        Dim png = Path.Combine(folder, "part.png")
        ' A blank 40×30 PNG is enough to give the picture boxes an image.
        Using bmp As New Drawing.Bitmap(40, 30)
            bmp.Save(png, Drawing.Imaging.ImageFormat.Png)
        End Using

        ' One row: routine part.prg in folder, barcode P1, and the PNG as its picture.
        Dim grid = SingleRunGrid(folder, $"part.prg;{folder};P1;{png}")
        main.RegisterKarten.SelectedTab = main.EinzelllaufRegister
        APPSetting.StartMitBarCodeActiv = True
        APPSetting.BestaetigungBeiPPStartMitBCOhneBestaetigungEinfachlauf = True
        Bildanzeigen(grid, 0)
        Dim before = PCDMIS_OI.My.MyProject.Forms.FrmBildanzeige
        ' FormIsLoaded is a private flag of the picture window, and polling it waits until its
        ' Load has finished.
        Assert.True(WaitFor(Function() CBool(GetType(FrmBildanzeige).GetField("FormIsLoaded", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(before))))
        Assert.True(before.Visible)
        Assert.NotNull(before.pic_Anzeige.Image)
        Assert.True(before.but_Weiter.Visible And before.but_Abbrechen.Visible)
        ' My.Forms creates a new instance on the next access after its default instance is
        ' disposed, so later steps start from a fresh window.
        before.Dispose()

        ' Assert.Same below checks that the pallet window shows this same Image object and not a
        ' copy.
        main.pic_Teil.Image = GetImageFromFile(png)
        Run(main, "Pic_Teil_Click", main.pic_Teil, EventArgs.Empty)
        Dim pallet = PCDMIS_OI.My.MyProject.Forms.FrmAnzeigeBildPalette
        Assert.True(pallet.Visible)
        Assert.Same(main.pic_Teil.Image, pallet.pic_Anzeige.Image)
        pallet.Dispose()

        ' The handler is given a new item carrying the menu caption Lng.Context(1), and the file
        ' dialog it opens is answered with the PNG, which becomes the group picture.
        Answering({png}, Sub() Run(main, "ImgMenuChoice", New ToolStripMenuItem(Lng.Context(1)), EventArgs.Empty))
        Assert.Equal(png, BildGruppe)
        Assert.NotNull(main.Pic_Gruppe.Image)
        Run(main, "ImgMenuChoice", New ToolStripMenuItem(Lng.Context(3)), EventArgs.Empty)
        Dim group = PCDMIS_OI.My.MyProject.Forms.FrmAnzeigeBildGruppe
        Assert.True(group.Visible)
        Assert.NotNull(group.pic_Anzeige.Image)
        group.Dispose()
        ' Removing the group picture asks once, and Answering answers Yes.
        Dim boxes = Answering({}, Sub() Run(main, "ImgMenuChoice", New ToolStripMenuItem(Lng.Context(2)), EventArgs.Empty))
        Assert.Single(boxes)
        Assert.Equal("", BildGruppe)
        Assert.Null(main.Pic_Gruppe.Image)
    End Sub

    <Fact>
    Public Sub PictureBeforeABarcodeStart_WithADisplayTimeOfZero_ArmsItsCloseTimer()
        Dim folder = NewSettingsFolder()
        Dim main = MainForm()
        Dim grid = SingleRunGrid(folder, $"part.prg;{folder};P1;")
        main.RegisterKarten.SelectedTab = main.EinzelllaufRegister
        APPSetting.StartMitBarCodeActiv = True
        APPSetting.BestaetigungBeiPPStartMitBCOhneBestaetigungEinfachlauf = False
        ' With confirmation off and a display time of 0, the picture window arms its close timer
        ' instead of waiting for a click.
        APPSetting.AnzeigeDauerBarcodeStart = 0
        Assert.Empty(ClosingMessageBoxes(Sub() Bildanzeigen(grid, 0)))
        Dim shown = PCDMIS_OI.My.MyProject.Forms.FrmBildanzeige
        Assert.True(shown.TimerFormSchliessenUndMessungStarten.Enabled)
        ' The timer is stopped before Dispose so it cannot tick after the test.
        shown.TimerFormSchliessenUndMessungStarten.Stop()
        shown.Dispose()
    End Sub

    <Fact>
    Public Sub GridContextWindow_OverARoutineCell_OffersItsEntries_AndRemovesTheRow()
        Dim folder = NewSettingsFolder()
        Dim main = MainForm()
        Dim grid = SingleRunGrid(folder, $"part.prg;{folder};P1;", $"other.prg;{folder};P2;")
        ' The start: settings read (barcode input stored as off), then its set-up of the window.
        MainKey = "PCDMIS-OI\"
        SubKey = "\Settings\"
        ClosingMessageBoxes(Sub() Mdl_Settings.EinstellungenLesen())
        APPSetting.StartMitBarCodeActiv = False
        APPSetting.EinstellungenPasswort = ""
        ClosingMessageBoxes(Sub() main.StarteinstellungenHauptForm())
        ' The start timer is stopped so its later steps do not run during the test.
        main.TimerStarttimer.Stop()

        ' OnCellMouseEnter is the grid's protected method. Raising it over column Programm_Einzell
        ' in row 0 shows the context window.
        Run(grid, "OnCellMouseEnter", New DataGridViewCellEventArgs(grid.Columns("Programm_Einzell").Index, 0))
        Dim context = PCDMIS_OI.My.MyProject.Forms.FrmContext
        Assert.True(context.Visible)
        Run(GetType(mdlContext), "Lbl_MouseClick", context.Lbl1, EventArgs.Empty)
        ' The context menu is a private static field of mdlContext and can only be read through
        ' reflection.
        Dim menu = DirectCast(GetType(mdlContext).GetField("MenuStrip", BindingFlags.Static Or BindingFlags.NonPublic).GetValue(Nothing), ContextMenuStrip)
        Assert.Equal({Lng.Context(4), Lng.Context(5), Lng.Context(6)}, menu.Items.Cast(Of ToolStripItem).Select(Function(i) i.Text))

        ' The third entry, Lng.Context(6), removes the routine row under the cell, so other.prg
        ' moves up to row 0.
        menu.Items(2).PerformClick()
        menu.Close()
        Assert.False(context.Visible)
        Assert.Equal("other.prg", grid.Rows(0).Cells("Programm_Einzell").Value)
        Assert.Equal(2, grid.RowCount)
    End Sub

    <Fact>
    Public Sub Configurator_GetsAndSendsAssignments_CreatesRemovesAndImportsTheCfg()
        Dim folder = NewSettingsFolder()
        Dim main = MainForm()
        main.RegisterKarten.SelectedTab = main.PalettenLaufRegister
        Dim prg = Path.Combine(folder, "Part1.prg")
        ' Two comment lines are followed by two ASSIGN lines: LOT with a quoted text value and
        ' FLAG with a number.
        File.WriteAllLines(prg, {"COMMENT/DOC,Part1", "COMMENT/DOC,header", "ASSIGN/LOT=""A7""", "ASSIGN/FLAG=0"})
        Dim host As New PCDLRN.Application()
        ' The routine is opened offline in the host, and it stays open because of the setting
        ' below. The test then reads its commands after sending.
        host.PartPrograms.Open(prg, "OFFLINE")
        PCD.App = host
        APPSetting.AssignmentParsing = False
        APPSetting.AnzahlDerZeilenDieBeimVarieblenInsProgrammSchreibenDurchsuchtWerdenObExistieren = 10
        ' This keeps the part program open after configuring so its commands can be inspected.
        APPSetting.CloseRoutineWhenConfigDone = False

        Run(main, "KonfigurierenMenu_Click", main.KonfigurierenMenu, EventArgs.Empty)
        ' The configurator is shown without blocking, and Last() takes the newest instance.
        Dim cfg = Application.OpenForms.OfType(Of FrmConfigurator).Last()
        Try
            Run(cfg, "BtGetAssignmentsFromPrg_Click", Nothing, EventArgs.Empty)
            ' The text assignment LOT goes to the variables grid, and the numeric FLAG goes to the
            ' areas grid.
            Assert.Equal("LOT", cfg.grtProgrammVariable.Rows(0).Cells(0).Value)
            Assert.Equal("FLAG", cfg.grtProgrammBereiche.Rows(0).Cells(0).Value)

            ' Inserted at index 1: name SERIAL, an empty value, the display text "Serial no." and
            ' two unticked flags.
            cfg.grtProgrammVariable.Rows.Insert(1, "SERIAL", "", "Serial no.", False, False)
            Run(cfg, "BtSendAssignmentsToPrg_Click", Nothing, EventArgs.Empty)
            ' This collects the left-hand name of every flow-control command in program order. The
            ' Commands collection is indexed from 1 up to Count.
            Dim assigned = Enumerable.Range(1, host.ActivePartProgram.Commands.Count).Select(Function(i) host.ActivePartProgram.Commands.Item(i)).
                Where(Function(c) c.IsFlowControl).Select(Function(c) c.FlowControlCommand.GetLeftSideOfExpression()).ToList()
            ' Sending writes the new SERIAL, CURRUN and CURCOMMENT in front of the existing LOT
            ' and FLAG.
            Assert.Equal({"SERIAL", "CURRUN", "CURCOMMENT", "LOT", "FLAG"}, assigned)

            Dim cfgFile = Path.ChangeExtension(prg, ".cfg")
            Dim boxes = Answering({}, Sub() Run(cfg, "BtCreateConfig_Click", Nothing, EventArgs.Empty))
            Assert.Single(boxes)
            Dim lines = File.ReadAllLines(cfgFile)
            ' A variable with a display text is written as NAME=text, and one without is written
            ' as the bare name. Areas follow under [Bereiche].
            Assert.Equal({"[Variablen]", "LOT", "SERIAL=Serial no.", "[Bereiche]", "FLAG"}, lines.Take(5))

            ' A copy is kept for the import step because removing the configuration deletes the
            ' .cfg.
            File.Copy(cfgFile, Path.Combine(folder, "other.cfg"))
            boxes = Answering({}, Sub() Run(cfg, "BtRemoveConfig_Click", Nothing, EventArgs.Empty))
            ' Removing shows two message boxes: a question, answered Yes, and one more.
            Assert.Equal(2, boxes.Count)
            Assert.False(File.Exists(cfgFile))
            Assert.Equal(1, cfg.grtProgrammVariable.RowCount)

            ' The import's file dialog is answered with the kept copy, which brings back SERIAL
            ' with its display text in row 1.
            Answering({Path.Combine(folder, "other.cfg")}, Sub() Run(cfg, "BtImportConfig_Click", Nothing, EventArgs.Empty))
            Assert.Equal("SERIAL", cfg.grtProgrammVariable.Rows(1).Cells("Variablen").Value)
            Assert.Equal("Serial no.", cfg.grtProgrammVariable.Rows(1).Cells("TextFuerAnzeige").Value)
        Finally
            ' The configurator is disposed and the host's programs are closed even when an
            ' assertion fails, so later tests start with none open.
            cfg.Dispose()
            host.PartPrograms.CloseAll()
        End Try
    End Sub

End Class
