' Runs the end-of-run sequence of the main form once a measurement routine finishes. Polling
' timers wait until AlleProcesseGeschlossen reports true, showing and refreshing a window that
' lists the processes still open. When everything has closed, they hand over to a "processes
' closed" follow-up timer for the current run mode. For pallet runs, that follow-up marks the
' finished place in the grid with a colour image for its result, stores the result for a
' multi-pallet, and calls PalletEndAction to start the next place or finish the pallet. The
' pollers share MsgboxAngezeigt and the old and current open-process lists, so the window is
' rebuilt only when that list changes. DeleteMrData separately removes the local side files and
' extra files of a routine copy.
Imports System.Threading
Imports System.IO
Imports System.Resources
Imports System.Diagnostics
Imports PCDLRN
Imports PCDMIS_OI.Mdl_Language
Imports System.Xml.Serialization
Imports PCDMIS_OI.Utils
Imports System.Timers

Partial Public Class FrmHaupt
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Removes the side files of a local routine copy. Each mrData entry is appended to mrName
    ''' without its extension, so "D:\Loc\P1.prg" with ".CAD" gives "D:\Loc\P1.CAD". A side file
    ''' whose path equals sourceRoutine's path with that same extension is left alone.
    ''' </summary>
    Private Sub DeleteMrData(ByVal mrName As String, ByVal mrData As List(Of String), Optional sourceRoutine As String = Nothing)
        ' The method name is used only as the caption of the access-denied message box.
        Dim method As String = New StackTrace().GetFrame(0).GetMethod().Name
        Try

            If String.IsNullOrEmpty(mrName) Then Exit Sub
            Dim fileName As String = Path.GetFileNameWithoutExtension(mrName)
            Dim directoryName As String = Path.GetDirectoryName(mrName)
            ' The extensions are concatenated directly, so each mrData entry must carry its own
            ' leading dot or suffix.
            Dim localDirectory As String = $"{directoryName}\{fileName}"

            Dim xmlEx As String = ".MiniRoutines.xml"
            For Each fileEx As String In mrData
                Dim localFile As String = localDirectory & fileEx
                ' If sourceRoutine is Nothing, Path.ChangeExtension returns Nothing and the Equals
                ' test below is false, so every existing side file is processed. Equals is ordinal
                ' and case-sensitive, so the same path in different letter case does not count as
                ' the source.
                Dim sourceFile As String = Path.ChangeExtension(sourceRoutine, fileEx)
                If File.Exists(localFile) AndAlso Not localFile.Equals(sourceFile) Then

                    Try
                        ' Extensions ending in "^" or "~" get their attributes reset to normal
                        ' first, so a read-only flag cannot block the move or delete.
                        If fileEx.EndsWith("^") Or fileEx.EndsWith("~") Then SetAttr(localFile, vbNormal)

                        ' The mini-routine XML is moved instead of deleted, overwriting any file
                        ' next to APPSetting.ProgrammQuelle with that routine's name. For example,
                        ' source "S:\Prg\P1.prg" gives "S:\Prg\P1.MiniRoutines.xml". If the local
                        ' file already is that target, Continue For skips the delete.
                        If localFile.EndsWith(xmlEx) Then
                            Dim sourceDirecotry As String
                            Dim sourceFilename As String
                            Dim sourceFile_Inside_sourceDirectory As String
                            sourceDirecotry = Path.GetDirectoryName(APPSetting.ProgrammQuelle)
                            sourceFilename = Path.GetFileNameWithoutExtension(APPSetting.ProgrammQuelle)
                            sourceFile_Inside_sourceDirectory = Path.Combine(sourceDirecotry, $"{sourceFilename}{xmlEx}")
                            If Not localFile.Equals(sourceFile_Inside_sourceDirectory) Then My.Computer.FileSystem.MoveFile(localFile, sourceFile_Inside_sourceDirectory, True) Else Continue For
                        End If

                        ' After a move the file is gone, so only files that were not moved are
                        ' deleted here. A failure on one file is logged and the loop goes on with
                        ' the next extension.
                        If File.Exists(localFile) Then File.Delete(localFile)
                    Catch ex As Exception
                        Mdl_ErrorLog.WriteError(ex.StackTrace, False, False)
                    End Try
                End If
            Next

            ' If ExtraFiles is Nothing, the null-conditional yields Nothing, which this If treats
            ' as false.
            If APPSetting.MessungMitLokalerProgrammKopie AndAlso ExtraFiles?.Items.Count > 0 Then

                Dim fileName_ExtraFiles As String = Path.GetFileName(ExtraFiles.ForRoutine)
                Dim name As String = Path.GetFileName(If(sourceRoutine, mrName))
                ' Extra files are cleaned only when ForRoutine's file name equals that of
                ' sourceRoutine, or of mrName when no source is given. The comparison uses file
                ' names only and is case-sensitive.
                If fileName_ExtraFiles.Equals(name) Then
                    For Each item As Item In ExtraFiles.Items
                        ' Each item's local counterpart is looked up by its bare file or folder
                        ' name inside the routine's directory. Folders are deleted recursively.
                        Dim extraFile As String = Path.Combine(directoryName, Path.GetFileName(item.Path))
                        Select Case MdlDGV.IsDirectory(item.Path)
                            Case True
                                Dim folder As String = Path.Combine(directoryName, Path.GetFileName(item.Path))
                                If Directory.Exists(folder) Then Directory.Delete(folder, True)
                            Case False
                                If File.Exists(extraFile) Then File.Delete(extraFile)
                        End Select
                    Next
                End If
            End If

        Catch ex As UnauthorizedAccessException
            ' DefaultDesktopOnly shows the box on the active desktop without an owner form. All
            ' other errors are only logged.
            MessageBox.Show(ex.Message, method, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Closes the process window, using Invoke when called off the UI thread, as happens from
    ''' TimerEndProgram. Nothing happens if the window's handle was never created, and any error is
    ''' ignored.
    ''' </summary>
    Private Sub ClosePrcForm()
        Try
            Dim prcForm As FrmAnzeigeDerProzesse = My.Forms.FrmAnzeigeDerProzesse
            ' If prcForm is Nothing, the null-conditional gives Nothing, which If treats as False.
            If prcForm?.IsHandleCreated Then
                If prcForm.InvokeRequired Then
                    ' Invoke runs Close on the window's own thread and blocks until it returns.
                    prcForm.Invoke(Sub() prcForm.Close())
                Else
                    prcForm.Close()
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Polls after a single run. The timer stops on entry and is restarted only in the False
    ''' branch, so ticks never overlap and polling repeats until everything has closed.
    ''' </summary>
    Private Sub TimerProgrammEndeEinfachlauf_Tick(sender As Object, e As EventArgs) Handles TimerProgrammEndeEinfachlauf.Tick
        Try
            TimerSetzen(TimerProgrammEndeEinfachlauf, False)
            Dim erg As Boolean
            erg = AlleProcesseGeschlossen()
            Select Case erg
                Case False
                    ' The window is rebuilt only on the first failed check, or when the
                    ' open-process list differs from the one last shown. MsgboxAngezeigt and the
                    ' old list carry this across ticks and are shared by all pollers.
                    If (MsgboxAngezeigt = False) Or (AlteListeDerNichtGeschlossenenProzesse <> ListeDerNichtGeschlossenenProzesse) Then
                        MsgboxAngezeigt = True
                        AlteListeDerNichtGeschlossenenProzesse = ListeDerNichtGeschlossenenProzesse
                        If Not IsNothing(PCD.Part.OldBasic) Then AnzahlDerOOTMerkmale = PCD.Part.OldBasic.GetDimOutTol()
                        FrmAnzeigeDerProzesse.Show()
                        TimerRahmenFarbeProzesseUmschalten.Enabled = True
                        With FrmAnzeigeDerProzesse.lbxProzesse
                            Dim list As New List(Of String)
                            ' Each semicolon-separated segment becomes one row; an empty segment,
                            ' e.g. from a trailing ";", becomes an empty row. Filling between
                            ' BeginUpdate and EndUpdate repaints the list once.
                            list = ListeDerNichtGeschlossenenProzesse.Split(";").ToList
                            .BeginUpdate()
                            .Items.Clear()
                            .Items.AddRange((From itm In list Select itm).ToArray)
                            .EndUpdate()
                        End With
                    End If
                    TimerSetzen(TimerProgrammEndeEinfachlauf, True)
                ' Resetting the shared state lets the next run show the window again. The blinking
                ' stops and the single-run follow-up timer takes over.
                Case True
                    ClosePrcForm()
                    ListeDerNichtGeschlossenenProzesse = ""
                    MsgboxAngezeigt = False
                    TimerRahmenFarbeProzesseUmschalten.Enabled = False
                    TimerSetzen(TimerProzesseGeschlossenEinfachlauf, True)
            End Select
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Same polling as the single-run tick; on completion it also resets the progress bar to 0.
    ''' </summary>
    Private Sub TimerProgrammEndeMehrfachlauf_Tick(sender As Object, e As EventArgs) Handles TimerProgrammEndeMehrfachlauf.Tick
        Try
            TimerSetzen(TimerProgrammEndeMehrfachlauf, False)
            Dim erg As Boolean
            erg = AlleProcesseGeschlossen()
            Select Case erg
                Case False
                    If (MsgboxAngezeigt = False) Or (AlteListeDerNichtGeschlossenenProzesse <> ListeDerNichtGeschlossenenProzesse) Then
                        MsgboxAngezeigt = True
                        AlteListeDerNichtGeschlossenenProzesse = ListeDerNichtGeschlossenenProzesse
                        If Not IsNothing(PCD.Part.OldBasic) Then AnzahlDerOOTMerkmale = PCD.Part.OldBasic.GetDimOutTol()
                        FrmAnzeigeDerProzesse.Show()
                        TimerRahmenFarbeProzesseUmschalten.Enabled = True
                        With FrmAnzeigeDerProzesse.lbxProzesse
                            Dim list As New List(Of String)
                            list = ListeDerNichtGeschlossenenProzesse.Split(";").ToList
                            .BeginUpdate()
                            .Items.Clear()
                            .Items.AddRange((From itm In list Select itm).ToArray)
                            .EndUpdate()
                        End With
                    End If
                    TimerSetzen(TimerProgrammEndeMehrfachlauf, True)
                Case True
                    ClosePrcForm()
                    ListeDerNichtGeschlossenenProzesse = ""
                    MsgboxAngezeigt = False
                    TimerRahmenFarbeProzesseUmschalten.Enabled = False
                    TimerSetzen(TimerProzesseGeschlossenMehrfachlauf, True)
                    ValueSetzen(PP_Fortschritt, 0)
            End Select
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    'Die Palette erst wechseln wenn alle Prozesse geschlossen sind
    Private Sub TimerProgrammEndePalettenlauf_Tick(sender As Object, e As EventArgs) Handles TimerProgrammEndePalettenlauf.Tick
        Try
            ' Pallet variant of the same polling. It reads OldBasic through PCD.Part?. so a
            ' Nothing part only skips the out-of-tolerance refresh.
            TimerSetzen(TimerProgrammEndePalettenlauf, False)
            Dim erg As Boolean
            erg = AlleProcesseGeschlossen()
            Select Case erg
                Case False
                    If (MsgboxAngezeigt = False) Or (AlteListeDerNichtGeschlossenenProzesse <> ListeDerNichtGeschlossenenProzesse) Then
                        MsgboxAngezeigt = True
                        AlteListeDerNichtGeschlossenenProzesse = ListeDerNichtGeschlossenenProzesse
                        If Not PCD.Part?.OldBasic Is Nothing Then AnzahlDerOOTMerkmale = PCD.Part.OldBasic.GetDimOutTol()
                        FrmAnzeigeDerProzesse.Show()
                        TimerRahmenFarbeProzesseUmschalten.Enabled = True
                        With FrmAnzeigeDerProzesse.lbxProzesse
                            Dim list As New List(Of String)
                            list = ListeDerNichtGeschlossenenProzesse.Split(";").ToList
                            .BeginUpdate()
                            .Items.Clear()
                            .Items.AddRange((From itm In list Select itm).ToArray)
                            .EndUpdate()
                        End With
                    End If
                    TimerSetzen(TimerProgrammEndePalettenlauf, True)
                Case True
                    ClosePrcForm()
                    ListeDerNichtGeschlossenenProzesse = ""
                    MsgboxAngezeigt = False
                    TimerRahmenFarbeProzesseUmschalten.Enabled = False
                    TimerSetzen(TimerProzesseGeschlossenPalettenlauf, True)
            End Select
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Variant for any run mode, driven by a System.Timers.Timer. UI work goes through Me.Invoke,
    ''' which blocks this thread until the form has updated.
    ''' </summary>
    Private Sub TimerEndProgram_Tick(sender As Object, e As EventArgs) Handles TimerEndProgram.Elapsed
        Try
            ' Stopped first because a System.Timers.Timer keeps raising Elapsed by default
            ' (AutoReset true) while this tick runs.
            TimerEndProgram.Stop()
            Dim erg As Boolean
            erg = AlleProcesseGeschlossen()
            Select Case erg
                Case False
                    If (MsgboxAngezeigt = False) Or (AlteListeDerNichtGeschlossenenProzesse <> ListeDerNichtGeschlossenenProzesse) Then
                        MsgboxAngezeigt = True
                        AlteListeDerNichtGeschlossenenProzesse = ListeDerNichtGeschlossenenProzesse
                        If Not PCD.Part?.OldBasic Is Nothing Then AnzahlDerOOTMerkmale = PCD.Part.OldBasic.GetDimOutTol()
                        Me.Invoke(New MethodInvoker(Sub()
                                                        FrmAnzeigeDerProzesse.Show()
                                                        TimerRahmenFarbeProzesseUmschalten.Enabled = True
                                                        With FrmAnzeigeDerProzesse.lbxProzesse
                                                            Dim list As New List(Of String)
                                                            list = ListeDerNichtGeschlossenenProzesse.Split(";").ToList
                                                            .BeginUpdate()
                                                            .Items.Clear()
                                                            .Items.AddRange((From itm In list Select itm).ToArray)
                                                            .EndUpdate()
                                                        End With
                                                    End Sub))
                    End If
                    ' A fresh 3000 ms timer replaces the old one, and WithEvents rebinds this
                    ' handler to it, so polling continues every 3 seconds.
                    TimerEndProgram = New System.Timers.Timer With {
                        .Interval = 3000}
                    TimerEndProgram.Start()
                Case True
                    ClosePrcForm()
                    ListeDerNichtGeschlossenenProzesse = ""
                    MsgboxAngezeigt = False
                    TimerSetzen(TimerRahmenFarbeProzesseUmschalten, False)
                    ' The follow-up timer is chosen by the run-mode string. Any other Lauftyp
                    ' value starts none, so the sequence stops here.
                    Select Case APPSetting.Lauftyp
                        Case "Einfachlauf"
                            TimerSetzen(TimerProzesseGeschlossenEinfachlauf, True)
                        Case "Mehrfachlauf"
                            TimerSetzen(TimerProzesseGeschlossenMehrfachlauf, True)
                            ValueSetzen(PP_Fortschritt, 0)
                        Case "Palettenlauf"
                            TimerSetzen(TimerProzesseGeschlossenPalettenlauf, True)
                    End Select
            End Select
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Pallet follow-up once all processes have closed. It stops its own timer, so each start runs
    ''' it once.
    ''' </summary>
    Private Sub TimerProzesseGeschlossenPalettenlauf_Tick(sender As Object, e As EventArgs) Handles TimerProzesseGeschlossenPalettenlauf.Tick
        Dim method As String = New StackTrace().GetFrame(0).GetMethod().Name
        Try
            TimerSetzen(TimerProzesseGeschlossenPalettenlauf, False)
            If APPSetting.KurzberichtAnzeigen And PartTerminationType = 1 Then AnzeigeVorbereiten()
            ' Everything below, including the move to the next place, runs only while a
            ' measurement is in progress.
            If APPSetting.WirdGemessen Then
                If APPSetting.FicturePlaceResetPalettenlauf Then
                    PCD_Events = Nothing
                    Pcd_EventsMaschine = Nothing
                    Dim pos = MeasurePlace(APPSetting.AktuellerLaufPalette)
                    Dim relPath As String = APPSetting.FolderAlleUserEinstellungen & "Files\PalletPictures\"
                    If Not PCD.Part?.OldBasic Is Nothing Then AnzahlDerOOTMerkmale = PCD.Part.OldBasic.GetDimOutTol()
                    ' A Row or Col of -1 from MeasurePlace means no grid cell, and then no image
                    ' or stored result is written.
                    If pos.Row > -1 And pos.Col > -1 Then
                        Dim result As Boolean = False
                        ' Without a warning limit, the image is red if any characteristic is out
                        ' of tolerance and green otherwise. With a limit, Good is green, Critical
                        ' yellow and OOT red. Example: an empty WarnGrenze with 2 OOT
                        ' characteristics gives "...PalletPictures\red.png". Any other Result
                        ' leaves relPath as just the folder.
                        Select Case String.IsNullOrEmpty(APPSetting.WarnGrenze)
                            Case True
                                Select Case AnzahlDerOOTMerkmale > 0
                                    Case True
                                        relPath += "red.png"
                                    Case False
                                        relPath += "green.png"
                                End Select
                            Case False
                                Select Case APPSetting.Result
                                    Case EnumResult.Good
                                        relPath += "green.png"
                                    Case EnumResult.Critical
                                        relPath += "yellow.png"
                                    Case EnumResult.OOT
                                        relPath += "red.png"
                                End Select
                        End Select
                        ' The grid belongs to the UI thread, so the image is set through Invoke
                        ' when this code runs elsewhere.
                        Select Case Me.InvokeRequired
                            Case True
                                Me.Invoke(Sub() result = MdlDGV.ShowImageFromFile(dgvFictureAssignment, pos.Col, pos.Row, relPath, -1))
                            Case False
                                result = MdlDGV.ShowImageFromFile(dgvFictureAssignment, pos.Col, pos.Row, relPath, -1)
                        End Select

                        If MultiPallet.Use AndAlso Not MultiPallet.CurPallet Is Nothing Then
                            ' AktuellerLaufPalette counts from 1 and Place from 0, so run 3 writes
                            ' Place(2). The whole pallet is then written back to its JSON file.
                            MultiPallet.CurPallet.Place.Item(APPSetting.AktuellerLaufPalette - 1).Result = APPSetting.Result
                            Utils.Mdl_JsonHandling.ModifyJsonFile(MultiPallet.FilePath, MultiPallet.CurPallet)
                        End If
                    End If
                    If APPSetting.ProgrammkopieAnlegen Then ProgrammkopieSpeichern()

                    ProgrammVerzeichnis = ""
                    AktuelleWerteUebernahme()
                    Mdl_SettingsRegistry.LokaleVariableSpeichern()
                End If
                ' The progress reset and PalletEndAction run whenever measuring is active, whether
                ' or not the place-reset branch ran.
                ValueSetzen(PP_Fortschritt, 0)
                If DebugMode Then Mdl_ErrorLog.WriteLogFile($"PRC: {method}; Pallet Places = {If(PalletPlaces IsNot Nothing, String.Join("; ", PalletPlaces), "Nothing")}", NameOf(TimerProzesseGeschlossenPalettenlauf_Tick))
                PalletEndAction()
            End If
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Decides what follows a finished pallet place: start the next place, or finish the pallet. It
    ''' re-invokes itself on the UI thread when called elsewhere, so all control access below runs
    ''' there.
    ''' </summary>
    Private Sub PalletEndAction()
        Try
            Dim last As Integer
            If Me.InvokeRequired Then
                Me.Invoke(Sub() PalletEndAction())
            Else
                Dim placeUse As Boolean?
                If MultiPallet.Use AndAlso (Not MultiPallet?.CurPallet Is Nothing) Then
                    ' last is the 0-based index of the last place with Use set; LastOrDefault
                    ' gives 0 when none is used. Example: Use = True, False, True, False gives
                    ' last = 2, so the pallet ends after run 3.
                    last = Enumerable.Range(0, MultiPallet.CurPallet.Place.Count).Where(Function(i) MultiPallet.CurPallet.Place(i).Use).LastOrDefault
                    ' End of a multi-pallet. If more pallets are queued, measuring stops and
                    ' TimerMultiPallet takes over, and one start is given back when
                    ' ShutDownCounter is above 0. Temporary pallet data is removed either way.
                    If APPSetting.AktuellerLaufPalette = last + 1 Then
                        NachDemLetztenProgrammlaufPalettenlauf()
                        butPause.Visible = False
                        APPSetting.MessungImPalettenlaufAngehalten = False
                        butPause.BackgroundImage = My.Resources.Anhalten
                        tbx_AnzahlDerTeile.Focus()
                        If Pallets?.Count > 0 Then
                            If APPSetting.ShutDownCounter > 0 Then APPSetting.PartProgramStartCounter -= 1
                            APPSetting.WirdGemessen = False
                            TimerMultiPallet.Enabled = True
                        End If
                        PalletRun.Mdl_MultiPalletHelper.RemovePalletTempData(MultiPallet.CurPallet, False)
                    Else
                        ' If PalletPlaces is Nothing, placeUse and PalletPlaces?(0) are both
                        ' Nothing and the condition is false. So a new place is taken only from a
                        ' non-empty list whose first entry is at least 0; otherwise the run number
                        ' stays and measuring still restarts.
                        placeUse = PalletPlaces?.Count > 0
                        If (placeUse Is Nothing OrElse placeUse) AndAlso PalletPlaces?(0) > -1 Then
                            APPSetting.AktuellerLaufPalette = PalletPlaces(0)
                            tbx_AktuellerLauf.Text = APPSetting.AktuellerLaufPalette
                            SchowTitle()
                        End If
                        TimerMessAblaufStart.Enabled = True
                    End If
                    ' Exit Sub keeps the single-pallet logic below from also running for a
                    ' multi-pallet.
                    Exit Sub
                End If

                ' Single pallet: below AnzahlProgramme the next place starts, at it the pallet is
                ' finished, and above it nothing happens.
                If APPSetting.AktuellerLaufPalette < AnzahlProgramme Then
                    placeUse = PalletPlaces?.Count > 0
                    If (placeUse Is Nothing OrElse placeUse) AndAlso PalletPlaces?(0) > -1 Then
                        APPSetting.AktuellerLaufPalette = PalletPlaces(0)
                        tbx_AktuellerLauf.Text = APPSetting.AktuellerLaufPalette
                        SchowTitle()
                    End If
                    TimerMessAblaufStart.Enabled = True
                ElseIf APPSetting.AktuellerLaufPalette = AnzahlProgramme Then
                    NachDemLetztenProgrammlaufPalettenlauf()
                    butPause.Visible = False
                    APPSetting.MessungImPalettenlaufAngehalten = False
                    butPause.BackgroundImage = My.Resources.Anhalten
                    ' The barcode input gets focus only when configured and no multi-pallet is in
                    ' use; otherwise the part-count box gets it.
                    If APPSetting.AufBarCodeFokusSetzen AndAlso Not MultiPallet?.Use = True Then
                        BCAktivieren()
                    Else
                        tbx_AnzahlDerTeile.Focus()
                    End If
                End If

            End If
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub


    ''' <summary>
    ''' A System.Timers.Timer, so its Elapsed event runs on a thread-pool thread rather than the UI
    ''' thread. No SynchronizingObject is set in this code. Because the field is WithEvents,
    ''' assigning a new instance moves the Handles binding to that instance.
    ''' </summary>
    Private WithEvents TimerEndProgram As System.Timers.Timer
End Class
