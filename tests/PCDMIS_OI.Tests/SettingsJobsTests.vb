Imports System.Reflection

Public Class SettingsJobsTests

    ''' <summary>Calls a (private) handler or routine of the main window as the program does.</summary>
    Private Shared Function Run(target As Object, name As String, ParamArray args() As Object) As Object
        Return target.GetType().GetMethod(name, BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic).Invoke(target, args)
    End Function

    <Fact>
    Public Sub J4_SettingsMenu_OpensTheSettingsDialogWithItsTabs()
        NewSettingsFolder()
        Dim main = MainForm()
        Freigabe = True
        Dim boxes = ClosingMessageBoxes(Sub() Run(main, "EinstellungenMenu_Click", main.EinstellungenMenu, EventArgs.Empty))
        Dim dlg = PCDMIS_OI.My.MyProject.Forms.FrmEinstellungen
        Try
            Application.DoEvents()
            Assert.Empty(boxes)
            Assert.True(dlg.Visible)
            Assert.True(CBool(dlg.GetType().GetField("FormLoaded", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(dlg)))
            Assert.True(dlg.tabsEinstellungen.TabPages.Count >= 5)
            Assert.Equal(2, dlg.tabsEinstellungen.SelectedIndex)
            System.Diagnostics.Process.Start("import", "-window root /tmp/shots/FrmEinstellungen.png").WaitForExit()
        Finally
            dlg.Hide()
            dlg.Dispose()
        End Try
    End Sub
End Class
