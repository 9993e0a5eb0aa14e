' Saves and restores the form's timers around a restart of the measuring software, reads an image
' path from a config file, and handles barcode input that arrives as a file. StopAllTimers copies
' each timer's Enabled flag into the Timer fields, stops the timers and starts TimerCloseProcess.
' The tick of TimerAfterPCDMISStart later calls RestartAllTimers, which writes those flags back,
' reloads a pallet program if one was open, and calls MessungVorbereiten. TimerCopyBarcodeFromFile
' either reads the barcode file once or switches TimerMonitoringBarcodeFileExists on or off; each
' monitoring tick makes the menu item blink and calls StartBCRunWithFile unless AddOnIsRunning is
' set. The menu handlers toggle StartMitBarCodeActiv through ContextBarcodeActivate.
Option Explicit On
Option Strict On
Imports System.Drawing.Printing
Imports System.IO
Imports System.Reflection
Imports System.Runtime.Serialization.Formatters
Imports System.Runtime.Serialization.Formatters.Binary
Imports Microsoft.VisualBasic.CallType
Imports Microsoft.VisualBasic.FileIO
Imports Newtonsoft.Json


Partial Public Class FrmHaupt
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Counterpart of StopAllTimers: it clears the start counter and the restart flag, then gives
    ''' each timer back the Enabled state recorded in Timer. TimerCloseProcess,
    ''' TimerGrabPcdExecuteWindow and TimerAfterPCDMISStart are not in this list, so they are not
    ''' switched back on here.
    ''' </summary>
    Private Sub RestartAllTimers()
        Try
            APPSetting.PartProgramStartCounter = 0
            APPSetting.PCDLRNProcessRestart = False
            ' Setting Enabled to True starts a timer, and False leaves it stopped. The list must
            ' match the one in StopAllTimers field for field, or a timer would come back in the
            ' wrong state.
            TimerStarttimer.Enabled = Timer.Starttimer
                TimerProgrammAbbruchStarten.Enabled = Timer.ProgrammAbbruchStarten
                TimerMsgBoxUpdate.Enabled = Timer.MsgBoxUpdate
                TimerOIMitArgumentGestartet.Enabled = Timer.OIMitArgumentGestartet
                TimerEingabeFeldTimer.Enabled = Timer.EingabeFeldTimer
                TimerRahmenFarbeProzesseUmschalten.Enabled = Timer.RahmenFarbeProzesseUmschalten
                TimerMessAblaufStart.Enabled = Timer.MessAblaufStart
                TimerEventsStarter.Enabled = Timer.EventsStarter
                TimerProgrammAngehaltenEinfachlauf.Enabled = Timer.ProgrammAngehaltenEinfachlauf
                TimerProgrammEndeEinfachlauf.Enabled = Timer.ProgrammEndeEinfachlauf
                TimerProzesseGeschlossenEinfachlauf.Enabled = Timer.ProzesseGeschlossenEinfachlauf
                TimerBCProgrammStart.Enabled = Timer.BCProgrammStart
                TimerBCMessung.Enabled = Timer.BCMessung
                TimerBCFokus.Enabled = Timer.BCFokus
                TimerProgrammEndeMehrfachlauf.Enabled = Timer.ProgrammEndeMehrfachlauf
                TimerProzesseGeschlossenMehrfachlauf.Enabled = Timer.ProzesseGeschlossenMehrfachlauf
                TimerCopyBarcodeFromFile.Enabled = Timer.CopyBarcodeFromFile
                TimerProgrammEndePalettenlauf.Enabled = Timer.ProgrammEndePalettenlauf
                TimerProzesseGeschlossenPalettenlauf.Enabled = Timer.ProzesseGeschlossenPalettenlauf
                TimerLaufFreigabePalettenlauf.Enabled = Timer.LaufFreigabePalettenlauf
                TimerProgrammAngehalten.Enabled = Timer.ProgrammAngehalten
                TimerMonitoringBarcodeFileExists.Enabled = Timer.MonitoringBarcodeFileExists
                TimerProgrammLaufEnde.Enabled = Timer.ProgrammLaufEnde
                TimerTasteranzeigeMonitor.Enabled = Timer.TasteranzeigeMonitor
                TimerSetFilter.Enabled = Timer.SetFilter
                TimerBarcodeActiviert.Enabled = Timer.BarcodeActiviert
                TimerRunPartProgram.Enabled = Timer.RunPartProgram

                ' Reloads the program whose path StopAllTimers kept in TempPalettenProgramm. The
                ' one-second sleep only happens after a successful load and blocks the calling
                ' thread.
                If APPSetting.Lauftyp = "Palettenlauf" Then
                    If LoadRoutine(TempPalettenProgramm, False) Then
                        System.Threading.Thread.Sleep(1000)
                    End If
                End If
                ' Runs for every run type, and also when the pallet program could not be reloaded.
                MessungVorbereiten()
            Catch ex As Exception
                ' Only the stack trace is logged. Timers already switched on before the exception
                ' stay on, and the later steps are skipped.
                Mdl_ErrorLog.WriteError(ex.StackTrace)
            End Try
    End Sub




    ''' <summary>
    ''' Prepares for a restart of the measuring software. It snapshots every timer's Enabled state
    ''' into Timer before any timer is stopped, because stopping first would record all of them as
    ''' disabled. It then stops the timers, closes the pallet program if one is open, and starts
    ''' TimerCloseProcess last so that the stop loop does not catch it.
    ''' </summary>
    Private Sub StopAllTimers()
        'Muss als Lauftyp Palettelauf erkennen ob noch ein Programm gemessen wird und reagieren.

        Try

            ' PcdWillRestart is set before anything is stopped.
            PcdWillRestart = True

            ' Every timer snapshotted here must also be restored in RestartAllTimers, which reads
            ' these same Timer fields.
            Timer.Starttimer = TimerStarttimer.Enabled
            Timer.ProgrammAbbruchStarten = TimerProgrammAbbruchStarten.Enabled
            Timer.MsgBoxUpdate = TimerMsgBoxUpdate.Enabled
            Timer.OIMitArgumentGestartet = TimerOIMitArgumentGestartet.Enabled
            Timer.EingabeFeldTimer = TimerEingabeFeldTimer.Enabled

            '////////Rahmenfarben Prozesse/////////
            Timer.RahmenFarbeProzesseUmschalten = TimerRahmenFarbeProzesseUmschalten.Enabled
            '///////////////////////////////////////////////////
            Timer.MessAblaufStart = TimerMessAblaufStart.Enabled
            Timer.EventsStarter = TimerEventsStarter.Enabled

            '/////////Einfachlauf/////////
            Timer.ProgrammAngehaltenEinfachlauf = TimerProgrammAngehaltenEinfachlauf.Enabled
            Timer.ProgrammEndeEinfachlauf = TimerProgrammEndeEinfachlauf.Enabled
            Timer.ProzesseGeschlossenEinfachlauf = TimerProzesseGeschlossenEinfachlauf.Enabled
            '//////////////////////////////////////////////////////////////////////////////////////////
            Timer.BCProgrammStart = TimerBCProgrammStart.Enabled
            Timer.BCMessung = TimerBCMessung.Enabled
            Timer.BCFokus = TimerBCFokus.Enabled
            '/////////Mehrfachlauf/////////
            Timer.ProgrammEndeMehrfachlauf = TimerProgrammEndeMehrfachlauf.Enabled
            Timer.ProzesseGeschlossenMehrfachlauf = TimerProzesseGeschlossenMehrfachlauf.Enabled
            Timer.CopyBarcodeFromFile = TimerCopyBarcodeFromFile.Enabled

            '///////Palettenlauf////////////////////////////////////////////////////////////////////
            Timer.ProgrammEndePalettenlauf = TimerProgrammEndePalettenlauf.Enabled
            Timer.ProzesseGeschlossenPalettenlauf = TimerProzesseGeschlossenPalettenlauf.Enabled
            Timer.LaufFreigabePalettenlauf = TimerLaufFreigabePalettenlauf.Enabled
            '///////////////////////////////////////////////////////////////////////////////////////
            Timer.ProgrammAngehalten = TimerProgrammAngehalten.Enabled
            Timer.MonitoringBarcodeFileExists = TimerMonitoringBarcodeFileExists.Enabled
            Timer.ProgrammLaufEnde = TimerProgrammLaufEnde.Enabled
            Timer.TasteranzeigeMonitor = TimerTasteranzeigeMonitor.Enabled
            '//////////////////////////////////PCD//////////////////////////////////////////////////
            Timer.SetFilter = TimerSetFilter.Enabled
            Timer.BarcodeActiviert = TimerBarcodeActiviert.Enabled
            Timer.RunPartProgram = TimerRunPartProgram.Enabled

            ' Only Windows Forms timers registered in the form's components container are stopped.
            ' TimerGrabPcdExecuteWindow is stopped separately, and only if it exists.
            For Each tim As System.Windows.Forms.Timer In components.Components.OfType(Of System.Windows.Forms.Timer)()

                tim.Stop()

            Next

            ' The null-conditional call skips the stop when the timer object is Nothing.
            TimerGrabPcdExecuteWindow?.Stop()

            If APPSetting.Lauftyp = "Palettenlauf" Then

                ' The open program path is kept for RestartAllTimers to reload. After a successful
                ' close, the thread blocks in 200 ms steps and has no upper bound: it only goes on
                ' once both PCD_Events and Pcd_EventsMaschine are Nothing.
                TempPalettenProgramm = PCD.Part?.FullName

                ' The loop below runs when CloseRoutine reports success.
                If CloseRoutine(False) Then

                    Do

                        ' The loop always sleeps at least once. Because of AndAlso it ends as soon
                        ' as either PCD_Events or Pcd_EventsMaschine is Nothing.
                        Thread.Sleep(200)

                    Loop While PCD_Events IsNot Nothing AndAlso Pcd_EventsMaschine IsNot Nothing

                End If

            End If

            ' Execute buttons are disabled and the waiting form is shown while the process is
            ' being closed.
            EnableExecuteButtons(False)

            FrmWarten.Show()

            TimerCloseProcess.Start()

        Catch ex As Exception
            ' When an exception occurs, TimerCloseProcess is not started. Timers stopped before
            ' the failure stay stopped.
            WriteError(ex.StackTrace, True)
        End Try

    End Sub

    ''' <summary>
    ''' Scans the config lines for one starting with "[Bild]" and looks only at the next line. If
    ''' that line is a path with an extension to an existing file, it returns the image loaded from
    ''' it. For example, "[Bild]" followed by an existing "C:\a\b.png" returns that picture. A blank
    ''' next line, a missing file, or "[Bild]" as the last line returns Nothing. An exception is
    ''' logged and also gives Nothing.
    ''' </summary>
    Private Function GetBictureFromCFGFile(ByVal sFile As String) As Bitmap
        ' The name of this method, taken from the current stack frame and passed to
        ' GetFileContent.
        Dim procedureName As String = New StackTrace().GetFrame(0).GetMethod().Name
        Try
            Dim ReadedLine = GetFileContent(procedureName, sFile, Nothing)

            Dim ImageStart As Boolean = False
            For Each Zeile As String In ReadedLine
                ' StartsWith is case-sensitive here, so "[bild]" would not start the image
                ' section.
                If Zeile.StartsWith("[Bild]") Then
                    ImageStart = True
                    Continue For
                End If
                If ImageStart Then
                    If Path.HasExtension(Zeile) AndAlso File.Exists(Zeile) Then
                        Return CType(GetImageFromFile(Zeile), Bitmap)
                    Else
                        ' The first line after the header decides the result; any later lines are
                        ' never examined.
                        Exit For
                    End If
                End If
            Next
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace)
        End Try
        Return Nothing

    End Function

    ''' <summary>
    ''' Stops itself before calling RestartAllTimers, so each start of this timer restores the
    ''' timers once.
    ''' </summary>
    Private Sub TimerAfterPCDMISStart_Tick(sender As Object, e As EventArgs) Handles TimerAfterPCDMISStart.Tick
        Try
            If Me.InvokeRequired Then
                Me.Invoke(Sub() TimerAfterPCDMISStart.Stop())
            Else
                TimerAfterPCDMISStart.Stop()
            End If

            If Me.InvokeRequired Then
                Me.Invoke(Sub() RestartAllTimers())
            Else
                RestartAllTimers()
            End If
        Catch ex As Exception
            ' Stopped again on error so a failing restore is not retried at every interval.
            TimerAfterPCDMISStart.Stop()
            Mdl_ErrorLog.WriteError(ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' One-shot handler: it stops itself, then either reads the barcode file once (manual mode) or
    ''' toggles file monitoring.
    ''' </summary>
    Private Sub TimerCopyBarcodeFromFile_Tick(sender As Object, e As EventArgs) Handles TimerCopyBarcodeFromFile.Tick
        Try
            If Me.InvokeRequired Then
                Me.Invoke(Sub() TimerCopyBarcodeFromFile.Stop())
            Else
                TimerCopyBarcodeFromFile.Stop()
            End If

            ' In manual mode the file is read right away and the monitoring timer is left as it
            ' is.
            If APPSetting.StartBarcodeReadingByHand Then
                StartBCRunWithFile()
                Exit Sub
            End If

            ' Orange marks that monitoring has just been started and green-yellow that it has been
            ' stopped. While monitoring runs, its tick keeps swapping the two colours.
            If TimerMonitoringBarcodeFileExists.Enabled Then
                If Me.InvokeRequired Then
                    Me.Invoke(Sub()
                                  TimerMonitoringBarcodeFileExists.Stop()
                                  MenueBarcodeFileReadingActivate.BackColor = Color.GreenYellow
                              End Sub)
                Else
                    TimerMonitoringBarcodeFileExists.Stop() : MenueBarcodeFileReadingActivate.BackColor = Color.GreenYellow
                End If
            Else
                If Me.InvokeRequired Then
                    Me.Invoke(Sub()
                                  TimerMonitoringBarcodeFileExists.Start()
                                  MenueBarcodeFileReadingActivate.BackColor = Color.Orange
                              End Sub)
                Else
                    TimerMonitoringBarcodeFileExists.Start() : MenueBarcodeFileReadingActivate.BackColor = Color.Orange
                End If
            End If

        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Each tick swaps the menu item's colour between GreenYellow and Orange so it blinks while
    ''' monitoring. Any other colour is left unchanged.
    ''' </summary>
    Private Sub TimerMonitoringBarcodeFileExists_Tick(sender As Object, e As EventArgs) Handles TimerMonitoringBarcodeFileExists.Tick
        Try

            With MenueBarcodeFileReadingActivate
                Dim backCol = .BackColor
                Select Case True
                    Case backCol = Color.GreenYellow : .BackColor = Color.Orange
                    Case backCol = Color.Orange : .BackColor = Color.GreenYellow
                End Select
            End With

            ' AddOnIsRunning is True while StartBCRunWithFile runs the add-ons, so a tick arriving
            ' then does not start a second read. The return value is ignored.
            If Not AddOnIsRunning Then StartBCRunWithFile()
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace)
        End Try

    End Sub
    ''' <summary>
    ''' Starts the Barcode reading process with barcode taken from a file instead of received via manual text entry form Barcode reader
    ''' </summary>
    Private Function StartBCRunWithFile() As Boolean
        ' Name of this method, used as the caption of the access-error message box.
        Dim procedureName As String = New StackTrace().GetFrame(0).GetMethod().Name

        Try
            Dim BCdata As String = Nothing
            ' While a measurement is running nothing is read, the file stays, and the result is
            ' True.
            If APPSetting.WirdGemessen = False Then
                Dim IsTabForBarcodeReading As Boolean = False
                With RegisterKarten
                    ' Tab Lng.Registerkarten(1) always accepts a barcode. Tab (2) accepts one only
                    ' in list view, and tab (17) only when the pallet listing is selected. On any
                    ' other tab the file is left untouched.
                    Select Case .SelectedTab.Text
                        Case Lng.Registerkarten(1)
                            IsTabForBarcodeReading = True
                        Case Lng.Registerkarten(2)
                            IsTabForBarcodeReading = rbt_AnsichtListen.Checked
                        Case Lng.Registerkarten(17)
                            IsTabForBarcodeReading = rbtAuflistungPalettenlauf.Checked
                    End Select
                End With

                If (System.IO.File.Exists(APPSetting.BarcodeFileForReading)) AndAlso IsTabForBarcodeReading Then
                    ' If the file stays busy, True is returned without reading or deleting it, so
                    ' a later call can pick it up.
                    If WaitUntilFileNotInUse(APPSetting.BarcodeFileForReading) Then
                        Using sr As New System.IO.StreamReader(APPSetting.BarcodeFileForReading)
                            ' Only the first line is used as the barcode; an empty file leaves
                            ' BCdata as Nothing.
                            BCdata = sr.ReadLine()
                        End Using
                    Else
                        Return True
                    End If

                    AddOnIsRunning = True
                    If Me.InvokeRequired Then
                        Me.Invoke(Sub() RunAddOns(APPSetting.UseAddOns.UseAddOnAfterReceivedDataFromBarCodeReader.Use, APPSetting.UseAddOns.UseAddOnAfterReceivedDataFromBarCodeReader.ListOfUsedMethod, Lng.KommentareFuerMSGBOX(97), "After received data from barcode reader"))
                    Else
                        RunAddOns(APPSetting.UseAddOns.UseAddOnAfterReceivedDataFromBarCodeReader.Use, APPSetting.UseAddOns.UseAddOnAfterReceivedDataFromBarCodeReader.ListOfUsedMethod, Lng.KommentareFuerMSGBOX(97), "After received data from barcode reader")
                    End If

                    ' Reset after the add-ons so the monitoring tick may trigger the next read.
                    AddOnIsRunning = False
                    ' The file is deleted only if it still exists after the add-ons. WirdGemessen
                    ' is checked again because a measurement may have started meanwhile; only when
                    ' it has not does the text box receive the barcode.
                    If File.Exists(APPSetting.BarcodeFileForReading) Then
                        System.Threading.Thread.Sleep(20)
                        System.IO.File.Delete(APPSetting.BarcodeFileForReading)
                        If Not APPSetting.WirdGemessen Then tbxBarkodeStart.Text = BCdata
                    End If
                End If
            End If
            Return True
        Catch exAccess As UnauthorizedAccessException
            ' A temporary TopMost form owns the message box so the access error appears above
            ' other windows; the form is disposed right after.
            Using owner As New Form() With {.TopMost = True}
                MessageBox.Show(owner, exAccess.Message, procedureName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Using
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace)
        End Try

        ' Reached only through one of the exception handlers.
        Return False
    End Function

#Region "Barcodeunterstützung"

    ''' <summary>
    ''' A right click opens a one-item context menu, but only when the application is open and
    ''' barcode start and file reading are both enabled. The item text depends on whether monitoring
    ''' is running. The menu is cleared each time, so it never holds more than that item.
    ''' </summary>
    Private Sub MenueBarcodeFileReadingActivate_MouseDown(sender As Object, e As MouseEventArgs) Handles MenueBarcodeFileReadingActivate.MouseDown
        Try
            If APPSetting.APP_Open Then
                If e.Button = Windows.Forms.MouseButtons.Right Then

                    If APPSetting.StartMitBarCodeActiv AndAlso APPSetting.ReadBarcodeFromFile Then

                        taskmenu.Items.Clear()

                        Dim coItem As ToolStripMenuItem
                        If TimerMonitoringBarcodeFileExists.Enabled Then
                            coItem = New ToolStripMenuItem(Lng.Context(9))
                        Else
                            coItem = New ToolStripMenuItem(Lng.Context(8))
                        End If

                        taskmenu.Items.Add(coItem)
                        AddHandler coItem.Click, AddressOf MenueBarcodeFileReadingActivateDoubleClick
                        coItem.ForeColor = Color.Black

                        coItem.BackColor = Color.FromArgb(0, 151, 186)
                        coItem.Font = New Font("Open Sans", 12, FontStyle.Regular)
                        Dim Point As New Point
                        ' Places the menu near the right end of MenuLeiste: its width minus this
                        ' item's width plus 10, at the bar's top.
                        Point.X = MenuLeiste.Width - MenueBarcodeFileReadingActivate.Width + 10
                        Point.Y = MenuLeiste.Top

                        taskmenu.Show(MenuLeiste, Point)
                    End If
                End If
            End If

        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace)
        End Try
    End Sub

    Private Sub MenueBarcodeFileReadingActivate_Click(sender As Object, e As EventArgs) Handles MenueBarcodeFileReadingActivate.Click
        Try
            If APPSetting.APP_Open Then


                ' Lng.Menu(44) is chosen when barcode start is active and Lng.Menu(43) otherwise;
                ' these are the two texts ContextBarcodeActivate reacts to.
                Dim ToolTip_Text As String = If(APPSetting.StartMitBarCodeActiv, Lng.Menu(44), Lng.Menu(43))

                If Tool_Tip Is Nothing Then
                    With CType(sender, ToolStripMenuItem)
                        Dim contextMR_Rem As New ContextMenuStrip
                        contextMR_Rem.Items.Add(ToolTip_Text)
                        AddToolTip(.Owner, ToolTip_Text)
                    End With
                End If


                ' The toggle is driven by Tool_Tip's Tag. It takes effect only when that Tag's
                ' text equals one of the two menu texts.
                ContextBarcodeActivate(Tool_Tip?.Tag.ToString())

            End If

        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace)
        End Try
    End Sub


    ''' <summary>
    ''' Refreshes the tooltip on every hover so its text follows the current barcode state.
    ''' </summary>
    Private Sub MenueBarcodeFileReadingActivate_MouseHover(sender As Object, e As EventArgs) Handles MenueBarcodeFileReadingActivate.MouseHover
        Try
            If APPSetting.APP_Open Then

                With CType(sender, ToolStripMenuItem)
                    Dim ToolTip_Text As String = If(APPSetting.StartMitBarCodeActiv, Lng.Menu(44), Lng.Menu(43))
                    Dim contextMRRem As New ContextMenuStrip
                    contextMRRem.Items.Add(ToolTip_Text)
                    AddToolTip(.Owner, ToolTip_Text)
                End With

            End If

        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace)
        End Try
    End Sub

    Private Sub MenueBarcodeFileReadingActivate_MouseLeave(sender As Object, e As EventArgs) Handles MenueBarcodeFileReadingActivate.MouseLeave
        If (Tool_Tip IsNot Nothing) Then Tool_Tip.Active = False
    End Sub

    ''' <summary>
    ''' Passes the sender's string form on, so the toggle happens only when that string equals
    ''' Lng.Menu(43) or Lng.Menu(44).
    ''' </summary>
    Private Sub ContextBarcodeAktivieren_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ContextBarcodeActivate(sender.ToString)
    End Sub

    ''' <summary>
    ''' Flips StartMitBarCodeActiv and calls BarcodeAktivieren when s is one of the two menu texts
    ''' and changing it is allowed. It is allowed when Freigabe is set, when no settings password is
    ''' configured, or when BarCodeImmerWaehlbar is set. For example, with Freigabe False, a
    ''' password set and BarCodeImmerWaehlbar False, the setting stays unchanged and the
    ''' locked-settings info is shown instead. The tooltip is switched off and the barcode focus is
    ''' set for any input.
    ''' </summary>
    Private Sub ContextBarcodeActivate(ByVal s As String)
        Try
            Select Case s
                Case Lng.Menu(43), Lng.Menu(44)
                    If (Freigabe Or (APPSetting.EinstellungenPasswort = "") Or APPSetting.BarCodeImmerWaehlbar) Then

                        APPSetting.StartMitBarCodeActiv = Not APPSetting.StartMitBarCodeActiv
                        BarcodeAktivieren()
                    Else
                        InfoEinstellungenImGespaertenZustand()
                    End If
            End Select

            If (Tool_Tip IsNot Nothing) Then Tool_Tip.Active = False

            SetBarcodeFocusIfNeeded()

        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace)
        End Try
    End Sub


#End Region

End Class
