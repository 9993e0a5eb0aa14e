' The main window's list jobs are driven end to end by invoking its private event handlers through
' reflection, on a window and a settings folder that the constructor builds afresh for each test.
' File and folder dialogs are answered by a timer that reaches into the dialog's non-public
' fields, types the queued name and presses the button. ClosingMessageBoxes closes message boxes
' and returns them, so the tests can assert that none appeared. Results are checked in grid cells,
' in the list files written to the folder, in the status text and in the log. The constructor's
' order matters: settings must be read and the grids formatted before any handler is called.
Imports System.Drawing
Imports System.Reflection

''' <summary>
''' The list jobs: single-run list, single run, multiple-run queue and run, list of lists, local
''' copy of the routine. File dialogs are answered as an operator would, by typing the name.
''' </summary>
Public Class ListJobsTests

    ''' <summary>
    ''' Comes from NewSettingsFolder. File names are appended to it directly, as in Folder &amp;
    ''' "Start.jpg", and Dir is derived from it by trimming a trailing "/".
    ''' </summary>
    Private ReadOnly Folder As String
    ''' <summary>The settings folder as the program writes folders: ending with a backslash.</summary>
    Private ReadOnly Dir As String
    ''' <summary>
    ''' The window under test. CallPrivate invokes its handlers, and the constructor shows it after
    ''' removing its Load handler.
    ''' </summary>
    Private ReadOnly F As FrmHaupt

    Public Sub New()
        Folder = NewSettingsFolder()
        Dir = Folder.TrimEnd("/"c) & "\"
        ' The program's address and, below, its settings folder are both set to Folder. The tests
        ' read the files the program writes, such as the list ini files and PP.log, from there.
        APPAdresse = Folder
        Using bmp As New Bitmap(40, 30)
            ' A blank 40×30 JPEG that the tests copy to give rows a readable picture file.
            bmp.Save(Folder & "Start.jpg", Imaging.ImageFormat.Jpeg)
        End Using
        F = MainForm()
        ' Routines of these jobs show the window again; its Load (the start with the licence check)
        ' is not run by that: the tests begin behind it.
        RemoveLoadHandler(F)
        ' The window is shown, as the start shows it: the host's events reach it through Invoke.
        F.Show()
        ' What the start does before: settings read, multi-pallet state, grids named.
        MainKey = "PCDMIS-OI\"
        ' SaveSetting writes these two registry values before EinstellungenLesen reads them: they
        ' make the settings path choosable and point it at Folder.
        SaveSetting(MainKey, "\Settings\", "APPEinstellungenPfadWaehlbar", "True")
        SaveSetting(MainKey, "\Settings\", "FolderAlleEinstellungen", Folder)
        Mdl_Settings.EinstellungenLesen()
        ' No measurement runs and no routine is open.
        APPSetting.WirdGemessen = False
        MessauftragLaeuft = False
        PP_Geöffnet = False
        MultiPallet = PalletRun.Mdl_MultiPalletHelper.ResetMultipallet()
        ' The three grids get their column layouts here. Later code addresses cells by column
        ' name, such as "Programm_Einzell", which needs these columns.
        GridMessauftragEinzellFormatierung()
        GridMessauftragListeFormatierung()
        GridMessauftragFormatierung()
        ' The start's set-up; the start timer it starts shows the window and reads the user.
        ClosingMessageBoxes(Sub()
                                ' ClosingMessageBoxes closes any box the set-up raises. The wait
                                ' of up to 5 seconds lets the start timer finish and switch itself
                                ' off before a test touches the window.
                                F.StarteinstellungenHauptForm()
                                WaitFor(Function() Not F.TimerStarttimer.Enabled, 5000)
                            End Sub)
    End Sub

    ''' <summary>A tiny part program for the host stand-in.</summary>
    Private Function PartProgram(name As String) As String
        ' The returned full path is what the file dialogs receive, and what a queue row's folder
        ' plus name must equal.
        Dim file = Path.Combine(Folder, name)
        IO.File.WriteAllLines(file, {"ASSIGN/V1=1", "DIM/D1,10,10.01,0.1,0.1"})
        Return file
    End Function

    ''' <summary>
    ''' Runs action, answering the file and folder dialogs it opens with the given names in turn
    ''' (Cancel once they are used up), the program's own modal dialogs with answer, and closing
    ''' message boxes; returns the message boxes closed.
    ''' </summary>
    Private Shared Function ChoosingFiles(names As String(), action As Action, Optional answer As Action(Of Form) = Nothing) As List(Of String)
        ' Names are dequeued in the order the dialogs open. Once the queue is empty, further
        ' dialogs are cancelled, which is how a dialog that reopens after each choice is ended.
        Dim queue As New Queue(Of String)(names)
        ' The timer ticks every 150 ms while a dialog stays open, so handled forms are remembered
        ' in order to answer each one once.
        Dim answered As New HashSet(Of Form)
        ' Type.GetField with NonPublic does not return private fields of base classes. The field
        ' is therefore looked up on the dialog's own type first and on FileDialog second, where
        ' open and save dialogs keep theirs.
        Dim field = Function(dlg As Object, n As String) If(dlg.GetType().GetField(n, BindingFlags.NonPublic Or BindingFlags.Instance), GetType(FileDialog).GetField(n, BindingFlags.NonPublic Or BindingFlags.Instance))
        ' A Windows Forms timer ticks on the UI thread and keeps ticking while the action sits in
        ' a modal dialog's message loop, so it can answer the dialog the action is blocked on.
        Dim t As New Timer With {.Interval = 150}
        AddHandler t.Tick, Sub()
                               ' OpenForms is copied with ToList because clicking a button closes
                               ' forms and changes the collection during the loop.
                               For Each form As Form In Application.OpenForms.Cast(Of Form).ToList()
                                   If Not form.Visible OrElse answered.Contains(form) Then Continue For
                                   ' A visible form whose type is named DialogForm is taken as the
                                   ' window of a file or folder dialog; its private owner field
                                   ' holds the dialog object.
                                   If form.GetType().Name = "DialogForm" Then
                                       answered.Add(form)
                                       Dim dlg = form.GetType().GetField("owner", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(form)
                                       Dim button = "cancelButton"
                                       ' A folder dialog gets the path in its selectedPath field
                                       ' and is confirmed with OK. A file dialog gets the name
                                       ' typed into its file name box and is confirmed with its
                                       ' open or save button.
                                       If queue.Count > 0 AndAlso TypeOf dlg Is FolderBrowserDialog Then
                                           field(dlg, "selectedPath").SetValue(dlg, queue.Dequeue())
                                           button = "okButton"
                                       ElseIf queue.Count > 0 Then
                                           CType(field(dlg, "fileNameComboBox").GetValue(dlg), ComboBox).Text = queue.Dequeue()
                                           button = "openSaveButton"
                                       End If
                                       CType(field(dlg, button).GetValue(dlg), Button).PerformClick()
                                   ElseIf answer IsNot Nothing AndAlso form.Modal Then
                                       answered.Add(form)
                                       form.BeginInvoke(Sub() answer(form))
                                   End If
                               Next
                           End Sub
        t.Start()
        Try
            Return ClosingMessageBoxes(action)
        Finally
            ' Stopping and disposing the timer in Finally, even when the action fails, keeps it
            ' from answering the dialogs of later tests.
            t.Stop()
            t.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' GetMethod finds an instance method of any visibility on FrmHaupt by name and invokes it on
    ''' F. Exceptions thrown by the handler arrive wrapped in TargetInvocationException.
    ''' </summary>
    Private Sub CallPrivate(name As String, ParamArray args As Object())
        GetType(FrmHaupt).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.Public).Invoke(F, args)
    End Sub

    ''' <summary>
    ''' Builds the event data for one click of the given button on cell (col, row), at offset (5, 5)
    ''' inside the cell. For example, Click(MouseButtons.Right, 2, 0) is a right click on column 2
    ''' of row 0.
    ''' </summary>
    Private Shared Function Click(button As MouseButtons, col As Integer, row As Integer) As DataGridViewCellMouseEventArgs
        Return New DataGridViewCellMouseEventArgs(col, row, 5, 5, New MouseEventArgs(button, 1, 5, 5, 0))
    End Function

    <Fact>
    Public Sub EditSingleRunList_RoutinePictureBarcode_SaveAsNewLoadImportSave()
        Dim prg = PartProgram("Part1.PRG")
        Dim pic = Folder & "Part1.jpg"
        IO.File.Copy(Folder & "Start.jpg", pic)
        Dim grid = F.dgvMessauftragEinzell
        F.RegisterKarten.SelectedTab = F.EinzelllaufRegister
        ' The settings password is cleared before the right-click edits of the row.
        APPSetting.EinstellungenPasswort = ""
        grid.RowCount = 1

        ' Right clicks on the program, picture and barcode cells set the row up.
        Dim boxes = ChoosingFiles({prg, pic}, Sub()
                                                    CallPrivate("Grt_MessauftragEinzell_CellMouseDown", grid, Click(MouseButtons.Right, 2, 0))
                                                    CallPrivate("Grt_MessauftragEinzell_CellMouseDown", grid, Click(MouseButtons.Right, 1, 0))
                                                    CallPrivate("Grt_MessauftragEinzell_CellMouseDown", grid, Click(MouseButtons.Right, 5, 0))
                                                    Dim bc = PCDMIS_OI.My.MyProject.Forms.FrmBarCodeEinrichten
                                                    WaitFor(Function() bc.Visible, 5000)
                                                    bc.TbStartCodeInput.Text = "4711"
                                                    bc.BtOk.PerformClick()
                                                End Sub)
        Assert.Empty(boxes)
        ' Expected cells: the routine name, its folder in Dir form, the typed barcode and the
        ' picture path.
        Dim row = {"Part1.PRG", Dir, "4711", pic}
        Assert.Equal(row, {grid("Programm_Einzell", 0).Value, grid("Pfad_Einzell", 0).Value, grid("Barcode_Einzell", 0).Value, grid("BildPfad_Einzell", 0).Value})

        ' Save as a .SIN list, new list, load the .SIN, import a program list, save.
        Dim sin = Folder & "Single.SIN", import = Folder & "import.txt"
        ' The import file starts with a header line, followed by lines of the form
        ' "folder\routine,picture".
        IO.File.WriteAllLines(import, {"header", Dir & "Part2.PRG," & pic})
        boxes = ChoosingFiles({sin}, Sub() CallPrivate("ListeSpeichern_Click", Nothing, EventArgs.Empty))
        ' The .SIN line holds the four cells joined by ";" with ";0" appended.
        Assert.Equal({String.Join(";", row) & ";0"}, IO.File.ReadAllLines(sin))
        CallPrivate("NeuToolStripMenuItem_Click", Nothing, EventArgs.Empty)
        Assert.Equal(1, grid.RowCount)
        ' One list of names serves two dialogs: the load dialog gets the .SIN file and the import
        ' dialog gets the import file.
        boxes.AddRange(ChoosingFiles({sin, import}, Sub()
                                                        CallPrivate("ListeLadenMenu_Click", Nothing, EventArgs.Empty)
                                                        CallPrivate("ImportMenu_Click", Nothing, EventArgs.Empty)
                                                    End Sub))
        ' Saving through this menu asks for no file name and writes EinzellaufEinrichtung.ini in
        ' Folder, so it runs outside ChoosingFiles.
        CallPrivate("ListenSpeichernMenu_Click", Nothing, EventArgs.Empty)
        Assert.Empty(boxes)
        ' The imported line "…\Part2.PRG,<picture>" comes out as the routine name, the folder, an
        ' empty barcode and the picture: "Part2.PRG;" & Dir & ";;" & pic & ";0".
        Assert.Equal({String.Join(";", row) & ";0", "Part2.PRG;" & Dir & ";;" & pic & ";0"}, IO.File.ReadAllLines(Folder & "EinzellaufEinrichtung.ini"))
    End Sub

    ''' <summary>The single-run tab with the routine in row 0, and the host stand-in running.</summary>
    Private Function SingleRunTab(name As String) As PCDLRN.Application
        Dim grid = F.dgvMessauftragEinzell
        ' Two rows, with row 0 filled by hand and given the FarbeFrei fore colour.
        grid.RowCount = 2
        grid("Programm_Einzell", 0).Value = name
        grid("Pfad_Einzell", 0).Value = Dir
        grid.Rows(0).DefaultCellStyle.ForeColor = APPSetting.FarbeFrei
        F.RegisterKarten.SelectedTab = F.EinzelllaufRegister
        ' Register_0 is invoked after the tab has been selected.
        CallPrivate("Register_0")
        ' A new host application object is created after the grid set-up; callers attach to its
        ' events.
        Return New PCDLRN.Application()
    End Function

    <Fact>
    Public Sub SingleRun_GridClickRunsRoutineOnHostToTheEnd()
        ' A routine that runs for some seconds, while the program's watches tick.
        IO.File.WriteAllLines(Folder & "Part1.PRG", Enumerable.Range(1, 40000).Select(Function(i) $"DIM/D{i},10,10.01,0.1,0.1"))
        SingleRunTab("Part1.PRG")
        ' With double-click start off, the single left click on column 1 of row 0 is expected to
        ' start the run.
        APPSetting.ProgrammMitDoppelklickStarten = False
        APPSetting.WarnGrenze = ""
        ' Log writing is switched on so that PP.log can be checked below.
        APPSetting.LogDateiSchreiben = True
        Dim boxes = ClosingMessageBoxes(Sub()
                                            CallPrivate("DgvMessauftragEinzell_CellMouseClick", F.dgvMessauftragEinzell, Click(MouseButtons.Left, 1, 0))
                                            ' Waits up to 20 seconds for WirdGemessen to fall back
                                            ' to False, which marks the end of the run.
                                            WaitFor(Function() Not APPSetting.WirdGemessen, 20000)
                                        End Sub)
        Assert.Empty(boxes)
        Assert.Equal(MessauftragErgfolgreich, F.StatusText.Text)
        Assert.Equal(APPSetting.FarbeGemessen_IOEinzell, F.dgvMessauftragEinzell.Rows(0).DefaultCellStyle.BackColor)
        ' The log must hold "Successful" and the Windows user name surrounded by spaces.
        Assert.Contains("Successful", IO.File.ReadAllText(Folder & "PP.log"))
        Assert.Contains(" " & Environment.UserName & " ", IO.File.ReadAllText(Folder & "PP.log"))
    End Sub

    <Fact>
    Public Sub LocalCopy_MenuStartRunsCopyKeepsDatedCopyAndCleansUp()
        Dim prg = PartProgram("Part1.PRG")
        ' A CAD file beside the routine, with the same base name.
        IO.File.WriteAllText(Folder & "Part1.CAD", "cad")
        Dim host = SingleRunTab("Part1.PRG")
        Directory.CreateDirectory(Folder & "local")
        ' Local-copy measurement runs the routine from ProgrammDefaultPath (Dir & "local\"), and
        ' copy keeping stores copies under Folder & "copies".
        APPSetting.MessungMitLokalerProgrammKopie = True
        APPSetting.ProgrammDefaultPath = Dir & "local\"
        APPSetting.ProgrammkopieAnlegen = True
        APPSetting.ProgrammkopiePfadGesetzt = True
        APPSetting.ProgrammkopiePfad = Folder & "copies"
        APPSetting.PfadTeil_1 = Lng.Einstellungen(24)
        APPSetting.PfadTeil_2 = ""
        APPSetting.PfadTeil_3 = ""
        APPSetting.PfadTeil_4 = ""
        Dim opened As String = Nothing
        ' Records the full path of the routine the host opens, which is checked against the local
        ' folder below.
        AddHandler host.ApplicationEvents.OnOpenPartProgram, Sub(pp) opened = pp.FullName
        ' The start menu's file dialog is answered with the routine in Folder.
        Dim boxes = ChoosingFiles({prg}, Sub()
                                             CallPrivate("ProgrammStartenMenu_Click", Nothing, EventArgs.Empty)
                                             WaitFor(Function() Not APPSetting.WirdGemessen, 20000)
                                         End Sub)
        Assert.Empty(boxes)
        Assert.Equal(MessauftragErgfolgreich, F.StatusText.Text)
        Assert.Equal(Dir & "local\Part1.PRG", opened)
        ' Afterwards nothing is left in the local folder. Meanwhile copies/Part1 holds exactly one
        ' file, whose name has a prefix before "____CopyOf_Part1.PRG" and whose content equals the
        ' routine's.
        Assert.Empty(Directory.GetFiles(Folder & "local"))
        Dim copy = Assert.Single(Directory.GetFiles(Folder & "copies/Part1"))
        Assert.EndsWith("____CopyOf_Part1.PRG", copy)
        Assert.Equal(IO.File.ReadAllLines(prg), IO.File.ReadAllLines(copy))
    End Sub

    <Fact>
    Public Sub MultipleRunQueue_AddSaveOpenImportFolderClearFilter()
        Dim a = PartProgram("A.PRG"), b = PartProgram("B.PRG")
        Dim grid = F.dgvMessauftragMehrfachlauf
        Dim qma = Folder & "seq.QMA", plf = Folder & "list.PLF"
        ' Gives the full paths in the queue: rows that are not the new row and have a routine
        ' name, each as folder cell plus name cell. Under VB's late-bound comparison a Nothing
        ' cell equals "", so unset rows drop out too.
        Dim programs = Function() grid.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow AndAlso r.Cells("Programm_Mehrfach").Value <> "").Select(Function(r) r.Cells("Pfad_Mehrfach").Value & r.Cells("Programm_Mehrfach").Value).ToArray()
        GridEmpty()
        ' Add: the dialog opens again after each routine until it is cancelled.
        Dim boxes = ChoosingFiles({a, b}, Sub()
                                              CallPrivate("But_PPHinzu_Click", Nothing, EventArgs.Empty)
                                              ' Waits until both routines are in the grid and
                                              ' PPAuswahl is disabled. The second wait's condition
                                              ' is never true, so it just lets one more second
                                              ' pass.
                                              WaitFor(Function() programs().Length = 2 AndAlso Not F.PPAuswahl.Enabled, 10000)
                                              WaitFor(Function() False, 1000)
                                          End Sub)
        Assert.Equal({a, b}, programs())
        ' Save the sequence (all rows), new, open it again.
        boxes.AddRange(ChoosingFiles({qma}, Sub() CallPrivate("SpeichernMenu_Click", Nothing, EventArgs.Empty),
                                     Sub(form) CType(form, FrmSpeichernMarkiert).OK_Button.PerformClick()))
        ' One line per row: its number, the full path, an empty field, 1, an empty field and
        ' False.
        Assert.Equal({"1;" & a & ";;1;;False", "2;" & b & ";;1;;False"}, IO.File.ReadAllLines(qma))
        CallPrivate("NeuMenu_Click", Nothing, EventArgs.Empty)
        Assert.Empty(programs())
        boxes.AddRange(ChoosingFiles({qma}, Sub() CallPrivate("OeffnenMenu_Click", Nothing, EventArgs.Empty)))
        Assert.Equal({a, b}, programs())
        ' Lock row 0 (Freigabe column), clear the locked rows, then the unlocked ones.
        CallPrivate("DgvMessauftragMehrfachlauf_CellClick", grid, New DataGridViewCellEventArgs(4, 0))
        CallPrivate("BtClearLocked_Click", Nothing, EventArgs.Empty)
        Assert.Equal({b}, programs())
        CallPrivate("BtClearUnlocked_Click", Nothing, EventArgs.Empty)
        Assert.Empty(programs())
        ' Import a .PLF list, then the routines of a folder, then clear all.
        IO.File.WriteAllLines(plf, {a, "", b})
        ' A file that is not a routine, which the folder import must not add.
        IO.File.WriteAllText(Folder & "note.txt", "")
        boxes.AddRange(ChoosingFiles({plf}, Sub() CallPrivate("ImportierenMenu_Click", Nothing, EventArgs.Empty)))
        Assert.Equal({a, b}, programs())
        boxes.AddRange(ChoosingFiles({Folder.TrimEnd("/"c)}, Sub() CallPrivate("ProgrammeAusOrdnerMenu_Click", Nothing, EventArgs.Empty)))
        ' The folder's routines are sorted before comparing, because the order of a directory
        ' listing is not fixed.
        Assert.Equal({a, b}, programs().OrderBy(Function(x) x).ToArray())
        CallPrivate("BtClearList_Click", Nothing, EventArgs.Empty)
        Assert.Empty(programs())
        ' The filter box: typing reloads the single-run list with the rows whose name holds the text.
        IO.File.WriteAllLines(Folder & "EinzellaufEinrichtung.ini", {"A.PRG;" & Dir & ";1;;0", "B.PRG;" & Dir & ";2;;0"})
        F.RegisterKarten.SelectedTab = F.EinzelllaufRegister
        F.dgvMessauftragEinzell.RowCount = 1
        ' The window is activated and the filter box focused before typing, with a wait of up to 3
        ' seconds for the focus.
        F.Activate()
        F.tbx_PPFilter.Focus()
        WaitFor(Function() F.tbx_PPFilter.Focused, 3000)
        ' "b.p" matches B.PRG regardless of case. The list is reloaded with that one line, after
        ' which the grid counts two rows.
        F.tbx_PPFilter.Text = "b.p"
        WaitFor(Function() F.dgvMessauftragEinzell.RowCount = 2, 5000)
        Assert.Equal("B.PRG", F.dgvMessauftragEinzell("Programm_Einzell", 0).Value)
        Assert.Empty(boxes)
    End Sub

    <Fact>
    Public Sub ImportAfterOpeningSequence_QueueNoLongerNamesTheSequence()
        Dim a = PartProgram("A.PRG")
        ' This queue line keeps the routine name and the folder in separate fields, unlike the
        ' saved lines in the queue test, where the full path fills one field.
        IO.File.WriteAllLines(Folder & "seq.QMA", {$"1;A.PRG;{Dir};1;;False"})
        IO.File.WriteAllLines(Folder & "list.PLF", {a})
        AblaufDateiOeffnen(Folder & "seq.QMA")
        Assert.Equal(Folder & "seq.QMA", APPSetting.GeladeneListe.Mehrfachlauf.Messauftrag)
        ' Importing a .PLF after opening the .QMA puts the imported routine in row 0 and clears
        ' the name of the loaded sequence.
        Dim boxes = ChoosingFiles({Folder & "list.PLF"}, Sub() CallPrivate("ImportierenMenu_Click", Nothing, EventArgs.Empty))
        Assert.Empty(boxes)
        Assert.Equal(a, F.dgvMessauftragMehrfachlauf("Pfad_Mehrfach", 0).Value & F.dgvMessauftragMehrfachlauf("Programm_Mehrfach", 0).Value)
        Assert.True(String.IsNullOrEmpty(APPSetting.GeladeneListe.Mehrfachlauf.Messauftrag))
    End Sub

    <Fact>
    Public Sub MultipleRun_StartStepsThroughQueueSkippingLockedRow()
        For Each name In {"A", "B", "C"}
            ' Each routine starts with assignments of CURRUN and CURCOMMENT, followed by 15000
            ' dimension lines so that the run takes a while.
            IO.File.WriteAllLines(Folder & name & ".PRG", {"ASSIGN/CURRUN=0", "ASSIGN/CURCOMMENT="""""}.Concat(Enumerable.Range(1, 15000).Select(Function(i) $"DIM/D{i},10,10.01,0.1,0.1")))
        Next
        ' Row 2 has 0 in its fourth field where rows 1 and 3 have 1, and rows 1 and 3 carry the
        ' comments "first" and "third".
        IO.File.WriteAllLines(Folder & "seq.QMA", {$"1;A.PRG;{Dir};1;first;False", $"2;B.PRG;{Dir};0;;False", $"3;C.PRG;{Dir};1;third;False"})
        AblaufDateiOeffnen(Folder & "seq.QMA")
        Dim host As New PCDLRN.Application()
        ' With these options the run writes the row number and the comment into the routine. A
        ' gets CURRUN="1" and CURCOMMENT="first", C gets "3" and "third", and B, the row with 0,
        ' stays as written.
        APPSetting.VariableCurRunImPPAktuallisieren = True
        APPSetting.KommentarVariableAktuallisieren = True
        APPSetting.WarnGrenze = ""
        Dim boxes = ClosingMessageBoxes(Sub()
                                            CallPrivate("But_MessungStarten_Click", Nothing, EventArgs.Empty)
                                            ' Waits up to 30 seconds for MessauftragLaeuft to
                                            ' fall.
                                            WaitFor(Function() Not MessauftragLaeuft, 30000)
                                        End Sub)
        Assert.Empty(boxes)
        Assert.Equal(MessauftragErgfolgreich, F.StatusText.Text)
        Assert.Equal({"ASSIGN/CURRUN=""1""", "ASSIGN/CURCOMMENT=""first"""}, IO.File.ReadAllLines(Folder & "A.PRG").Take(2))
        Assert.Equal({"ASSIGN/CURRUN=0", "ASSIGN/CURCOMMENT="""""}, IO.File.ReadAllLines(Folder & "B.PRG").Take(2))
        Assert.Equal({"ASSIGN/CURRUN=""3""", "ASSIGN/CURCOMMENT=""third"""}, IO.File.ReadAllLines(Folder & "C.PRG").Take(2))
        Dim rows = F.dgvMessauftragMehrfachlauf.Rows
        ' Measured rows get the FarbeGemessen_IO back colour; the skipped row gets the
        ' FarbeNichtMessen fore colour.
        Assert.Equal({APPSetting.FarbeGemessen_IO, APPSetting.FarbeNichtMessen, APPSetting.FarbeGemessen_IO}, {rows(0).DefaultCellStyle.BackColor, rows(1).DefaultCellStyle.ForeColor, rows(2).DefaultCellStyle.BackColor})
    End Sub

    <Fact>
    Public Sub BarcodeOfAListWhoseFileIsGone_StartsNoRunOfTheQueueShown()
        PartProgram("A.PRG")
        ' Two rows of A in a queue that is opened, so the queue shows routines.
        IO.File.WriteAllLines(Folder & "seq.QMA", {$"1;A.PRG;{Dir};1;;False", $"2;A.PRG;{Dir};1;;False"})
        AblaufDateiOeffnen(Folder & "seq.QMA")
        Dim grid = F.dgvMessauftragListen
        grid.RowCount = 2
        ' The list-of-lists row points at a .QMA that does not exist, under the barcode L2.
        grid("Liste_Liste", 0).Value = "gone.QMA"
        grid("Pfad_Liste", 0).Value = Dir
        grid("Barcode_Liste", 0).Value = "L2"
        F.RegisterKarten.SelectedTab = F.MehrfacheLaufRegister
        F.rbt_AnsichtListen.Checked = True
        APPSetting.BarcodeNichtSplitten = True
        APPSetting.BestaetigungBeiPPStartMitBCOhneBestaetigungMehrfachlauf = False
        ' Barcode L2 is entered in the list view, with splitting and confirmation both off.
        F.tbxBarkodeStart.Text = "L2"
        ClosingMessageBoxes(Sub() CallPrivate("ProgramStartViaBarcode"))
        ' The absent list file stops the start: neither the queue nor a measurement is running,
        ' although the queue on show has routines.
        Assert.False(MessauftragLaeuft)
        Assert.False(APPSetting.WirdGemessen)
    End Sub

    <Fact>
    Public Sub ListOfLists_EditSaveReloadAndLoadListIntoQueue()
        Dim pic = Folder & "group.jpg"
        IO.File.Copy(Folder & "Start.jpg", pic)
        PartProgram("A.PRG")
        ' The .QMA's "pic;" line names the list's picture.
        IO.File.WriteAllLines(Folder & "seq.QMA", {$"1;A.PRG;{Dir};1;;False", "pic;" & pic})
        Dim grid = F.dgvMessauftragListen
        grid.RowCount = 1
        F.RegisterKarten.SelectedTab = F.MehrfacheLaufRegister
        APPSetting.EinstellungenPasswort = ""
        ' Right clicks on the list and barcode cells set the row up; the list's picture comes along.
        Dim boxes = ChoosingFiles({Folder & "seq.QMA"}, Sub()
                                                            CallPrivate("Grt_MessauftragListen_CellMouseDown", grid, Click(MouseButtons.Right, 2, 0))
                                                            CallPrivate("Grt_MessauftragListen_CellMouseDown", grid, Click(MouseButtons.Right, 5, 0))
                                                            Dim bc = PCDMIS_OI.My.MyProject.Forms.FrmBarCodeEinrichten
                                                            WaitFor(Function() bc.Visible, 5000)
                                                            bc.TbStartCodeInput.Text = "L1"
                                                            bc.BtOk.PerformClick()
                                                        End Sub)
        Dim line = $"seq.QMA;{Dir};L1;{pic};0"
        ' Save as .SIM and into ListenListe.ini; the start reads the ini back.
        boxes.AddRange(ChoosingFiles({Folder & "lists.SIM"}, Sub() CallPrivate("ListeSpeichern_Click", Nothing, EventArgs.Empty)))
        Assert.Equal({line}, IO.File.ReadAllLines(Folder & "lists.SIM"))
        Assert.Equal({line}, IO.File.ReadAllLines(Folder & "ListenListe.ini"))
        ' The grid is reset to one row and refilled from ListenListe.ini, as the start does.
        grid.RowCount = 1
        SchaltflaecheListenListeLaden()
        Assert.Equal({"seq.QMA", Dir, "L1", pic}, {grid("Liste_Liste", 0).Value, grid("Pfad_Liste", 0).Value, grid("Barcode_Liste", 0).Value, grid("BildPfad_Liste", 0).Value})
        ' A click on the list's picture loads it into the multiple-run queue.
        GridEmpty()
        APPSetting.ProgrammMitDoppelklickStarten = False
        ' A real click delivers MouseDown before MouseClick; both are sent here in that order, on
        ' column 1 of row 0.
        CallPrivate("Grt_MessauftragListen_CellMouseDown", grid, Click(MouseButtons.Left, 1, 0))
        CallPrivate("DgvMessauftragListen_CellMouseClick", grid, Click(MouseButtons.Left, 1, 0))
        Assert.Equal("A.PRG", F.dgvMessauftragMehrfachlauf("Programm_Mehrfach", 0).Value)
        ' The queue is filled from the list, and the name of the loaded list becomes Dir &
        ' "seq.QMA".
        Assert.Equal(Dir & "seq.QMA", APPSetting.GeladeneListe.Mehrfachlauf.Messauftrag)
        Assert.Empty(boxes)
    End Sub

End Class
