' Handles shutdown of the main form and includes two small helpers. On FormClosing the tray icon
' and several references are dropped, the external objects are released if the "PCDLRN" process is
' running, and APPSchliessen runs unless Application.Exit started the close. APPSchliessen either
' saves settings and lists (normal start) or, when started with the argument ALLLISTS, promotes
' .copy list files to .ini. Timers_Status writes the enabled state of every timer to a text file
' for diagnosis, and ContentsEquals compares two string lists.
Imports System.Threading
Imports System.IO
Partial Public Class FrmHaupt
    Inherits System.Windows.Forms.Form


#Region "Declaration"
#Region "Timers"

#End Region



    'Wird vom Windows Form-Designer benötigt.
#End Region
#Region "Timer Actions"


    ''' <summary>
    ''' Compares the lists position by position, ignoring case under the invariant culture, so
    ''' {"Abc","x"} and {"ABC","X"} are equal but {"a","b"} and {"b","a"} are not. Lists of
    ''' different length return False without comparing elements. A null list or null element
    ''' throws, is logged, and gives False.
    ''' </summary>
    Private Function ContentsEquals(ByVal cont1 As List(Of String), ByVal cont2 As List(Of String)) As Boolean
        Try
            If cont1.Count = cont2.Count Then

                For n As Integer = 0 To cont1.Count - 1
                    ' The first mismatch ends the comparison with False.
                    If Not cont1(n).Equals(cont2(n), StringComparison.InvariantCultureIgnoreCase) Then
                        Return False
                    End If
                Next
                Return True
            End If

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)

        End Try
        ' Reached when the counts differ or an exception was logged.
        Return False
    End Function

#End Region

#Region "APP Schliessen"
    ''' <summary>
    ''' Runs the closing steps from FrmHaupt_FormClosing. Which branch runs depends on whether the
    ''' application was started from the command line.
    ''' </summary>
    Private Sub APPSchliessen()
        Try
            If GestartetMitCommandZeile = False Then
                ' These values are assigned to APPSetting before SaveListsIfNeeded and
                ' EinstellungenSchreiben run.
                APPSetting.BarCodeStatus.LastStatus = TimerMonitoringBarcodeFileExists.Enabled
                APP_WirdGeschlossen = True
                APPSetting.MultiplePallet.UseAtStart = MultiPallet.Use
                SaveListsIfNeeded()
                EinstellungenSchreiben()
            Else


                ' The argument is upper-cased, so "alllists" also matches. Any other argument does
                ' nothing here.
                Select Case Command().ToString.ToUpper
                    Case "ALLLISTS"
                        Dim CopyListsLocalToSaved As String() = {"EinzellaufEinrichtung.copy", "ListenListe.copy", "PalettenprogrammeListe.copy"}
                        For Each FileName In CopyListsLocalToSaved
                            ' Each of the three files is looked up in the all-users settings
                            ' folder. For example, ListenListe.copy overwrites ListenListe.ini and
                            ' is then deleted. A file that is missing is skipped.
                            Dim filePath As String = Path.Combine(APPSetting.FolderAlleUserEinstellungen, FileName)
                            If File.Exists(filePath) Then
                                File.Copy(filePath, Path.ChangeExtension(filePath, ".ini"), True)
                                File.Delete(filePath)
                            End If
                        Next

                End Select
            End If

            ' Both branches end here: a short pause, DelErKoFile, and then the "Status" key under
            ' the VB program settings for "PCDMIS-OI" is set to the text "False".
            Thread.Sleep(100)
            DelErKoFile()
            SaveSetting("PCDMIS-OI", "Status", "Ready", CStr(False))


        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)

        End Try
    End Sub


#End Region

#Region "FormClosing"

    ''' <summary>
    ''' Close raises FormClosing, so the menu item goes through the same cleanup as any other close.
    ''' </summary>
    Private Sub Beenden_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BeendenMenu.Click


        Close()

    End Sub

    Private Sub FrmHaupt_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' The icon is cleared before Dispose, and DoEvents lets pending messages be processed
            ' before the field is set to Nothing.
            If Not (NotifyIcon1 Is Nothing) Then
                With Me.NotifyIcon1
                    .Icon = Nothing
                    .Dispose()
                End With
                NotifyIcon1 = Nothing
                Application.DoEvents()
            End If


            LicenseValid = Nothing
            DimenParam = Nothing
            DimenCmds = Nothing
            DimenCmd = Nothing
            PCD_Events = Nothing
            Pcd_EventsMaschine = Nothing


            ' The objects are released only while the process runs. When called from another
            ' thread, the release is marshalled to the UI thread with Invoke. Errors are swallowed
            ' so closing continues.
            If ProzesGestartet("PCDLRN") Then

                Try
                    If Me.InvokeRequired Then

                        Dim d As New Action(Sub()
                                                If PCD.App IsNot Nothing Then
                                                    PCD.App.Visible = True
                                                    ' All eight PCD references are passed together,
                                                    ' ending with PCD.App, and PCD.App is made visible
                                                    ' first.
                                                    Dim Obj As Object() = {PCD.DimenCMD, PCD.Com, PCD.Cmd, PCD.Cmds, PCD.Part, PCD.Parts, PCD.ExWin, PCD.App}
                                                    Dim RelObj As New Engine.ReleaseComObjects
                                                    Call RelObj.ReleaseComObjects(Obj, APPSetting.FolderAlleUserEinstellungen)
                                                End If
                                            End Sub)
                        Me.Invoke(d)
                    Else
                        If PCD.App IsNot Nothing Then
                            PCD.App.Visible = True

                            Dim Obj As Object() = {PCD.DimenCMD, PCD.Com, PCD.Cmd, PCD.Cmds, PCD.Part, PCD.Parts, PCD.ExWin, PCD.App}
                            Dim RelObj As New Engine.ReleaseComObjects
                            Call RelObj.ReleaseComObjects(Obj, APPSetting.FolderAlleUserEinstellungen)
                        End If

                    End If
                Catch ex As Exception

                End Try
            End If


            ' A close caused by Application.Exit skips APPSchliessen. Every other close reason
            ' saves or copies the settings.
            If Not (e.CloseReason = CloseReason.ApplicationExitCall) Then
                APPSchliessen()
            End If


            ' IsPcdReleased is only called while PCD.App is still set. PCD is then replaced by a
            ' new PCD_ instance in every case.
            If (PCD.App IsNot Nothing) Then
                Dim isCleared As Boolean = IsPcdReleased()
            End If
            PCD = New PCD_

        Catch ex As Exception
            WriteError(ex.StackTrace, True, True)
        End Try
    End Sub

#End Region

#Region "Funktionen diverse"






#Region "TimerTest"

    ''' <summary>
    ''' Builds one line per timer in the form "Enabled:&lt;tab&gt;Name" and writes them to a fixed
    ''' path, overwriting the file.
    ''' </summary>
    Sub Timers_Status()
        ' Frame 0 is this method, so the error box caption is "Timers_Status".
        Dim M As String = New StackTrace().GetFrame(0).GetMethod().Name
        Dim Status As List(Of String)
        Try


            Dim Tmr As New List(Of String)
            Tmr.Add($"{TimerStarttimer.Enabled}:{vbTab}TimerStarttimer")
            Tmr.Add($"{TimerProgrammAbbruchStarten.Enabled}:{vbTab}TimerProgrammAbbruchStarten")
            Tmr.Add($"{TimerMsgBoxUpdate.Enabled}:{vbTab}TimerMsgBoxUpdate")
            Tmr.Add($"{TimerOIMitArgumentGestartet.Enabled}:{vbTab}TimerOIMitArgumentGestartet")
            Tmr.Add($"{TimerEingabeFeldTimer.Enabled}:{vbTab}TimerEingabeFeldTimer")
            Tmr.Add($"{TimerRahmenFarbeProzesseUmschalten.Enabled}:{vbTab}TimerRahmenFarbeProzesseUmschalten")
            Tmr.Add($"{TimerMessAblaufStart.Enabled}:{vbTab}TimerMessAblaufStart")
            Tmr.Add($"{TimerEventsStarter.Enabled}:{vbTab}TimerEventsStarter")
            Tmr.Add($"{TimerProgrammAngehaltenEinfachlauf.Enabled}:{vbTab}TimerProgrammAngehaltenEinfachlauf")
            Tmr.Add($"{TimerProgrammEndeEinfachlauf.Enabled}:{vbTab}TimerProgrammEndeEinfachlauf")
            Tmr.Add($"{TimerProzesseGeschlossenEinfachlauf.Enabled}:{vbTab}TimerProzesseGeschlossenEinfachlauf")
            Tmr.Add($"{TimerBCProgrammStart.Enabled}:{vbTab}TimerBCProgrammStart")
            Tmr.Add($"{TimerBCMessung.Enabled}:{vbTab}TimerBCMessung")
            Tmr.Add($"{TimerBCFokus.Enabled}:{vbTab}TimerBCFokus")
            Tmr.Add($"{TimerProgrammEndeMehrfachlauf.Enabled}:{vbTab}TimerProgrammEndeMehrfachlauf")
            Tmr.Add($"{TimerProzesseGeschlossenMehrfachlauf.Enabled}:{vbTab}TimerProzesseGeschlossenMehrfachlauf")

            Tmr.Add($"{TimerCopyBarcodeFromFile.Enabled}:{vbTab}TimerCopyBarcodeFromFile")
            Tmr.Add($"{TimerProgrammEndePalettenlauf.Enabled}:{vbTab}TimerProgrammEndePalettenlauf")
            Tmr.Add($"{TimerProzesseGeschlossenPalettenlauf.Enabled}:{vbTab}TimerProzesseGeschlossenPalettenlauf")
            Tmr.Add($"{TimerLaufFreigabePalettenlauf.Enabled}:{vbTab}TimerLaufFreigabePalettenlauf")
            Tmr.Add($"{TimerProgrammAngehalten.Enabled}:{vbTab}TimerProgrammAngehalten")
            Tmr.Add($"{TimerMonitoringBarcodeFileExists.Enabled}:{vbTab}TimerMonitoringBarcodeFileExists")
            Tmr.Add($"{TimerProgrammLaufEnde.Enabled}:{vbTab}TimerProgrammLaufEnde")
            Tmr.Add($"{TimerTasteranzeigeMonitor.Enabled}:{vbTab}TimerTasteranzeigeMonitor")


            Tmr.Add($"{TimerSetFilter.Enabled}:{vbTab}TimerSetFilter")
            Tmr.Add($"{TimerBarcodeActiviert.Enabled}:{vbTab}TimerBarcodeActiviert")
            Tmr.Add($"{TimerRunPartProgram.Enabled}:{vbTab}TimerRunPartProgram")
            ' These four timers may be Nothing, so a null check prints "Nothing" instead of
            ' throwing.
            Tmr.Add($"{If(TimerActivateMachineEvents Is Nothing, "Nothing", TimerActivateMachineEvents.Enabled)}:{vbTab}TimerActivateMachineEvents")
            Tmr.Add($"{If(TimerShowLblTimeRemaining Is Nothing, "Nothing", TimerShowLblTimeRemaining.Enabled)}:{vbTab}TimerShowLblTimeRemaining")
            Tmr.Add($"{If(TimerGrabPcdExecuteWindow Is Nothing, "Nothing", TimerGrabPcdExecuteWindow.Enabled)}:{vbTab}TimerGrabPcdExecuteWindow")
            Tmr.Add($"{If(TimerPcdAutoContinueMsg Is Nothing, "Nothing", TimerPcdAutoContinueMsg.Enabled)}:{vbTab}TimerPcdAutoContinueMsg")
            ' A blank line separates the timers from the two event objects. Each event object
            ' shows "ON" when it is set and "Nothing" otherwise.
            Tmr.Add("")
            Tmr.Add($"{If(PCD_Events Is Nothing, "Nothing", "ON")}:{vbTab}PCD Events")
            Tmr.Add($"{If(Pcd_EventsMaschine Is Nothing, "Nothing", "ON")}:{vbTab}Machine Events")

            Status = Tmr
            IO.File.WriteAllLines("C:\_Hexagon\Timers.txt", Status)

        Catch ex As Exception
            ' A temporary topmost form is used as the owner so the message box appears in front.
            ' The form is disposed when the box closes.
            Using owner As New Form With {.TopMost = True}
                MessageBox.Show(owner, ex.Message, M, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Using
        End Try

    End Sub

#End Region


#End Region

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The base Dispose sits in Finally so it runs even when disposing the components throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub




End Class
