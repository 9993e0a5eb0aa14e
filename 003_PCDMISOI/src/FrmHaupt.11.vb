Imports System.IO
Imports System.Threading
Imports PCDLRN
Imports PCDMIS_OI.MdlMessages

Partial Public Class FrmHaupt
    Inherits System.Windows.Forms.Form

#Region "Eingabefeld"
    ''' <summary>
    ''' Greys out step-back and continue while PCD.ModeDCC is true, and enables them with their
    ''' coloured images otherwise. The identical branch runs through Invoke when called off the UI
    ''' thread, because Windows Forms controls may only be changed on the thread that created them.
    ''' </summary>
    Private Sub EnableEraseAndContinueBtn()
        Try
            If InvokeRequired Then
                Invoke(Sub()
                           If PCD.ModeDCC Then
                               butEraseHit.Enabled = False
                               butEraseHit.BackgroundImage = My.Resources.StepBackGrey
                               butContinue.Enabled = False
                               butContinue.BackgroundImage = My.Resources.PlayGray
                           Else
                               butEraseHit.Enabled = True
                               butEraseHit.BackgroundImage = My.Resources.StepBack
                               butContinue.Enabled = True
                               butContinue.BackgroundImage = My.Resources.Play
                           End If
                       End Sub)
            Else
                If PCD.ModeDCC Then
                    butEraseHit.Enabled = False
                    butEraseHit.BackgroundImage = My.Resources.StepBackGrey
                    butContinue.Enabled = False
                    butContinue.BackgroundImage = My.Resources.PlayGray
                Else
                    butEraseHit.Enabled = True
                    butEraseHit.BackgroundImage = My.Resources.StepBack
                    butContinue.Enabled = True
                    butContinue.BackgroundImage = My.Resources.Play
                End If
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

#End Region

#Region "ButtonFunctions"

#End Region

    ''' <summary>
    ''' If a PC-DMIS message box is pending, this button answers it with No instead of erasing a
    ''' hit. The reference is cleared afterwards even when the box has no No button, so the next
    ''' click erases a hit again.
    ''' </summary>
    Private Sub ButEraseHit_Click(sender As Object, e As EventArgs) Handles butEraseHit.Click

        Try
            Select Case PCD_MessageBox Is Nothing
                Case True
                    ' The null-conditional calls make this a no-op when no part program or
                    ' execution window 1 is available.
                    PCD.Part?.GetExecutionWindow(1)?.EraseHit()
                Case Else
                    If PCD_MessageBox.HasButton(ENUM_BUTTON_TYPE.BUTTON_TYPE_NO) Then
                        PCD_MessageBox.PressButton(ENUM_BUTTON_TYPE.BUTTON_TYPE_NO)
                    End If
                    PCD_MessageBox = Nothing
            End Select
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try

    End Sub


    Private Sub ButContinue_Click(sender As Object, e As EventArgs) Handles butContinue.Click
        ContinueRun()
    End Sub
    Private Sub ButStop_Click(sender As Object, e As EventArgs) Handles butStop.Click
        StopRun()
    End Sub
    ''' <summary>
    ''' The form is minimised before cancelling, through Invoke when off the UI thread. CancelRun
    ''' itself then runs on the calling thread.
    ''' </summary>
    Private Sub ButCancel_Click(sender As Object, e As EventArgs) Handles butCancel.Click
        Try
            If InvokeRequired Then
                Invoke(Sub()
                           Me.WindowState = FormWindowState.Minimized
                       End Sub)
            Else
                Me.WindowState = FormWindowState.Minimized
            End If
            CancelRun()
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Blinks the comment box: each tick swaps the background between StartFarbe and Bisque. The
    ''' new background, with black and white as candidates, goes to AdjustColor, which chooses the
    ''' text colour.
    ''' </summary>
    Private Sub TimerEingabeFeldTimer_Tick(sender As Object, e As EventArgs) Handles TimerEingabeFeldTimer.Tick
        Try
            If StartFarbe = tbxMeinKommentar.BackColor Then
                tbxMeinKommentar.BackColor = Color.Bisque
            Else
                tbxMeinKommentar.BackColor = StartFarbe
            End If
            tbxMeinKommentar.ForeColor = AdjustColor(tbxMeinKommentar.BackColor, Color.Black, Color.White)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Enter in the focused comment box acts like the Continue button. While an input dialog is
    ''' pending, that submits the typed text.
    ''' </summary>
    Private Sub TbxMeinKommentar_KeyDown(sender As Object, e As KeyEventArgs) Handles tbxMeinKommentar.KeyDown
        Try
            If (tbxMeinKommentar.Focused) Then
                If e.KeyData = Keys.Enter Then
                    ContinueRun()
                End If
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Nothing happens until APPSetting.APP_Open is true. The window state is stored only while no
    ''' probe dialog exists, so the minimising done by TimerTasteranzeigeMonitor_Tick does not
    ''' overwrite it. Position and size are saved only while the window is in
    ''' FormWindowState.Normal, so a minimised or maximised window keeps the last normal bounds.
    ''' </summary>
    Private Sub Frm_Haupt_SizeChanged(sender As Object, e As EventArgs) Handles Me.SizeChanged, Me.Move
        Try
            If APPSetting.APP_Open Then
                If Not APPSetting.ProbeDialogExists Then
                    APPSetting.APP_WindowState = Me.WindowState
                End If
                If Me.WindowState = FormWindowState.Normal Then
                    APPSetting.APP_Left = Me.Left
                    APPSetting.APP_Top = Me.Top
                    APPSetting.APP_Width = Me.Width
                    APPSetting.APP_Height = Me.Height
                End If
                ' Grid sizes and image zoom are recomputed on every size change once the
                ' application is open.
                GridBreiteSetzen()
                BildZoomen()
            End If

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub
    ''' <summary>
    ''' Polls for QuitOI.dat in APPAdresse. When the file appears, it is deleted before Close so the
    ''' request is consumed only once.
    ''' </summary>
    Private Sub TimerOIMitArgumentGestartet_Tick(sender As Object, e As EventArgs) Handles TimerOIMitArgumentGestartet.Tick
        Try
            If IO.File.Exists($"{APPAdresse}QuitOI.dat") Then
                Kill($"{APPAdresse}QuitOI.dat")
                Close()
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Resizes the grids. The rows and columns of dgvFictureAssignment are resized as well, but
    ''' only on the tab whose caption equals Lng.Registerkarten(17) and only while that grid is
    ''' visible.
    ''' </summary>
    Private Sub GridBreiteSetzen()
        Try
            GridBreiteHoeheSetzen()
            If RegisterKarten.SelectedTab.Text.Equals(Lng.Registerkarten(17)) AndAlso dgvFictureAssignment.Visible Then SizeRowsColsFictureAssignment()
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub
    ''' <summary>
    ''' This form stays hidden while FrmAnzeigeBildPalette is shown.
    ''' </summary>
    Private Sub Pic_Teil_Click(sender As Object, e As EventArgs) Handles pic_Teil.Click
        Try
            Me.Hide()
            FrmAnzeigeBildPalette.Show()
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub
    ''' <summary>
    ''' Each tick toggles MnuFlash, which makes it flash. On error the timer is stopped, so the same
    ''' failure is not logged on every tick.
    ''' </summary>
    Private Sub TimerBarcodeActiviert_Tick(sender As Object, e As EventArgs) Handles TimerBarcodeActiviert.Tick
        Try
            MnuFlash.Visible = Not MnuFlash.Visible 'Если это она мелькает
        Catch ex As Exception
            TimerBarcodeActiviert.Stop()
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub



    ''' <summary>
    ''' Each tick asks FensterInDenVordergrund about the window titled Lng.KommentareFuerMSGBOX(84)
    ''' and stores the answer in APPSetting.ProbeDialogExists. The form is minimised while that
    ''' window exists, and Frm_Haupt_SizeChanged reads the same flag.
    ''' </summary>
    Private Sub TimerTasteranzeigeMonitor_Tick(sender As Object, e As EventArgs) Handles TimerTasteranzeigeMonitor.Tick
        Try
            APPSetting.ProbeDialogExists = FensterInDenVordergrund(Lng.KommentareFuerMSGBOX(84)) 'Wenn einTaster aktiv wird auch einen Eingabe wählen.
            If APPSetting.ProbeDialogExists Then
                Me.WindowState = FormWindowState.Minimized
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Saves the list of the selected tab, identified by comparing its caption with
    ''' Lng.Registerkarten entries 1, 2 and 17. Any other tab does nothing. Each branch first clears
    ''' its list-changed flag, then saves and runs the matching Schaltflaeche routine.
    ''' </summary>
    Private Sub ListeSpeichern_Click(sender As Object, e As EventArgs) Handles ListeSpeichernMenu.Click
        Try
            Dim tb As String = RegisterKarten.SelectedTab.Text
            If tb = Lng.Registerkarten(1) Then
                GeladeneListeGeaendert = False
                ' On the single-run tab the program filter is emptied before the list is saved.
                tbx_PPFilter.Text = Nothing
                ListeSpeichernEinzell()
                SchaltflaecheEinzelllaufSpeichern()
            ElseIf tb = Lng.Registerkarten(2) Then
                GeladeneListeListeGeaendert = False
                ListenListeSpeichernMehrfachlauf()
                SchaltflaecheListenListeSpeichern()
            ElseIf tb = Lng.Registerkarten(17) Then
                GeladenePalettenlaufProgrammListeGeaendert = False
                ListeSpeichernPalettenlauf()
                SchaltflaechePalettenprogrammListeSpeichern()
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub


    ''' <summary>
    ''' Refreshes PCD.Part from the active part program. If there is no full name, it asks for a
    ''' .PRG file starting in PfadPPStarten and remembers the chosen folder with a trailing
    ''' backslash. Once a name is known, this form is hidden and a FrmConfigurator for that file is
    ''' shown. A cancelled file dialog changes nothing.
    ''' </summary>
    Private Sub KonfigurierenMenu_Click(sender As Object, e As EventArgs) Handles KonfigurierenMenu.Click
        Try
            PCD.Part = PCD.App?.ActivePartProgram
            Dim myFullName As String = PCD.Part?.FullName
            If String.IsNullOrEmpty(myFullName) Then
                Using dlg As New OpenFileDialog
                    With dlg
                        .Filter = $"{Lng.SpeichernLadenMenu(3)} (*.prg)|*.PRG|{Lng.SpeichernLadenMenu(9)}|*.*"
                        .InitialDirectory = PfadPPStarten
                        .Multiselect = False
                        .FileName = ""
                        If .ShowDialog = DialogResult.OK Then
                            myFullName = .FileName
                            PfadPPStarten = Path.GetDirectoryName(.FileName) & "\"
                        End If
                    End With
                End Using
            End If

            If Not String.IsNullOrEmpty(myFullName) Then
                Me.Hide()
                Dim configurator As New FrmConfigurator(myFullName)
                configurator.Show()
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Unlike ListeSpeichern_Click, this runs only the Schaltflaeche routines and clears the
    ''' changed flag after them. On the pallet tab it also resets the Ctrl multiselection.
    ''' </summary>
    Private Sub ListenSpeichernMenu_Click(sender As Object, e As EventArgs) Handles ListenSpeichernMenu.Click
        Try
            Dim tb As String = RegisterKarten.SelectedTab.Text
            If tb = Lng.Registerkarten(1) Then
                SchaltflaecheEinzelllaufSpeichern()
                GeladeneListeGeaendert = False
            ElseIf tb = Lng.Registerkarten(2) Then
                SchaltflaecheListenListeSpeichern()
                GeladeneListeListeGeaendert = False
            ElseIf tb = Lng.Registerkarten(17) Then
                SchaltflaechePalettenprogrammListeSpeichern()
                GeladenePalettenlaufProgrammListeGeaendert = False
                PressMultiselection.CTRLPresed = False
                PressMultiselection.StartPos = -1
                PressMultiselection.EndPos = -1
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    'First button by Pallet = Run Pallet
    Private Sub Lbl_AusgewaehltesProgramm_MouseDown(sender As Object, e As MouseEventArgs) Handles lbl_AusgewaehltesProgramm.MouseDown
        ' Right button only; the left button on BtLoadRoutine leads to the same routine.
        If e.Button = MouseButtons.Right Then
            LoadPalletRoutine()
        End If
    End Sub
    ''' <summary>
    ''' Shows the loaded program's file name, without folder or extension, in place of {0} in
    ''' Lng.Registerkarten(60). For example, "C:\P\Part7.prg" gives "Part7". Texts of three
    ''' characters or fewer leave the label unchanged, but StartPictureShowed is still reset.
    ''' </summary>
    Private Sub Lbl_AusgewaehltesProgramm_TextChanged(sender As Object, e As EventArgs) Handles lbl_AusgewaehltesProgramm.TextChanged
        Try
            Dim aPP As Label = sender
            If LblCurrentPallet.InvokeRequired Then
                LblCurrentPallet.Invoke(Sub() Lbl_AusgewaehltesProgramm_TextChanged(sender, e))
                Exit Sub
            End If
            StartPictureShowed = False
            If aPP.Text.Length > 3 Then
                Dim newText As String = Path.GetFileNameWithoutExtension(aPP.Text)
                LblCurrentPallet.Text = Lng.Registerkarten(60).Replace("{0}", newText)
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub BtLoadRoutine_MouseDown(sender As Object, e As MouseEventArgs) Handles BtLoadRoutine.MouseDown
        If e.Button = MouseButtons.Left Then
            LoadPalletRoutine()
        End If
    End Sub

    ''' <summary>
    ''' RoutineIsLoaded is true while loading and reset on both exits. Selection runs only when
    ''' APPSetting.ProgrammAuswahlSperren is off, with intX set to -1 first. After a successful
    ''' selection, StartArt becomes "Manual-Pallet" and the fixture view may open. When all four
    ''' start conditions hold, the pallet run starts at once and the method returns, skipping the
    ''' image and barcode step.
    ''' </summary>
    Private Sub LoadPalletRoutine()
        Try
            RoutineIsLoaded = True
            If Not APPSetting.ProgrammAuswahlSperren Then
                intX = -1
                If ProgrammFuerPaletteAuswahl(Nothing, True) Then
                    StartArt = "Manual-Pallet"
                    ' When MultiPallet is Nothing, MultiPallet?.Use = False evaluates to Nothing,
                    ' which If treats as false. So both shortcuts need a MultiPallet object that
                    ' is not in use.
                    If APPSetting.NachLadenVomProgrammZuVorrichtungWechseln AndAlso MultiPallet?.Use = False AndAlso Not dgvFictureAssignment.Visible Then
                        ShowFixstureView()
                    End If
                    If MultiPallet?.Use = False AndAlso APPSetting.ShowImageAfterLoadRoutine AndAlso MRManuelLoaded AndAlso APPSetting.BestaetigungBeiPPStartManuellOhneBestaetigungPalettenlauf Then
                        RoutineIsLoaded = False
                        StartPalletManual()
                        Exit Sub
                    End If
                End If
            End If
            ' With multi-pallet use the picture box is emptied. Otherwise, including when
            ' MultiPallet is Nothing, SetBarcodeFocusIfNeeded runs.
            If MultiPallet?.Use Then
                PbImage.Image = Nothing
            Else
                SetBarcodeFocusIfNeeded()
            End If
            RoutineIsLoaded = False
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' The button background image follows its Enabled state.
    ''' </summary>
    Private Sub BtLoadRoutine_EnabledChanged(sender As Object, e As EventArgs) Handles BtLoadRoutine.EnabledChanged, but_PPHinzu.EnabledChanged
        Dim UpDown As Button = DirectCast(sender, Button)
        ButtonBackGroundImage(UpDown)
    End Sub
    'Show SingleMRImage by MouseClick
    Private Sub DgvMessauftragListenPalettenlauf_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles dgvMessauftragListenPalettenlauf.CellMouseClick
        ' Clicks on the header row are ignored.
        If e.RowIndex < 0 Then Exit Sub
        ' A single click passes true only when double-click start is off, and the double-click
        ' handler passes the setting itself. So exactly one of the two gestures carries true.
        LoadMRbyMouseClickPallet(Not APPSetting.ProgrammMitDoppelklickStarten, e)
    End Sub

    Private Sub DgvMessauftragListenPalettenlauf_CellMouseDoubleClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles dgvMessauftragListenPalettenlauf.CellMouseDoubleClick
        If e.RowIndex < 0 Then Exit Sub
        LoadMRbyMouseClickPallet(APPSetting.ProgrammMitDoppelklickStarten, e)
    End Sub

    Private Sub DgvMessauftragListenPalettenlauf_CellMouseDown(sender As Object, e As DataGridViewCellMouseEventArgs) Handles dgvMessauftragListenPalettenlauf.CellMouseDown

        Try
            If e.RowIndex <> -1 Then
                Dim DGV As DataGridView = DirectCast(sender, DataGridView)
                DGV.AllowUserToDeleteRows = Freigabe
                ' GewaehlteZeile must be set here, because LoadMRbyMouseClickPallet reads the
                ' routine path from this row.
                GewaehlteZeile = e.RowIndex

                Select Case e.Button
                    ' The click and double-click handlers load the routine; mouse-down does not.
                    Case MouseButtons.Left
                        LoadMRbyMouseClickPallet(False, e)
                    Case MouseButtons.Right
                        ' Right-clicking a data column (index above 0) opens the entry editor.
                        ' This requires a release or an empty settings password.
                        Select Case e.ColumnIndex > 0
                            Case True
                                If Freigabe Or APPSetting.EinstellungenPasswort = "" Then
                                    GestartetAus = "Barcode_PalettenlaufListe"
                                    ListeEintragEinrichten(sender, {e.RowIndex, e.ColumnIndex}, False)
                                Else
                                    InfoEinstellungenImGespaertenZustand()
                                End If
                            Case Else
                                ' Right-clicking the row header (column -1) shows the part image
                                ' for that row. Column 0 does nothing on right-click.
                                If e.ColumnIndex = -1 Then
                                    PicWithRMClick = True
                                    Select Case e.ColumnIndex
                                        Case Else
                                            KeineSchaltflaechen = True
                                            Bildanzeigen(sender, e.RowIndex)
                                    End Select
                                End If
                        End Select
                End Select
            End If

            ChangeFirstCaption = False
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try

    End Sub

End Class
