Imports System.ComponentModel
Imports System.IO
Imports Engine
Imports PCDLRN

Partial Public Class FrmHaupt
    Inherits System.Windows.Forms.Form

    Public WithEvents TimerLaufFreigabePalettenlauf As System.Windows.Forms.Timer

    ''' <summary>
    ''' Turns the rows of one of the three order grids into lines "program;path;barcode;image
    ''' path;flag" so that two snapshots can be compared with ContentsEquals. The column names are
    ''' chosen by which grid is passed. Any other grid, a grid with at most one row, or an exception
    ''' gives an empty list. Example: a row P1, D1, B1 with an empty image path and black text gives
    ''' "P1;D1;B1;;0".
    ''' </summary>
    Private Function GetDgvContent(dgv As DataGridView) As List(Of String)
        Try
            Dim IstMessung As Integer
            Dim spProgramm As String = Nothing
            Dim spPfad As String = Nothing
            Dim spBarcode As String = Nothing
            Dim spBildPfad As String = Nothing

            If dgv Is dgvMessauftragEinzell Then
                spProgramm = "Programm_Einzell"
                spPfad = "Pfad_Einzell"
                spBarcode = "Barcode_Einzell"
                spBildPfad = "BildPfad_Einzell"
            ElseIf dgv Is dgvMessauftragListen Then
                spProgramm = "Liste_Liste"
                spPfad = "Pfad_Liste"
                spBarcode = "Barcode_Liste"
                spBildPfad = "BildPfad_Liste"
            ElseIf dgv Is dgvMessauftragListenPalettenlauf Then
                spProgramm = "Programm_Liste"
                spPfad = "Pfad_Liste"
                spBarcode = "Barcode_Liste"
                spBildPfad = "BildPfad_Liste"
            Else
                Return New List(Of String)
            End If

            Dim str As New List(Of String)
            ' When adding rows is allowed, RowCount includes the new-row placeholder. A count of 0
            ' or 1 falls through to the empty list at the end.
            If dgv.RowCount > 1 Then
                For Each row As DataGridViewRow In dgv.Rows
                    If row.IsNewRow = False Then
                        ' Rows with an empty program cell are skipped, so they never affect the
                        ' comparison.
                        If String.IsNullOrEmpty(row.Cells(spProgramm).FormattedValue) = False Then
                            ' The text colour carries the row state. The free colour from the
                            ' settings, or black, maps to 0 and any other colour maps to 1; this
                            ' digit becomes the last field.
                            Select Case row.DefaultCellStyle.ForeColor
                                Case APPSetting.FarbeFrei, Color.Black
                                    IstMessung = 0
                                Case Else
                                    IstMessung = 1
                            End Select
                            str.Add(String.Join(";", row.Cells(spProgramm).FormattedValue, row.Cells(spPfad).FormattedValue, row.Cells(spBarcode).FormattedValue, row.Cells(spBildPfad).FormattedValue, IstMessung))
                        End If
                    End If
                Next
                Return str
            End If

        Catch ex As Exception
            ' Only the stack trace is logged; the caller then gets an empty list.
            WriteError(ex.StackTrace, True, False)
        End Try
        Return New List(Of String)
    End Function
    ''' <summary>
    ''' Compares in order and ignores case: the result is True only when the counts match and every
    ''' line matches the line at the same index. A null list or element throws inside the Try and
    ''' gives False, as do differing counts.
    ''' </summary>
    Private Function ContentsEquals(cont1 As List(Of String), cont2 As List(Of String)) As Boolean
        Try
            If cont1.Count = cont2.Count Then
                For i As Integer = 0 To cont1.Count - 1
                    If cont1(i).Equals(cont2(i), StringComparison.InvariantCultureIgnoreCase) = False Then
                        Return False
                    End If
                Next
                Return True
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        Return False
    End Function

#Region "BEENDEN"
    ''' <summary>
    ''' Uses the normal close path, so FrmHaupt_FormClosing runs and saves state.
    ''' </summary>
    Private Sub Beenden_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BeendenMenu.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Final save step, called from FormClosing. Without a command line it records whether
    ''' barcode-file monitoring was running and the multi-pallet choice, sets the closing flag, then
    ''' saves the lists and the settings in that order. With any command line except ALLLISTS, each
    ''' ".copy" file in the all-users settings folder overwrites its ".ini" counterpart and is then
    ''' deleted.
    ''' </summary>
    Private Sub APPSchliessen()
        Try
            If GestartetMitCommandZeile = False Then
                ' Read before anything else changes, so the next start can restore the monitoring
                ' state the user left.
                APPSetting.BarCodeStatus.LastStatus = TimerMonitoringBarcodeFileExists.Enabled

                ' Set before SaveListsIfNeeded and EinstellungenSchreiben run, so code that reads
                ' it sees the closing state.
                APP_WirdGeschlossen = True
                APPSetting.MultiplePallet.UseAtStart = MultiPallet.Use

                SaveListsIfNeeded()


                EinstellungenSchreiben(APPSetting.SettingsReadOnly)
            Else
                ' Command returns the command-line arguments; upper-casing them makes "alllists"
                ' match as well.
                Select Case Interaction.Command.ToString.ToUpper
                    Case "ALLLISTS"
                    Case Else

                        Dim fileName As String() = New String() {"EinzellaufEinrichtung.copy", "ListenListe.copy", "PalettenprogrammeListe.copy"}
                        For Each f As String In fileName
                            Dim strFile As String = Path.Combine(APPSetting.FolderAlleUserEinstellungen, f)
                            If File.Exists(strFile) Then
                                ' For example, "ListenListe.copy" replaces "ListenListe.ini" and
                                ' is then removed. If the copy throws, the delete and the rest of
                                ' APPSchliessen are skipped by the outer Catch.
                                File.Copy(strFile, Path.ChangeExtension(strFile, ".ini"), True)
                                File.Delete(strFile)
                            End If
                        Next
                End Select
            End If

            ' Blocks the UI thread for 100 ms before the last cleanup steps.
            Task.Delay(100).Wait()
            DelErKoFile()
            SaveSetting("PCDMIS-OI", "Status", "Ready", False)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub
    ''' <summary>
    ''' Tear-down runs in a fixed order: stop idle processing, remove the tray icon, drop references
    ''' and event sinks, release the COM objects, and only then save through APPSchliessen.
    ''' </summary>
    Private Sub FrmHaupt_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' Removed first so that the idle handler cannot run against objects being cleared
            ' below.
            RemoveHandler System.Windows.Forms.Application.Idle, AddressOf Application_Idle
            If NotifyIcon1 IsNot Nothing Then
                With NotifyIcon1
                    ' The icon is cleared before Dispose and messages are pumped, so the tray icon
                    ' is removed while the message loop is still running.
                    .Icon = Nothing
                    .Dispose()
                    NotifyIcon1 = Nothing
                    System.Windows.Forms.Application.DoEvents()
                End With
            End If
            LicenseValid = Nothing

            DimenParam = Nothing

            'PCD-Liste Löschen
            DimenCmds = Nothing
            DimenCmd = Nothing
            ' Setting these WithEvents fields to Nothing detaches their handlers, so no
            ' measuring-software events reach the form during shutdown.
            PCD_Events = Nothing
            Pcd_EventsMaschine = Nothing
            If ProzesGestartet("PCDLRN") Then
                ' Failures in the release are swallowed so that APPSchliessen below still runs.
                Try
                    ' Both branches release the same objects; when called from another thread, the
                    ' work is marshalled to the UI thread with Invoke.
                    If Me.InvokeRequired Then
                        Me.Invoke(Sub()
                                      If PCD.App Is Nothing = False Then
                                          PCD.App.Visible = True
                                          ' The application is made visible again before release.
                                          ' The array lists the child objects first and the
                                          ' application object last.
                                          Call New ReleaseComObjects().ReleaseComObjects(New Object() {
                                              PCD.DimenCMD,
                                              PCD.Com,
                                              PCD.Cmd,
                                              PCD.Cmds,
                                              PCD.Part,
                                              PCD.Parts,
                                              PCD.ExWin,
                                              PCD.App}, APPSetting.FolderAlleUserEinstellungen)
                                      End If
                                  End Sub)
                    Else
                        If PCD.App Is Nothing = False Then
                            PCD.App.Visible = True

                            Call New ReleaseComObjects().ReleaseComObjects(New Object() {
                                              PCD.DimenCMD,
                                              PCD.Com,
                                              PCD.Cmd,
                                              PCD.Cmds,
                                              PCD.Part,
                                              PCD.Parts,
                                              PCD.ExWin,
                                              PCD.App}, APPSetting.FolderAlleUserEinstellungen)
                        End If
                    End If
                Catch ex As Exception
                End Try
            End If

            ' A close requested through Application.Exit skips APPSchliessen, so lists and
            ' settings are not saved in that case. Every other close reason saves them.
            If e.CloseReason <> CloseReason.ApplicationExitCall Then
                APPSchliessen()
            End If

            'Löschen, falls was übrig ist
            PCD = Nothing
        Catch exp As Exception
            WriteError(exp.StackTrace, True, True)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Diagnostic dump written over a fixed text file. It holds one line per timer as
    ''' "Enabled&lt;tab&gt;Name", then a blank line, then whether the two event objects are set. The
    ''' four System.Timers.Timer fields print "Nothing" instead of True or False when they are
    ''' unset.
    ''' </summary>
    Public Sub Timers_Status()
        ' Frame 0 is this method itself, so its name becomes the caption of the error box.
        Dim strCurrentMethodName As String = New StackTrace().GetFrame(0).GetMethod().Name
        Try
            Dim lst As New List(Of String) From {
                            $"{TimerStarttimer.Enabled}:{vbTab}TimerStarttimer",
                            $"{TimerProgrammAbbruchStarten.Enabled}:{vbTab}TimerProgrammAbbruchStarten",
                            $"{TimerMsgBoxUpdate.Enabled}:{vbTab}TimerMsgBoxUpdate",
                            $"{TimerOIMitArgumentGestartet.Enabled}:{vbTab}TimerOIMitArgumentGestartet",
                            $"{TimerEingabeFeldTimer.Enabled}:{vbTab}TimerEingabeFeldTimer",
                            $"{TimerRahmenFarbeProzesseUmschalten.Enabled}:{vbTab}TimerRahmenFarbeProzesseUmschalten",
                            $"{TimerMessAblaufStart.Enabled}:{vbTab}TimerMessAblaufStart",
                            $"{TimerEventsStarter.Enabled}:{vbTab}TimerEventsStarter",
                            $"{TimerProgrammAngehaltenEinfachlauf.Enabled}:{vbTab}TimerProgrammAngehaltenEinfachlauf",
                            $"{TimerProgrammEndeEinfachlauf.Enabled}:{vbTab}TimerProgrammEndeEinfachlauf",
                            $"{TimerProzesseGeschlossenEinfachlauf.Enabled}:{vbTab}TimerProzesseGeschlossenEinfachlauf",
                            $"{TimerBCProgrammStart.Enabled}:{vbTab}TimerBCProgrammStart",
                            $"{TimerBCMessung.Enabled}:{vbTab}TimerBCMessung",
                            $"{TimerBCFokus.Enabled}:{vbTab}TimerBCFokus",
                            $"{TimerProgrammEndeMehrfachlauf.Enabled}:{vbTab}TimerProgrammEndeMehrfachlauf",
                            $"{TimerProzesseGeschlossenMehrfachlauf.Enabled}:{vbTab}TimerProzesseGeschlossenMehrfachlauf",
                            $"{TimerCopyBarcodeFromFile.Enabled}:{vbTab}TimerCopyBarcodeFromFile",
                            $"{TimerProgrammEndePalettenlauf.Enabled}:{vbTab}TimerProgrammEndePalettenlauf",
                            $"{TimerProzesseGeschlossenPalettenlauf.Enabled}:{vbTab}TimerProzesseGeschlossenPalettenlauf",
                            $"{TimerLaufFreigabePalettenlauf.Enabled}:{vbTab}TimerLaufFreigabePalettenlauf",
                            $"{TimerProgrammAngehalten.Enabled}:{vbTab}TimerProgrammAngehalten",
                            $"{TimerMonitoringBarcodeFileExists.Enabled}:{vbTab}TimerMonitoringBarcodeFileExists",
                            $"{TimerProgrammLaufEnde.Enabled}:{vbTab}TimerProgrammLaufEnde",
                            $"{TimerTasteranzeigeMonitor.Enabled}:{vbTab}TimerTasteranzeigeMonitor",
                             $"{TimerSetFilter.Enabled}:{vbTab}TimerSetFilter",
                              $"{TimerBarcodeActiviert.Enabled}:{vbTab}TimerBarcodeActiviert",
                              $"{TimerRunPartProgram.Enabled}:{vbTab}TimerRunPartProgram",
                             $"{If(TimerActivateMachineEvents IsNot Nothing, TimerActivateMachineEvents.Enabled, "Nothing")}:{vbTab}TimerActivateMachineEvents",
                             $"{If(TimerShowLblTimeRemaining IsNot Nothing, TimerShowLblTimeRemaining.Enabled, "Nothing")}:{vbTab}TimerShowLblTimeRemaining",
                             $"{If(TimerGrabPcdExecuteWindow IsNot Nothing, TimerGrabPcdExecuteWindow.Enabled, "Nothing")}:{vbTab}TimerGrabPcdExecuteWindow",
                             $"{If(TimerPcdAutoContinueMsg IsNot Nothing, TimerPcdAutoContinueMsg.Enabled, "Nothing")}:{vbTab}TimerPcdAutoContinueMsg",
                              "",
                              $"{If(PCD_Events IsNot Nothing, "ON", "Nothing")}:{vbTab}PCD Events",
                             $"{If(Pcd_EventsMaschine IsNot Nothing, "ON", "Nothing")}:{vbTab}Machine Events"
                             }
            ' WriteAllLines overwrites any earlier dump. A missing folder or denied access throws,
            ' and the exception goes to the message box below.
            File.WriteAllLines("C:\_Hexagon\Timers.txt", lst)

        Catch exp As Exception
            ' A new topmost form is passed as owner so that the error box shows above other
            ' windows.
            Using owner As New Form With {.TopMost = True}
                MessageBox.Show(owner, exp.Message, strCurrentMethodName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Using
        End Try
    End Sub

#Region "Dispose"
    ' Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Components are disposed only when disposing is True. The base call in Finally runs
            ' even if that throws.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
    ' Wird vom Windows Form-Designer benötigt.

#End Region

End Class
