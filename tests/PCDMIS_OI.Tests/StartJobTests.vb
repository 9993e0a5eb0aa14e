''' <summary>
''' Starts the built program under mono with HOME and XDG_DATA_HOME pointing into a new temporary
''' folder, so its settings and registry land there. The test waits up to 60 s for the program to
''' exit with code 0. It then checks that a PalletPictures folder under Operator Interface was
''' created and no Debug.txt was written. It also checks that the one mono registry values.xml
''' holding WindowText contains the program directory. A second test shows the splash screen and
''' raises its protected mouse-down at x 10 and mouse-move at x 30 by reflection, expecting the
''' window to move right by 20.
''' </summary>
Public Class StartJobTests

    <Fact>
    Public Sub Start_PreparesTheSettingsAndEndsAtTheLicenceCheck()
        ' The program itself, started as the README starts it, in a home of its own (settings
        ' folder and registry); the licence stand-in refuses, so the start ends by itself.
        Dim home = Path.Combine(Path.GetTempPath(), "oi-start-" & Guid.NewGuid().ToString("N"))
        Dim start As New ProcessStartInfo("mono", "PCDMIS_OI.exe") With {.UseShellExecute = False, .WorkingDirectory = AppDomain.CurrentDomain.BaseDirectory}
        start.EnvironmentVariables("HOME") = home
        start.EnvironmentVariables("XDG_DATA_HOME") = home
        Using p = Process.Start(start)
            Assert.True(p.WaitForExit(60000), "the start did not end at the licence check")
            Assert.Equal(0, p.ExitCode)
        End Using

        Dim entries = Directory.GetFileSystemEntries(home, "*", SearchOption.AllDirectories)
        Assert.Contains(entries, Function(e) e.Contains("Operator Interface") AndAlso e.Contains("PalletPictures"))
        Assert.DoesNotContain(entries, Function(e) e.EndsWith("Debug.txt"))
        Dim startup = Directory.GetFiles(Path.Combine(home, ".mono", "registry"), "values.xml", SearchOption.AllDirectories).
            Select(Function(f) File.ReadAllText(f)).Where(Function(t) t.Contains("WindowText")).Single()
        Assert.Contains(AppDomain.CurrentDomain.BaseDirectory.TrimEnd(Path.DirectorySeparatorChar), startup)
    End Sub

    <Fact>
    Public Sub SplashDraggedByItsBackground_MovesByTheMouseTravel()
        Using splash As New AppSplashScreen()
            splash.Show()
            Application.DoEvents()
            Dim before = splash.Location
            Dim raise = Sub(name As String, x As Integer) GetType(Control).GetMethod(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
                Invoke(splash, {New MouseEventArgs(MouseButtons.Left, 1, x, 10, 0)})
            raise("OnMouseDown", 10)
            raise("OnMouseMove", 30)
            Assert.Equal(before.X + 20, splash.Location.X)
        End Using
    End Sub
End Class
