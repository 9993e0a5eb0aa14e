Imports System.Threading
Imports Engine.MyAPIMethodes.Rechner
Imports PCDMIS_OI.SellezoFehleranzeige
Imports PCDMIS_OI.CustControl
Imports PCDMIS_OI.Mdl_OIEnumerations
Imports PCDMIS_OI.PalletRun.Multi
Imports PCDMIS_OI.MyAPIMethodes.IO

Partial Public Class FrmHaupt
    Inherits System.Windows.Forms.Form

#Region "Properties"

#Region "Fields"
#End Region

#End Region

    ''' <summary>
    ''' Stores the check result in updater, which BtDownload_MouseDown reads. If the check throws,
    ''' the assignment is skipped and updater keeps its previous value.
    ''' </summary>
    Private Async Function RunUpdateCheckAsync() As Task
        Try
            updater = Await MdlUpdater.CheckUpdateAsync(Me, LbUpdate, TlpUpdate)
        Catch ex As Exception
            ' Only the message is logged and nothing is rethrown, so a failed update check never
            ' interrupts the form.
            Mdl_ErrorLog.WriteError(ex.Message, False, False)
        End Try
    End Function

    ''' <summary>
    ''' Handlers must be Async Sub, so every exception is caught inside. Otherwise it would escape
    ''' to the UI thread.
    ''' </summary>
    Private Async Sub BtDownload_MouseDown(sender As Object, e As MouseEventArgs) Handles BtDownload.MouseDown
        Try
            ' Only a left click acts, and only after a check has set updater with UpdateAvailable
            ' true. A Nothing updater makes the click do nothing.
            If e.Button = MouseButtons.Left AndAlso updater IsNot Nothing AndAlso updater.UpdateAvailable Then
                ' The form is shown, raised and focused before the download, which is given Me.
                Show()
                BringToFront()
                Activate()
                Focus()
                ' Awaiting the delay on the UI context lets pending window messages run before the
                ' download begins, so the activation takes effect first.
                Await Task.Delay(100)
                Await updater.DownloadUpdateAsync(Me, Nothing, Nothing)
                ' The update row is hidden only when DownloadComplete is true. Otherwise it stays
                ' visible and the button can be pressed again.
                If updater.DownloadComplete Then
                    ShowHideUpdateRow(False)
                End If
            End If
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.Message, False, False)
        End Try
    End Sub

End Class
