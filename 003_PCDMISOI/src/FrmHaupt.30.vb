Partial Public Class FrmHaupt
    Inherits System.Windows.Forms.Form

#Region "Menu"

    ''' <summary>
    ''' Opens the settings, which show the main window again when they close. Without release and
    ''' with a settings password set, only the locked-state message is shown.
    ''' </summary>
    Private Sub EinstellungenMenu_Click(sender As Object, e As EventArgs) Handles EinstellungenMenu.Click
        Try
            If Freigabe Or APPSetting.EinstellungenPasswort = "" Then
                FrmEinstellungen.Show()
                Me.Hide()
            Else
                InfoEinstellungenImGespaertenZustand()
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Lets the operator pick a part program and measures it as a single run, the same way a click
    ''' on a program's picture starts it.
    ''' </summary>
    Private Sub ProgrammStartenMenu_Click(sender As Object, e As EventArgs) Handles ProgrammStartenMenu.Click
        Try
            If APPSetting.WirdGemessen OrElse APPSetting.ProgrammAuswahlSperren Then Exit Sub
            Using dlg As New OpenFileDialog
                With dlg
                    .Filter = $"{Lng.SpeichernLadenMenu(3)} (*.prg)|*.PRG|{Lng.SpeichernLadenMenu(9)}|*.*"
                    .InitialDirectory = PfadPPStarten
                    .Multiselect = False
                    .FileName = ""
                    If .ShowDialog = DialogResult.OK AndAlso AlleProgrammeGeschlossen() Then
                        PfadPPStarten = Path.GetDirectoryName(.FileName) & "\"
                        APPSetting.ErsteVariablenEingabeUebernommen = False
                        FrmAnzeigeKurzReport.Close()
                        DelErKoFile()
                        APPSetting.ProgrammQuelle = .FileName
                        ProgrammVerzeichnis = .FileName
                        StartArt = "Manual-Singles"
                        APPSetting.WirdGemessen = True
                        MessungVorbereiten()
                    End If
                End With
            End Using
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub ListeLadenMenu_Click(sender As Object, e As EventArgs) Handles ListeLadenMenu.Click
        Try
            SchaltflaecheImportieren()
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub ImportMenu_Click(sender As Object, e As EventArgs) Handles ImportMenu.Click
        Try
            GuiDateiImport()
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' A new job empties the queue of the multiple run and forgets the loaded job file.
    ''' </summary>
    Private Sub NeuMenu_Click(sender As Object, e As EventArgs) Handles NeuMenu.Click
        Try
            GridEmpty()
            ResetLoadedList(dgvMessauftragMehrfachlauf)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub OeffnenMenu_Click(sender As Object, e As EventArgs) Handles OeffnenMenu.Click
        Try
            DefiniertenAblaufOeffnen()
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' The save dialog asks whether all rows or only the released ones are written to the .QMA.
    ''' </summary>
    Private Sub SpeichernMenu_Click(sender As Object, e As EventArgs) Handles SpeichernMenu.Click
        Try
            Using dlg As New FrmSpeichernMarkiert
                dlg.ShowDialog(Me)
            End Using
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub ImportierenMenu_Click(sender As Object, e As EventArgs) Handles ImportierenMenu.Click
        Try
            MessauftragImportieren()
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub ProgrammeAusOrdnerMenu_Click(sender As Object, e As EventArgs) Handles ProgrammeAusOrdnerMenu.Click
        Try
            ProgrammeAusOrdnerLaden()
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Measures the routine of the running multiple or pallet run again, as the restart button of
    ''' the abort window does.
    ''' </summary>
    Private Sub MenuStartMessungErneut_Click(sender As Object, e As EventArgs) Handles MenuStartMessungErneut.Click
        Try
            If Not MessauftragLaeuft Then Exit Sub
            If APPSetting.Lauftyp <> "Palettenlauf" Then LaufStatusFarbeEinschalten()
            TimerMessAblaufStart.Start()
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

#End Region

#Region "Mehrfachlauf"

    Private Sub But_MessungStarten_Click(sender As Object, e As EventArgs) Handles but_MessungStarten.Click
        Try
            APPSetting.ErsteVariablenEingabeUebernommen = False
            FrmVariableEinzelUndMehrfachlaufEinrichten.Opacity = 1
            MehrfachlaufMessungStart()
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub But_PPHinzu_Click(sender As Object, e As EventArgs) Handles but_PPHinzu.Click
        Try
            Dim result As Boolean = PPHinzufuegen()
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub DgvMessauftragMehrfachlauf_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvMessauftragMehrfachlauf.CellClick
        MessauftragEintragFormatieren(sender, e)
    End Sub

    Private Sub BtClearList_Click(sender As Object, e As EventArgs) Handles BtClearList.Click
        Try
            If APPSetting.WirdGemessen Then Exit Sub
            GridEmpty()
            ResetLoadedList(dgvMessauftragMehrfachlauf)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub BtClearLocked_Click(sender As Object, e As EventArgs) Handles BtClearLocked.Click
        MehrfachlaufZeilenEntfernen(True)
    End Sub

    Private Sub BtClearUnlocked_Click(sender As Object, e As EventArgs) Handles BtClearUnlocked.Click
        MehrfachlaufZeilenEntfernen(False)
    End Sub

    ''' <summary>
    ''' Removes the queued routines that are locked (FarbeNichtMessen) or, with gesperrt False, the
    ''' released ones, and numbers the rest again. An emptied queue is reset like a new job.
    ''' </summary>
    Private Sub MehrfachlaufZeilenEntfernen(gesperrt As Boolean)
        Try
            If APPSetting.WirdGemessen Then Exit Sub
            With dgvMessauftragMehrfachlauf
                .SuspendLayout()
                For i As Integer = .RowCount - 2 To 0 Step -1
                    If .Rows(i).IsNewRow Then Continue For
                    If (.Rows(i).DefaultCellStyle.ForeColor = APPSetting.FarbeNichtMessen) = gesperrt Then
                        .Rows.RemoveAt(i)
                    End If
                Next
                .ResumeLayout()
                If .RowCount <= 1 Then
                    GridEmpty()
                Else
                    GridNummerieren()
                End If
            End With
            ResetLoadedList(dgvMessauftragMehrfachlauf)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

#End Region

#Region "Einzellauf Filter"

    ''' <summary>
    ''' Typing in the filter box restarts TimerSetFilter, so the list is filtered once the input
    ''' pauses. Clearing the box from code does not reload the list.
    ''' </summary>
    Private Sub Tbx_PPFilter_TextChanged(sender As Object, e As EventArgs) Handles tbx_PPFilter.TextChanged
        Try
            If tbx_PPFilter.Focused Then
                TimerSetFilter.Stop()
                TimerSetFilter.Start()
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub Tbx_PPFilter_Click(sender As Object, e As EventArgs) Handles tbx_PPFilter.Click
        tbx_PPFilter.SelectAll()
    End Sub

    ''' <summary>
    ''' Reloads the single-run list with the filter text as FilterKrit, matched against the field
    ''' chosen in CbSearchBy.
    ''' </summary>
    Private Sub TimerSetFilter_Tick(sender As Object, e As EventArgs) Handles TimerSetFilter.Tick
        Try
            TimerSetzen(TimerSetFilter, False)
            FilterKrit = tbx_PPFilter.Text
            ListeWirdGeladen = True
            SchaltflaecheEinzelllaufLaden()
            ListeWirdGeladen = False
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub CbSearchBy_MouseHover(sender As Object, e As EventArgs) Handles CbSearchBy.MouseHover
        Try
            If CbSearchBy.Items.Count > 0 Then
                CbSearchBy.DropDownWidth = DropDownWidth(CbSearchBy)
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

#End Region

#Region "Barcode"

    ''' <summary>
    ''' Each scanned character restarts TimerBCProgrammStart, so the program is looked up once the
    ''' scan is complete. Emptying the box starts nothing and drops a start still pending.
    ''' </summary>
    Private Sub TbxBarkodeStart_TextChanged(sender As Object, e As EventArgs) Handles tbxBarkodeStart.TextChanged
        Try
            TimerBCProgrammStart.Stop()
            If Not String.IsNullOrEmpty(tbxBarkodeStart.Text) Then
                TimerBCProgrammStart.Start()
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

#End Region

#Region "Messablauf"

    ''' <summary>
    ''' One-shot: each start of the timer prepares and starts the next routine.
    ''' </summary>
    Private Sub TimerMessAblaufStart_Tick(sender As Object, e As EventArgs) Handles TimerMessAblaufStart.Tick
        Try
            TimerSetzen(TimerMessAblaufStart, False)
            MessungVorbereiten()
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Started by MessungVorbereiten for each place of a pallet run, after the routine copy was
    ''' loaded. It sets the place's offsets and variables in the routine and starts it.
    ''' </summary>
    Private Sub TimerLaufFreigabePalettenlauf_Tick(sender As Object, e As EventArgs) Handles TimerLaufFreigabePalettenlauf.Tick
        Try
            TimerSetzen(TimerLaufFreigabePalettenlauf, False)
            If Not APPSetting.WirdGemessen Then Exit Sub
            ' On the first place the operator enters the values of all places in the pallet
            ' variables dialog; closing it with OK does the steps below and starts the routine. A
            ' multi-pallet run has had its values entered in FrmVariablesMultiPallet.
            If APPSetting.FirstFicturePlace AndAlso Not If(MultiPallet?.Use, False) Then
                Dim position As New ClsRectangle With {.Left = Left, .Top = Top, .Width = Width, .Height = Height}
                Call New FrmVariablePalettenlaufEinrichten(APPSetting.ProgrammQuelle, ProgrammVerzeichnis, position).ShowDialog()
                Exit Sub
            End If
            StarteinstellungenPalettenlauf()
            MdlPreparePallet.PalettenVariablenImProgrammErsetzen()
            LaufTypUndBarcodeStringVariableschreiben()
            ProgrammStart()
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Polls until the active part program has a machine and binds its events; the timer then
    ''' stops itself. Elapsed runs on a thread-pool thread.
    ''' </summary>
    Private Sub TimerActivateMachineEvents_Elapsed(sender As Object, e As System.Timers.ElapsedEventArgs) Handles TimerActivateMachineEvents.Elapsed
        Try
            Dim machine = PCD.App?.ActivePartProgram?.ActiveMachine
            If machine IsNot Nothing Then
                DirectCast(sender, System.Timers.Timer).Stop()
                Pcd_EventsMaschine = machine
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

#End Region

#Region "Remote Panel"

    ''' <summary>
    ''' Each remote panel button takes its caption label along when it is shown or hidden.
    ''' </summary>
    Private Sub RemotePanelButtons_VisibleChanged(sender As Object, e As EventArgs) Handles butCancel.VisibleChanged, butContinue.VisibleChanged, butEraseHit.VisibleChanged, butPause.VisibleChanged, butStop.VisibleChanged
        Try
            Dim but As Button = DirectCast(sender, Button)
            Select Case True
                Case but Is butCancel
                    LblCancel.Visible = but.Visible
                Case but Is butContinue
                    LblContinue.Visible = but.Visible
                Case but Is butEraseHit
                    LblEraseHit.Visible = but.Visible
                Case but Is butPause
                    LblPause.Visible = but.Visible
                Case but Is butStop
                    LblStop.Visible = but.Visible
            End Select
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

#End Region

#Region "Close Contextform"

    Private Sub FrmHaupt_LostFocus(sender As Object, e As EventArgs) Handles Me.LostFocus
        CloseForm(My.Forms.FrmContext)
    End Sub

#End Region

End Class
