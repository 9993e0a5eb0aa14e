' Drives the program's main window inside the test process by calling its handlers and reading its
' shared state, with each test using its own settings folder. Shown swaps the default main-window
' instance for a ShownMain, reads the settings, runs the start set-up and stops the start timer.
' Done disposes that window and clears the default instance again, so each test pairs the two in a
' Finally. Run and Click reach non-public handlers through reflection, and Answering presses
' buttons on the message boxes an action opens and gathers their texts. Shared flags that a test
' sets are reset in its Finally, since they outlive the window; one test instead starts the
' program as its own mono process.
Imports System.Reflection

''' <summary>
''' The frame of the main window: start arguments, exit, licence, tray icon,
''' language, help and info, tabs, views and title.
''' </summary>
Public Class FrameJobsTests

    ''' <summary>The main window as the start shows it behind the licence check: its Load (the check) never runs.</summary>
    Public Class ShownMain
        Inherits FrmHaupt
        ''' <summary>
        ''' Overriding OnLoad without calling MyBase.OnLoad keeps the form's Load event from being
        ''' raised, so no Load handler runs when the window is shown.
        ''' </summary>
        Protected Overrides Sub OnLoad(e As EventArgs)
        End Sub
    End Class

    Private ReadOnly Folder As String

    ''' <summary>
    ''' xUnit builds a new instance of the class for each test, so each test gets a fresh folder and
    ''' the program's shared APPAdresse points there. The files the tests write and read below
    ''' (CmdsList.set, EinzellaufEinrichtung.ini, QuitOI.dat) lie in this folder, which also gets a
    ''' small Start.jpg before any window is made.
    ''' </summary>
    Public Sub New()
        Folder = NewSettingsFolder()
        APPAdresse = Folder
        Using bmp As New Drawing.Bitmap(40, 30)
            bmp.Save(Folder & "Start.jpg", Drawing.Imaging.ImageFormat.Jpeg)
        End Using
    End Sub

    ''' <summary>Puts a main window that may be shown in place of the program's default instance.</summary>
    Private Shared Function Shown() As FrmHaupt
        MainForm()
        ' Setting the backing field of the My.Forms default instance makes the program's own uses
        ' of the default FrmHaupt reach this ShownMain.
        PCDMIS_OI.My.MyProject.Forms.m_FrmHaupt = New ShownMain()
        Dim main = MainForm()
        mdlSprache.LoadLanguage("English")
        MainKey = "PCDMIS-OI\"
        SubKey = "\Settings\"
        ClosingMessageBoxes(Sub() Mdl_Settings.EinstellungenLesen())
        APPSetting.FolderAlleEinstellungen = APPSetting.FolderAlleUserEinstellungen
        ' Reading Handle creates the window's handle without showing it, before the start set-up
        ' runs on the form.
        Dim h = main.Handle
        ' The start's own set-up after the settings are read (its start timer would show the window).
        ClosingMessageBoxes(Sub() main.StarteinstellungenHauptForm())
        main.TimerStarttimer.Stop()
        Return main
    End Function

    ''' <summary>Ends a shown main window, so the next test gets a new default instance.</summary>
    Private Shared Sub Done(main As FrmHaupt)
        If Not main.IsDisposed Then main.Dispose()
        PCDMIS_OI.My.MyProject.Forms.m_FrmHaupt = Nothing
    End Sub

    ''' <summary>
    ''' Searches from the object's own type up through its base types for the first one that
    ''' declares the method, because a DeclaredOnly lookup does not see methods of a base type; for
    ''' a ShownMain the handlers are found on FrmHaupt. A name that no type declares runs t to
    ''' Nothing and throws NullReferenceException. Two overloads in one type make GetMethod throw
    ''' AmbiguousMatchException, and an exception inside the method comes out wrapped in
    ''' TargetInvocationException.
    ''' </summary>
    Private Shared Function Run(target As Object, name As String, ParamArray args() As Object) As Object
        Dim t = target.GetType()
        Do While t.GetMethod(name, BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.DeclaredOnly) Is Nothing
            t = t.BaseType
        Loop
        Return t.GetMethod(name, BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.DeclaredOnly).Invoke(target, args)
    End Function

    ''' <summary>
    ''' Calls a handler as an event would, with sender and EventArgs.Empty, so the handler must take
    ''' exactly these two parameters.
    ''' </summary>
    Private Shared Sub Click(target As Object, handler As String, Optional sender As Object = Nothing)
        Run(target, handler, sender, EventArgs.Empty)
    End Sub

    ''' <summary>Runs an action, answering each message box it opens with the given button; returns the box texts.</summary>
    Private Shared Function Answering(button As String, action As Action) As List(Of String)
        ' A WinForms Timer ticks through the UI thread's message loop, so it fires while the
        ' action waits in a modal box's own loop. That is how a box opened by the action gets
        ' answered while the action is still blocked. A box that has no button with the given text
        ' is closed instead, and the texts come back in the order the boxes were seen.
        Dim seen As New List(Of String)
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                   If f.GetType().Name = "MessageBoxForm" Then
                                       ' Mono's box draws its text itself: it is read from the box's fields.
                                       seen.Add(f.Text & ": " & String.Join(" ", f.GetType().GetFields(BindingFlags.Instance Or BindingFlags.NonPublic).Where(Function(x) x.FieldType Is GetType(String)).Select(Function(x) x.GetValue(f))))
                                       ' The button text drops "&", the mnemonic mark, so "&Yes"
                                       ' matches "Yes".
                                       Dim answer = f.Controls.OfType(Of Button).FirstOrDefault(Function(b) b.Text.Replace("&", "") = button)
                                       If answer IsNot Nothing Then answer.PerformClick() Else f.Close()
                                   End If
                               Next
                           End Sub
        t.Start()
        Try
            action()
        Finally
            t.Dispose()
        End Try
        Return seen
    End Function

    <Fact>
    Public Sub StartArguments_SetupDialogWritesCmdsList_CommandPutsItsListInPlace_QuitOIClosesAndRestores()
        ' The dialog stores paths in capitals (Windows ignores case), so the list lies in a capital folder.
        Dim listDir = Path.Combine(Path.GetPathRoot(Folder), "OI-ARGS-" & Guid.NewGuid().ToString("N").ToUpper()) & Path.DirectorySeparatorChar
        Directory.CreateDirectory(listDir)
        Dim main = Shown()
        Try
            Dim sin = listDir & "NIGHT.SIN"
            File.WriteAllLines(sin, {"NIGHT.PRG;" & listDir & "NIGHT.PRG;;"})
            File.WriteAllLines(Folder & "EinzellaufEinrichtung.ini", {"SAVED.PRG;" & listDir & "SAVED.PRG;;"})

            Click(main, "StartargumentlisteEinrichtenMenu_Click", main.StartargumentlisteEinrichtenMenu)
            Dim dlg = PCDMIS_OI.My.MyProject.Forms.FrmStartargumentEinrichten
            Assert.True(dlg.Visible)
            Assert.False(main.Visible)
            ' Accepting the row ("night", path) writes one line with the name in capitals,
            ' NIGHT;<listDir>NIGHT.SIN; the dialog is then disposed and the main window shown
            ' again.
            dlg.dgvStartargumentEinrichtung.Rows.Add("night", sin)
            Click(dlg, "But_Uebernehmen_Click", dlg.but_Uebernehmen)
            Assert.Equal({"NIGHT;" & sin}, File.ReadAllLines(Folder & "CmdsList.set"))
            Assert.True(dlg.IsDisposed)
            Assert.True(main.Visible)

            ' The start with the command line "/night|debug"
            Assert.True(main.StartargumentListeEinsetzen("/night|debug"))
            ' Loading the single-run list then shows NIGHT.PRG from NIGHT.SIN. The list set up
            ' before is kept in EinzellaufEinrichtung.copy, whose first ten characters are
            ' "SAVED.PRG;"; Substring throws if that file is shorter.
            SchaltflaecheEinzelllaufLaden()
            Assert.Equal("NIGHT.PRG", main.dgvMessauftragEinzell("Programm_Einzell", 0).Value)
            Assert.True(GestartetMitCommandZeile)
            Assert.Equal("SAVED.PRG;", File.ReadAllText(Folder & "EinzellaufEinrichtung.copy").Substring(0, 10))

            ' QuitOI.dat beside the program closes it; the saved list is put back.
            File.WriteAllText(Folder & "QuitOI.dat", "")
            ' WaitFor allows the close up to 5000 ms; the close also deletes QuitOI.dat and the
            ' copy.
            Assert.True(WaitFor(Function() main.IsDisposed, 5000))
            Assert.False(File.Exists(Folder & "QuitOI.dat"))
            Assert.False(File.Exists(Folder & "EinzellaufEinrichtung.copy"))
            Assert.StartsWith("SAVED.PRG;", File.ReadAllText(Folder & "EinzellaufEinrichtung.ini"))
        Finally
            ' GestartetMitCommandZeile is shared and stays True after the start, so it is reset
            ' for the tests that follow.
            GestartetMitCommandZeile = False
            Done(main)
            Directory.Delete(listDir, True)
        End Try
    End Sub

    <Fact>
    Public Sub DebugAndListArgument_TheRefusedStartWritesItsLog_AndLeavesTheSavedList()
        Dim home = Folder & "home"
        ' "x" of the command line names a list in CmdsList.set; the start ends at the licence check.
        Dim settings = Path.Combine(home, "Operator Interface") & Path.DirectorySeparatorChar
        Directory.CreateDirectory(settings)
        File.WriteAllLines(settings & "NIGHT.SIN", {"NIGHT.PRG;" & settings & "NIGHT.PRG;;"})
        File.WriteAllLines(settings & "CmdsList.set", {"X;" & settings & "NIGHT.SIN"})
        File.WriteAllLines(settings & "EinzellaufEinrichtung.ini", {"SAVED.PRG;" & settings & "SAVED.PRG;;"})
        ' The program runs as a separate mono process with the argument "/debug|x". XDG_DATA_HOME
        ' is set to home, and the assertions below then read the process's log and list from
        ' home/Operator Interface, the folder filled above. A start still running after 60 s is
        ' killed.
        Dim start As New ProcessStartInfo("mono", $"PCDMIS_OI.exe ""/debug|x""") With {.UseShellExecute = False, .WorkingDirectory = AppDomain.CurrentDomain.BaseDirectory}
        start.EnvironmentVariables("XDG_DATA_HOME") = home
        Using p = Process.Start(start)
            If Not p.WaitForExit(60000) Then p.Kill()
        End Using
        ' The log must show the start set-up as done, while the saved list ends unchanged and no
        ' copy remains.
        Dim log = File.ReadAllText(Path.Combine(home, "Operator Interface", "OperatorInterface.log"))
        Assert.Contains("StarteinstellungenHauptForm = done", log)
        Assert.StartsWith("SAVED.PRG;", File.ReadAllText(settings & "EinzellaufEinrichtung.ini"))
        Assert.False(File.Exists(settings & "EinzellaufEinrichtung.copy"))
    End Sub

    <Fact>
    Public Sub ExitMenu_AsksToSaveTheChangedList_SavesListAndSettings()
        Dim main = Shown()
        Try
            main.dgvMessauftragEinzell.RowCount = 2
            main.dgvMessauftragEinzell("Programm_Einzell", 0).Value = "EXIT.PRG"
            main.dgvMessauftragEinzell("Pfad_Einzell", 0).Value = Folder & "EXIT.PRG"
            ' Marking the loaded list as changed makes Beenden_Click ask to save it. Answering Yes
            ' saves the grid row to EinzellaufEinrichtung.ini and the settings to PCDMIS-OI.ini
            ' before the window is disposed.
            GeladeneListeGeaendert = True
            Dim boxes = Answering("Yes", Sub() Click(main, "Beenden_Click", main.BeendenMenu))
            Assert.Contains(boxes, Function(b) b.StartsWith("Save list: "))
            Assert.True(main.IsDisposed)
            Assert.StartsWith("EXIT.PRG;" & Folder & "EXIT.PRG;", File.ReadAllText(Folder & "EinzellaufEinrichtung.ini"))
            Assert.Contains("[AppSettings]", File.ReadAllText(Folder & "PCDMIS-OI.ini"))
        Finally
            ' These change flags and APP_WirdGeschlossen are shared, so they are reset whatever
            ' the exit did.
            GeladeneListeGeaendert = False
            GeladeneListeListeGeaendert = False
            GeladenePalettenlaufProgrammListeGeaendert = False
            APP_WirdGeschlossen = False
            Done(main)
        End Try
    End Sub

    <Fact>
    Public Sub LicenceGate_StartLeavesLicenceInvalid_LicenceMenuShowsTheRefusal()
        Dim main = Shown()
        Try
            ' The licence stays invalid because the Load that holds the check never runs in
            ' ShownMain; the licence menu then opens exactly one box.
            Assert.False(CBool(mdlFunktionenBerechnungen.LicenseValid.Valid))
            Dim boxes = Answering("OK", Sub() Click(main, "LizenzinToolStripMenuItem_Click", main.LizenzinfoMenu))
            Assert.Contains("No valid license", Assert.Single(boxes))
        Finally
            Done(main)
        End Try
    End Sub

    <Fact>
    Public Sub TrayIcon_MenuIsBuiltOnPress_MaximizeShowsTheHiddenWindow()
        Dim main = Shown()
        Try
            ' A right press, raised through OnMouseDown by reflection, builds the tray menu from
            ' Lng.Context(13) and Lng.Context(15), and its first item brings the hidden window
            ' back.
            mdlNotifyIcon.NotifyHandler(main.NotifyIcon1)
            Dim press = Function()
                            Run(main.NotifyIcon1, "OnMouseDown", New MouseEventArgs(MouseButtons.Right, 1, 0, 0, 0))
                            Return main.NotifyIcon1.ContextMenuStrip.Items.Cast(Of ToolStripItem).Select(Function(i) i.Text).ToArray()
                        End Function
            Assert.Equal({Lng.Context(13), Lng.Context(15)}, press())
            main.NotifyIcon1.ContextMenuStrip.Items(0).PerformClick()
            Assert.True(main.Visible)
        Finally
            Done(main)
        End Try
    End Sub

    <Fact>
    Public Sub LanguageMenu_SwitchesTheTexts_MissingLanguageFallsBackToEnglish()
        Dim main = Shown()
        Try
            ' AddMenuItemsHandler wires the language items' handlers, and DateiMenu.Text is set to
            ' x so the assertions can see it rewritten. The German choice ends in English, with
            ' the English item checked.
            Run(main, "AddMenuItemsHandler")
            main.DateiMenu.Text = "x"
            main.MenuDeutsch.PerformClick()
            Assert.Equal("English", Lng.CurLanguage)
            Assert.True(main.MenuEnglisch.Checked)
            Assert.False(main.MenuDeutsch.Checked)
            Assert.Equal(Lng.Menu(1), main.DateiMenu.Text)
            Assert.NotEqual("x", main.DateiMenu.Text)
        Finally
            Done(main)
        End Try
    End Sub

    <Fact>
    Public Sub HelpMenu_ShippedReadmeAndManual_AboutShowsTheInfo()
        Dim main = Shown()
        Dim docs = Path.Combine(Application.StartupPath, ".Docs")
        Try
            ' As the language (TestEnv.MainForm), the documents the build placed beside the tests are put beside the test host.
            Directory.CreateDirectory(docs)
            For Each doc In {"ReadMe.txt", "User Manual.pdf"}
                File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, ".Docs", doc), Path.Combine(docs, doc), True)
            Next
            ' The "%PDF-" start shows that the copied manual is a real PDF file.
            Assert.StartsWith("%PDF-", File.ReadAllText(Path.Combine(docs, "User Manual.pdf")))
            ' The Info menu's MouseDown enables MnuChanges, and the about box then reports the
            ' licence that Shown left invalid.
            Run(main, "InfoMenu_MouseDown", main.InfoMenu, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
            Assert.True(main.MnuChanges.Enabled)
            Run(main, "MnuIdeaCenter_MouseDown", main.MnuIdeaCenter, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
            Dim boxes = Answering("OK", Sub() Click(main, "MnuAbout_Click", main.MnuAbout))
            Assert.Contains("License: not valid", Assert.Single(boxes))
        Finally
            If Directory.Exists(docs) Then Directory.Delete(docs, True)
            Done(main)
        End Try
    End Sub

    <Fact>
    Public Sub TabsAndViews_SetMenusRunTypeAndTitle()
        Dim main = Shown()
        Try
            ' The start's own next step shows the window: its start timer, stopped in Shown, runs on.
            main.TimerStarttimer.Start()
            ' WaitFor allows 5000 ms for the start timer to show the window, set APP_Open and stop
            ' itself.
            Assert.True(WaitFor(Function() main.Visible AndAlso APPSetting.APP_Open AndAlso Not main.TimerStarttimer.Enabled, 5000))
            main.SetBounds(0, 0, 1280, 900)
            ' Selecting the single-run tab first makes the next selection a change, which is when
            ' TabControl raises its selection events. The multiple-run tab then sets Lauftyp and
            ' the menus.
            main.RegisterKarten.SelectedTab = main.EinzelllaufRegister
            main.RegisterKarten.SelectedTab = main.MehrfacheLaufRegister
            Assert.Equal("Mehrfachlauf", APPSetting.Lauftyp)
            Assert.True(main.OeffnenMenu.Available)
            Assert.False(main.ProgrammStartenMenu.Available)
            main.rbt_AnsichtListen.Checked = True
            Assert.True(main.dgvMessauftragListen.Visible)
            Assert.False(main.dgvMessauftragMehrfachlauf.Visible)
            main.rbt_AnsichtListe.Checked = True
            Assert.True(main.dgvMessauftragMehrfachlauf.Visible)

            main.RegisterKarten.SelectedTab = main.PalettenLaufRegister
            Assert.Equal("Palettenlauf", APPSetting.Lauftyp)
            Assert.False(main.OeffnenMenu.Available)
            Assert.True(main.LblPallet.Font.Bold)
            Assert.False(main.LblSingle.Font.Bold)

            ' A click on a tab label goes through mdlTabControl and selects the tab itself, giving
            ' the same Lauftyp, menus and title as a direct selection.
            mdlTabControl.LblTabs_Click(main.LblSingle, EventArgs.Empty)
            Assert.Same(main.EinzelllaufRegister, main.RegisterKarten.SelectedTab)
            Assert.Equal("Einfachlauf", APPSetting.Lauftyp)
            Assert.True(main.ProgrammStartenMenu.Available)
            Assert.StartsWith(NewTitle(""), main.Text)
            main.RegisterKarten.SelectedTab = main.RemotePanelRegister
        Finally
            ' APP_Open is shared, so it is reset for later tests.
            APPSetting.APP_Open = False
            Done(main)
        End Try
    End Sub

End Class
