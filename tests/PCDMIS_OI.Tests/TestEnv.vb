Imports PCDMIS_OI

' The program keeps its state in modules and in the default instance of its main window, so the
' tests run one after the other.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' What the program has set up when its start has passed the licence check: a settings folder,
''' the language, the main window created (its Load, which holds the licence check, never runs).
''' </summary>
Public Module TestEnv

    ''' <summary>A new empty settings folder, ending with a separator, set as the program's settings folders.</summary>
    Public Function NewSettingsFolder() As String
        Dim folder = Path.Combine(Path.GetTempPath(), "oi-test-" & Guid.NewGuid().ToString("N")) & Path.DirectorySeparatorChar
        Directory.CreateDirectory(Path.Combine(folder, "Files", "PalletPictures"))
        APPSetting.FolderAlleUserEinstellungen = folder
        APPSetting.FolderAlleEinstellungen = folder
        Return folder
    End Function

    ''' <summary>The program's main window as the modules reach it (its default instance), with the English texts loaded.</summary>
    Public Function MainForm() As FrmHaupt
        ' The program reads its language from the folder of the process it runs in, which for the
        ' tests is the test host's: the language the build placed beside the tests is put there.
        Dim language = Path.Combine(Application.StartupPath, "Language", "English.dll")
        If Not File.Exists(language) Then
            Directory.CreateDirectory(Path.GetDirectoryName(language))
            File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Language", "English.dll"), language)
        End If
        If Lng.Menu Is Nothing OrElse Lng.Menu.Length < 2 Then ClosingMessageBoxes(Sub() mdlSprache.LoadLanguage("English"))
        Return PCDMIS_OI.My.MyProject.Forms.FrmHaupt
    End Function

    ''' <summary>The window without its Load handler, which holds the start's licence check: routines of the
    ''' jobs show the window again, and the tests begin behind that check.</summary>
    Public Sub RemoveLoadHandler(form As Form)
        Dim key = GetType(Form).GetField("LoadEvent", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).GetValue(Nothing)
        Dim events = CType(GetType(ComponentModel.Component).GetProperty("Events", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(form), ComponentModel.EventHandlerList)
        events.RemoveHandler(key, events(key))
    End Sub

    ''' <summary>Pumps the message loop (the program's WinForms timers) until cond holds or ms pass.</summary>
    Public Function WaitFor(cond As Func(Of Boolean), Optional ms As Integer = 15000) As Boolean
        Dim sw = Stopwatch.StartNew()
        Do Until cond() OrElse sw.ElapsedMilliseconds > ms
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
        Return cond()
    End Function

    ''' <summary>
    ''' Runs an action of the program and closes each message box it opens (a timer ticks inside
    ''' the box's own message loop); returns the caption and text of every box closed.
    ''' </summary>
    Public Function ClosingMessageBoxes(action As Action) As List(Of String)
        Dim seen As New List(Of String)
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                   If f.GetType().Name = "MessageBoxForm" Then
                                       seen.Add(f.Text & ": " & String.Join(" ", f.Controls.Cast(Of Control).Select(Function(c) c.Text)))
                                       f.Close()
                                   End If
                               Next
                           End Sub
        t.Start()
        Try
            action()
        Finally
            t.Stop()
            t.Dispose()
        End Try
        Return seen
    End Function
End Module
