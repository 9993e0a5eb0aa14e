' Runs a queue of pallets one after another and manages the barcode start field and a button
' tooltip. StartMultiPalletRun puts the indices of usable pallets into Pallets and enables
' TimerMultiPallet. Each tick takes the head index and hands that pallet to PrepareMultiPalletRun.
' That method loads its files and settings and calls RunMultiPallet, which starts
' TimerMessAblaufStart. APPSetting.WirdGemessen is the shared guard: while it is True, ticks start
' no pallet and the barcode routines leave the controls alone.
Imports System.IO
Imports System.Threading.Thread
Imports System.Drawing
Imports System.Threading
Imports PCDMIS_OI.PalletRun
Imports PCDMIS_OI.PalletRun.Multi


Partial Public Class FrmHaupt
    Inherits System.Windows.Forms.Form

#Region "Deklarationen"

#End Region

#Region "To one or more Pallets"

#Region "Run"

    ''' <summary>
    ''' Rebuilds Pallets from scratch. A pallet with no used place has its temp data removed and is
    ''' never queued. For example, with three pallets where only 0 and 2 have a used place, Pallets
    ''' becomes {0, 2}.
    ''' </summary>
    Private Sub StartMultiPalletRun()

        Try

            FrmWarten.Show()
            Dim _APGeschlossen = AlleProgrammeGeschlossen()
            BereicheVorMessungSperren()

            Pallets = New List(Of Integer)

            For iPallet = 0 To MultiPallet.Pallets.Count - 1
                Dim SelPallet = MultiPallet.Pallets(iPallet)
                If SelPallet.Place.Any(Function(x) x.Use) Then Pallets.Add(iPallet) _
                Else RemovePalletTempData(SelPallet, False)
            Next

            ' The first pallet starts on the next timer tick, not here, so the wait form and the
            ' locked areas are in place before any work begins.
            TimerMultiPallet.Enabled = True

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)

        End Try

    End Sub

    ''' <summary>Loops over all used pallets.</summary>
    ''' <param name="sender">Timer: TimerMultiPallet.</param>
    ''' <param name="e">EventArgs: Variable for System.EventArgs.</param>
    Private Sub TimerMultiPallet_Tick(sender As Object, e As EventArgs) Handles TimerMultiPallet.Tick

        Dim aTimer = DirectCast(sender, System.Windows.Forms.Timer)
        Try
            ' The timer is switched off at the start of every tick, so each enabling processes at
            ' most one pallet. It is switched on again below when a routine is missing, or by
            ' PrepareMultiPalletRun when preparation fails.
            aTimer.Enabled = False

            ' If Pallets is Nothing, the null-conditional gives Nothing and the If treats it as
            ' False. A running measurement also blocks the tick, so a second pallet cannot start
            ' over the first.
            If Pallets?.Count > 0 AndAlso Not APPSetting.WirdGemessen Then
                If Not FrmWarten?.IsHandleCreated Then
                    FrmWarten.Show()
                End If

                ' The queue is worked from its head. RemoveAt at the end drops the index whatever
                ' the outcome, so each pallet is tried once. An exception thrown before that point
                ' leaves the index in place for the next enabling.
                Dim iPallet = Pallets(0)
                ChangePallet(DgvMultiPallet, iPallet)
                Dim SelPallet = MultiPallet.Pallets(iPallet)
                If File.Exists(SelPallet.Routine) Then
                    If PrepareMultiPalletRun(SelPallet) Then
                        ' Start and scan codes are recalculated only after the run was prepared
                        ' and started.
                        RecalculateStartAndScanCodes(SelPallet)
                    End If
                Else
                    If FrmWarten?.IsHandleCreated Then
                        FrmWarten.Close()
                    End If
                    InfoProgrammNichtGefunden(SelPallet.Routine)
                    ' The count still includes the current pallet. With Pallets = {0, 2} and
                    ' routine 0 missing, 2 > 1 re-enables the timer, and RemoveAt leaves {2}
                    ' before that tick runs on the UI thread. With only one entry left, the areas
                    ' are released instead.
                    If Pallets.Count > 1 Then aTimer.Enabled = True Else BereicheNachMessungFreigeben()
                End If

                Pallets.RemoveAt(0)
            End If

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try

    End Sub

    ''' <summary>
    ''' Returns True only when the files were copied, PalettenLaufVorbereiten succeeded and the run
    ''' was started. If copying fails, the areas are released and the queue is not resumed. If
    ''' preparation fails, the pallet's temp data is removed and the timer is re-enabled while
    ''' entries remain.
    ''' </summary>
    Private Function PrepareMultiPalletRun(ByVal pallet As ClsPallets) As Boolean

        Try
            'Spannplätze mit Teilen (Programme)
            If InvokeRequired Then Invoke(Function() PrepareMultiPalletRun(pallet))

            With GesetzteParameterAmMessauftragStartPalettenlauf
                .StartPlatz = tbx_AktuellerLauf.Text
                .AnzahlDerTeile = tbx_AnzahlDerTeile.Text
            End With

            ' Here the part count is the number of used places and the program count is all
            ' places. For example, 6 places with 4 used gives 4 and 6. RunMultiPallet later
            ' recomputes both.
            AnzahlDerTeile = pallet.Place.Where(Function(x) x.Use).Count
            StartSpannplatz = tbx_AktuellerLauf.Text
            AnzahlProgramme = pallet.Place.Count
            DefinierteAnzahlDerProgramme = AnzahlProgramme

            APPSetting.ProgrammQuelle = lbl_AusgewaehltesProgramm.Text
            MitTasterkombinationGestartet = True
            APPSetting.FirstFicturePlace = True
            PalettenLaufErstesProgramm = True
            ' Setting WirdGemessen here stops further ticks and the barcode handlers before any
            ' file is touched.
            APPSetting.WirdGemessen = True
            MessauftragLaeuft = True
            PalletComplited = True

            PPcopie = pallet.Routine
            ProgrammVerzeichnis = pallet.Routine
            ' The cfg and val files are read first. The counts, offsets and current run are then
            ' copied from the text boxes as they stand after that.
            CfgDateiLesen(pallet.CfgFile)
            ValDateiLesen(pallet.TempValFile.Name, True)
            APPSetting.Anzahl_X = tbx_SpannplatzRichtungAnzahlDerVersaetze.Text
            APPSetting.Anzahl_Y = tbx_ReihenRichtungAnzahlDerVersaetze.Text
            APPSetting.Offset_X = tbx_SpannplatzRichtungOffset.Text
            APPSetting.Offset_Y = tbx_ReihenRichtungOffset.Text
            APPSetting.AktuellerLaufPalette = tbx_AktuellerLauf.Text

            'Datei kopieren
            WerteAnzeigen()
            If CopyMultiPalletFiles(pallet) Then
                If PalettenLaufVorbereiten() Then 'und mit dem Laufen beginnen
                    RunMultiPallet()
                    Return True
                Else
                    ' Bereiche freigeben
                    NachDemLetztenProgrammlaufPalettenlauf()
                    RemovePalletTempData(MultiPallet.CurPallet, False)
                    If FrmWarten?.IsHandleCreated Then
                        FrmWarten.Close()
                    End If
                    ' Pallets still holds the current index at this point, because the tick
                    ' removes it after this method returns. On the last pallet the timer is
                    ' therefore re-enabled too, and the next tick finds an empty queue.
                    If Pallets?.Count > 0 Then
                        APPSetting.WirdGemessen = False
                        TimerMultiPallet.Enabled = True
                    End If
                End If
            Else
                If FrmWarten?.IsHandleCreated Then
                    FrmWarten.Close()
                End If
                BereicheNachMessungFreigeben()
            End If

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try

        ' Every path except a successful start ends here, including exceptions.
        Return False

    End Function

    Private Sub RunMultiPallet()

        ' The two grids are cleared and the start values copied on the UI thread, either through
        ' Invoke or directly, because the controls belong to that thread.
        Try
            If InvokeRequired Then
                Invoke(Sub()
                           With GesetzteParameterAmMessauftragStartPalettenlauf
                               .StartPlatz = tbx_AktuellerLauf.Text
                               .AnzahlDerTeile = tbx_AnzahlDerTeile.Text
                           End With
                           'messauftrag
                           dgvMessauftragPalettenlaufVariablenShow.Rows.Clear()
                           dgvMessauftragPalettenlaufBereiche.Rows.Clear()

                       End Sub)
            Else
                With GesetzteParameterAmMessauftragStartPalettenlauf
                    .StartPlatz = tbx_AktuellerLauf.Text
                    .AnzahlDerTeile = tbx_AnzahlDerTeile.Text
                End With
                'messauftrag
                dgvMessauftragPalettenlaufVariablenShow.Rows.Clear()
                dgvMessauftragPalettenlaufBereiche.Rows.Clear()
            End If

            ShowPallets()

            Try
                ' The automation object is created only when none is held yet. Any failure is
                ' swallowed, so the run continues with PCD.App possibly still Nothing, and the ?.
                ' then leaves PCD.Parts as Nothing.
                If PCD.App Is Nothing Then PCD.App = GetObject("", "PCDLRN.Application")
                PCD.Parts = PCD.App?.PartPrograms
            Catch ex As Exception
            End Try

            'Plätze nicht ändern
            BereicheVorMessungSperren()

            AnzahlDerTeile = MultiPallet.CurPallet.Place.Count
            StartSpannplatz = Val(tbx_AktuellerLauf.Text)
            ' The program count becomes the last place number: start place 3 with 5 places gives 3
            ' + 5 − 1 = 7. Val yields 0 for non-numeric text, which would give 4.
            AnzahlProgramme = StartSpannplatz + AnzahlDerTeile - 1
            DefinierteAnzahlDerProgramme = AnzahlProgramme

            APPSetting.ProgrammQuelle = lbl_AusgewaehltesProgramm.Text
            APPSetting.FirstFicturePlace = True
            MessauftragLaeuft = True
            APPSetting.WirdGemessen = True
            PalettenLaufErstesProgramm = True

            ' The measurement sequence timer is started on the UI thread, so its ticks run there.
            If Me.InvokeRequired Then
                Invoke(Sub()
                           TimerMessAblaufStart.Start()
                       End Sub)
            Else
                TimerMessAblaufStart.Start()
            End If

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try

    End Sub

#End Region

#End Region

#Region "Wait form"

    ''' <summary>Task A: Starts the wait form.</summary>
    Sub Task_A()

        ' Application.Run starts a message loop for the topmost wait form and blocks the calling
        ' thread until that form closes.
        FrmWait = New FrmWarten() With {.TopMost = True}
        Application.Run(FrmWait)

    End Sub

#End Region

#Region "Barcode"

    ''' <summary>
    ''' Does nothing before the form is loaded or while measuring. Only three tabs are handled; on
    ''' any other tab the controls keep their state. On the two list tabs, the barcode box and menu
    ''' are hidden unless the list view option is checked, and the box is focused and the menu
    ''' highlighted only when barcode start is active.
    ''' </summary>
    Private Sub ObjekteFuerBarcodeAktivieren()
        Try
            If Not FormIsLoaded Then Return
            If Not APPSetting.WirdGemessen Then

                ' Tabs are matched by their caption text, so this relies on the Lng texts
                ' equalling the tab captions.
                Select Case RegisterKarten.SelectedTab.Text

                    Case Lng.Registerkarten(1)
                        tbxBarkodeStart.Visible = APPSetting.StartMitBarCodeActiv
                        MenueBarcodeFileReadingActivate.Visible = True

                    Case Lng.Registerkarten(2)
                        Select Case rbt_AnsichtListen.Checked
                            Case True
                                tbxBarkodeStart.Visible = APPSetting.StartMitBarCodeActiv
                                MenueBarcodeFileReadingActivate.Visible = True
                                If APPSetting.StartMitBarCodeActiv Then
                                    tbxBarkodeStart.Focus()
                                    MenueBarcodeFileReadingActivate.BackColor = Color.GreenYellow
                                End If
                            Case False
                                tbxBarkodeStart.Visible = False
                                MenueBarcodeFileReadingActivate.Visible = False
                        End Select

                    Case Lng.Registerkarten(17)
                        Select Case rbtAuflistungPalettenlauf.Checked
                            Case True
                                tbxBarkodeStart.Visible = APPSetting.StartMitBarCodeActiv
                                MenueBarcodeFileReadingActivate.Visible = True
                                If APPSetting.StartMitBarCodeActiv Then
                                    tbxBarkodeStart.Focus()
                                    MenueBarcodeFileReadingActivate.BackColor = Color.GreenYellow
                                End If
                            Case False
                                tbxBarkodeStart.Visible = False
                                MenueBarcodeFileReadingActivate.Visible = False
                        End Select

                End Select

            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try

    End Sub

    ''' <summary>
    ''' Switches the current tab to its list view and puts the focus into the barcode box. On the
    ''' pallet tab this happens only when MultiPallet.Use is False, and only if barcode start is
    ''' active. Afterwards AufProcessFocusSetzen is called with the window title.
    ''' </summary>
    Private Sub BCAktivieren()
        Try
            If Not APPSetting.WirdGemessen Then

                Select Case RegisterKarten.SelectedTab.Text

                    Case Lng.Registerkarten(1)
                        tbxBarkodeStart.Focus()

                    Case Lng.Registerkarten(2)
                        rbt_AnsichtListen.Checked = True
                        If rbt_AnsichtListen.Checked Then
                            tbxBarkodeStart.Focus()
                        End If

                    Case Lng.Registerkarten(17)
                        If Not MultiPallet.Use Then
                            rbtAuflistungPalettenlauf.Checked = True
                            If rbtAuflistungPalettenlauf.Checked Then
                                If APPSetting.StartMitBarCodeActiv Then
                                    tbxBarkodeStart.Visible = True
                                    MenueBarcodeFileReadingActivate.Visible = True
                                    MenueBarcodeFileReadingActivate.BackColor = Color.GreenYellow
                                    tbxBarkodeStart.Focus()
                                End If
                            End If
                        End If

                End Select

                AufProcessFocusSetzen(Me.Text)

            End If

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub BarkodeStartGotFocus(sender As Object, e As EventArgs) Handles tbxBarkodeStart.GotFocus
        Try
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try

    End Sub

    ''' <summary>
    ''' Leaving the barcode box stops the barcode timer and hides the flash menu item.
    ''' </summary>
    Private Sub Tbx_BarkodeStart_Leave(sender As Object, e As EventArgs) Handles tbxBarkodeStart.Leave
        Try
            TimerBarcodeActiviert.Stop()
            MnuFlash.Visible = False
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub SprungInBarcodeBereichMenu_Click(sender As Object, e As EventArgs) Handles SprungInBarcodeBereichMenu.Click
        Try
            ' The barcode status is set before activation, because BCAktivieren reads
            ' StartMitBarCodeActiv on the pallet tab.
            SetBCStatusBeforeSwitch()
            BCAktivieren()
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub SprungInBarcodeBereich2_Click(sender As Object, e As EventArgs) Handles SprungInBarcodeBereichMenu2.Click
        Try
            SetBCStatusBeforeSwitch()
            BCAktivieren()
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' On the two list tabs, an unchecked list option sets StartMitBarCodeActiv to False; in every
    ''' other case the value stays as it was. The context menu entry is then updated with the menu
    ''' text.
    ''' </summary>
    Private Sub SetBCStatusBeforeSwitch()
        Try
            If Not APPSetting.WirdGemessen Then

                Select Case RegisterKarten.SelectedTab.Text

                    Case Lng.Registerkarten(1)
                        APPSetting.StartMitBarCodeActiv = APPSetting.StartMitBarCodeActiv

                    Case Lng.Registerkarten(2)
                        Select Case rbt_AnsichtListen.Checked
                            Case False
                                APPSetting.StartMitBarCodeActiv = rbt_AnsichtListen.Checked
                            Case True
                                APPSetting.StartMitBarCodeActiv = APPSetting.StartMitBarCodeActiv
                        End Select

                    Case Lng.Registerkarten(17)
                        Select Case rbtAuflistungPalettenlauf.Checked
                            Case False
                                APPSetting.StartMitBarCodeActiv = rbtAuflistungPalettenlauf.Checked
                            Case True
                                APPSetting.StartMitBarCodeActiv = APPSetting.StartMitBarCodeActiv
                        End Select

                End Select

                ContextBarcodeActivate(Lng.Menu(43))
            End If

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

#End Region

    Private Sub ButStartPalletRun_MouseMove(sender As Object, e As MouseEventArgs) Handles butStartPalletRun.MouseMove
        Try
            Dim labelText = Lng.Registerkarten(16)

            'Distance between labels and button
            Dim bSender = DirectCast(sender, ToolStripStatusLabel)
            Dim textWidth As Size
            Using measureFont As New Font("Open Sans", 9.75F, FontStyle.Regular)
                textWidth = TextRenderer.MeasureText(labelText, measureFont)
            End Using
            ' The tooltip is placed so it ends just right of the label's left edge. With left 400
            ' and text width 120, it appears at x = 400 − 120 + 5 = 285. A sender that is not a
            ' ToolStripStatusLabel throws here, and the exception is logged.
            Dim pointX = New Point With {.X = bSender.Bounds.Left - textWidth.Width + 5, .Y = bSender.Bounds.Top}

            tt.Show(labelText, tooStatus, pointX)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub ButStartPalletRun_MouseLeave(sender As Object, e As EventArgs) Handles butStartPalletRun.MouseLeave
        Try
            ' Without a tooltip object there is nothing to hide.
            If tt Is Nothing Then Return
            tt.Hide(tooStatus)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

End Class
