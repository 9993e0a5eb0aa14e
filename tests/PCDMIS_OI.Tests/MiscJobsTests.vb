Imports System.Reflection
Imports System.Threading

''' <summary>Update check (J7), add-on hooks and part 002 (J8, J35), part 001 as a library (J34), short report (J29),
''' pictures (J30), grid context window (J31) and the routine configurator (J32).</summary>
Public Class MiscJobsTests

    Private Shared Function Run(target As Object, name As String, ParamArray args() As Object) As Object
        Dim t = If(TypeOf target Is Type, DirectCast(target, Type), target.GetType())
        Return t.GetMethod(name, BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic).Invoke(If(TypeOf target Is Type, Nothing, target), args)
    End Function

    ''' <summary>Pumps the message loop until cond holds or ms pass.</summary>
    Private Shared Function WaitFor(cond As Func(Of Boolean), Optional ms As Integer = 15000) As Boolean
        Dim sw = Stopwatch.StartNew()
        Do Until cond()
            If sw.ElapsedMilliseconds > ms Then Return False
            Application.DoEvents()
            Thread.Sleep(10)
        Loop
        Return True
    End Function

    ''' <summary>The start's update check against a page on 127.0.0.1 offering the given setup zip.</summary>
    Private Shared Function CheckUpdate(main As FrmHaupt, setupName As String) As LORROTIX.Updater
        Using page As New LocalPage()
            page.Add("PC-DMIS_Operator_Interface/", $"<html><a href=""{setupName}"">{setupName}</a></html>")
            APPSetting.UpdateRootUrl = page.Root.TrimEnd("/"c)
            Dim check = DirectCast(Run(main, "RunUpdateCheckAsync"), Task)
            WaitFor(Function() check.IsCompleted)
            For i = 1 To 20 : Application.DoEvents() : Thread.Sleep(5) : Next
            Return DirectCast(GetType(FrmHaupt).GetField("updater", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(main), LORROTIX.Updater)
        End Using
    End Function

    <Fact>
    Public Sub J7_UpdateCheck_NewerSetupShowsTheUpdateRow_OlderKeepsItHidden_CloseHidesIt()
        NewSettingsFolder()
        Dim main = MainForm()
        Dim handle = main.Handle
        Dim row = main.TlpHome.GetRow(main.TlpUpdate)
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

End Class
