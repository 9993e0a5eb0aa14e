Imports System.IO
Imports System.Threading

Partial Public Class FrmHaupt
    Inherits Form

#Region "Click on ouput"
    ''' <summary>
    ''' Ein Klick auf den RadioButton Einfachlauf
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub RegisterSinglePart()
        Try
            MRManuelLoaded = False
            If APPSetting.WirdGemessen = False Then
                ' Unchecking RbMultiPallet raises its CheckedChanged handler only if it was
                ' checked, which runs SetMultiPallet with the now unchecked button before this
                ' method goes on to set up the single-run view.
                RbMultiPallet.Checked = False
                ' Lauftyp takes the value "Einfachlauf" here, "Mehrfachlauf" in
                ' RegisterMultiplePart and "Palettenlauf" in RegisterPalletRun. SchowTitle runs
                ' only after this assignment, so it sees the new run type.
                APPSetting.Lauftyp = "Einfachlauf"

                ' In single-run mode the program is started from the menu, so the pallet play
                ' button is hidden even if another mode showed it.
                ProgrammStartenMenu.Visible = True
                butStartPalletRun.Visible = False


                ListeMenu.Visible = True
                NeuMenue.Visible = True
                ListeLadenMenu.Visible = True
                ListeSpeichernMenu.Visible = True
                StartargumentlisteEinrichtenMenu.Visible = True
                MessauftragMenu.Visible = False
                GridBreiteSetzen()
                ' Every row gets the same background again. The foreground is set to FarbeFrei
                ' unless it already equals FarbeGesperrt, so locked rows stay marked. For example,
                ' a row drawn in FarbeGesperrt keeps that colour, while a row in any other colour
                ' becomes FarbeFrei.
                With dgvMessauftragEinzell
                    For Zeilencounter = 0 To .RowCount - 1
                        .Rows(Zeilencounter).DefaultCellStyle.BackColor = Color.FromArgb(31, 56, 63)
                        If .Rows(Zeilencounter).DefaultCellStyle.ForeColor = APPSetting.FarbeGesperrt Then
                        Else
                            .Rows(Zeilencounter).DefaultCellStyle.ForeColor = APPSetting.FarbeFrei
                        End If
                    Next
                End With
                SchowTitle()

                ' All three mode switches delete this file, so a released list written for one run
                ' type does not carry over into another.
                If File.Exists(APPSetting.FolderAlleUserEinstellungen & "ForTestReleasedList.ini") = True Then
                    File.Delete(APPSetting.FolderAlleUserEinstellungen & "ForTestReleasedList.ini")
                End If

                ' Barcode objects are enabled last, after menus, grids and title match the new
                ' mode.
                ObjekteFuerBarcodeAktivieren()
            End If

        Catch ex As Exception
            ' Any exception ends the switch where it happened, so some menus may already be
            ' changed while later steps never ran.
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Ein Klick auf den RadioButton Mehrfachlauf
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub RegisterMultiplePart()
        Try
            ' MRManuelLoaded is reset before the WirdGemessen guard, so it is cleared even when a
            ' measurement blocks the rest of the switch.
            MRManuelLoaded = False
            If APPSetting.WirdGemessen = False Then
                RbMultiPallet.Checked = False
                APPSetting.Lauftyp = "Mehrfachlauf"
                ' Unlike the single-run switch, StartArt is set here. The single-run switch leaves
                ' StartArt as the previous mode left it.
                StartArt = "Manual-Multiple"
                OeffnenMenu.Visible = True
                SpeichernMenu.Visible = True
                NeuMenu.Visible = True
                StartargumentlisteEinrichtenMenu.Visible = True
                ' StartMitListeMehrfachlauf picks the start view. When it is true, ListeMenu and
                ' dgvMessauftragListen are shown. When it is false, MessauftragMenu and
                ' dgvMessauftragMehrfachlauf are shown instead.
                ListeMenu.Visible = APPSetting.StartMitListeMehrfachlauf

                NeuMenue.Visible = True
                ListeLadenMenu.Visible = True
                ListeSpeichernMenu.Visible = True
                ImportMenu.Visible = False
                butStartPalletRun.Visible = ShowPlayButton()

                MessauftragMenu.Visible = Not APPSetting.StartMitListeMehrfachlauf
                ProgrammStartenMenu.Visible = False

                ' Setting the two radio buttons raises the CheckedChanged handler of each one
                ' whose value changes. The handler of the one that becomes checked sets the menus
                ' again.
                rbt_AnsichtListe.Checked = Not APPSetting.StartMitListeMehrfachlauf
                rbt_AnsichtListen.Checked = APPSetting.StartMitListeMehrfachlauf

                ' The grid visibility is set directly as well, because no CheckedChanged fires
                ' when the radio buttons already had these values.
                dgvMessauftragMehrfachlauf.Visible = Not APPSetting.StartMitListeMehrfachlauf
                dgvMessauftragListen.Visible = APPSetting.StartMitListeMehrfachlauf
                GridBreiteSetzen()
                ' In the normal window state the width is changed by one and back. This causes two
                ' size changes that end at the old width. Maximized or minimized windows skip
                ' this.
                Select Case APPSetting.APP_WindowState
                    Case = FormWindowState.Normal
                        Me.Width = Me.Width + 1
                        Me.Width = Me.Width - 1
                End Select
                ButtonBackGroundImage(but_PPHinzu)
                SchowTitle()

                If File.Exists(APPSetting.FolderAlleUserEinstellungen & "ForTestReleasedList.ini") = True Then
                    File.Delete(APPSetting.FolderAlleUserEinstellungen & "ForTestReleasedList.ini")
                End If

                ObjekteFuerBarcodeAktivieren()

                ' PanLoadRemove is read from rbt_AnsichtListe after the radio buttons were set
                ' above, so it shows only in the single-table view.
                PanLoadRemove.Visible = rbt_AnsichtListe.Checked
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Ein Klick auf den RadioButton Palettenlauf
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub RegisterPalletRun()
        Try
            ' Unlike the other two switches, this one neither resets MRManuelLoaded nor unchecks
            ' RbMultiPallet.
            If APPSetting.WirdGemessen = False Then
                APPSetting.Lauftyp = "Palettenlauf"
                StartArt = "Manual-Pallet"
                NeuMenu.Visible = False
                OeffnenMenu.Visible = False
                SpeichernMenu.Visible = False
                ProgrammStartenMenu.Visible = False
                ListeMenu.Visible = APPSetting.StartMitListePalettenlauf

                NeuMenue.Visible = True
                ListeLadenMenu.Visible = True
                ListeSpeichernMenu.Visible = True
                ImportMenu.Visible = False

                MessauftragMenu.Visible = False
                StartargumentlisteEinrichtenMenu.Visible = True
                grb_BereicheTabelle.Visible = False 'Zeigt an, ob in einer Excel-Datei Bereiche definiert worden sind
                grb_VariablenTabelle.Visible = False
                pic_Teil.Image = Nothing

                ' The selected program label, the part image, the run variables and both pallet
                ' grids are cleared, and the pallet start button is disabled. No program from an
                ' earlier pallet setup stays selected.
                lbl_AusgewaehltesProgramm.Text = "..."

                but_Palettenprogramm_Start.Enabled = False
                ' The bounds -1, -1 give an empty two-dimensional array with zero rows and zero
                ' columns.
                LaufvariablenPalettenlauf = New String(-1, -1) {}
                dgvMessauftragPalettenlaufBereiche.RowCount = 0
                dgvMessauftragPalettenlaufVariablenShow.RowCount = 0

                If File.Exists(APPSetting.FolderAlleUserEinstellungen & "ForTestReleasedList.ini") = True Then
                    File.Delete(APPSetting.FolderAlleUserEinstellungen & "ForTestReleasedList.ini")
                End If

                ' When multiple pallets are enabled and set to be used at start, checking
                ' RbMultiPallet hands over to RbMultiPallet_CheckedChanged and SetMultiPallet. The
                ' method then returns early, so the play button, view radios, barcode objects and
                ' ChkAllPlaces below are not touched. The title is refreshed first because of this
                ' early exit.
                If APPSetting.MultiplePallet.Enabled AndAlso APPSetting.MultiplePallet.UseAtStart Then
                    SchowTitle()
                    RbMultiPallet.Checked = True
                    Exit Sub
                End If

                butStartPalletRun.Visible = ShowPlayButton()

                ' When these radio buttons change value, they raise
                ' RbtAnsichtProgrammeinstellungen_CheckedChanged or
                ' RbtAuflistungPalettenlauf_CheckedChanged, which set the menus for the chosen
                ' pallet view.
                rbtAnsichtProgrammeinstellungen.Checked = Not APPSetting.StartMitListePalettenlauf
                rbtAuflistungPalettenlauf.Checked = APPSetting.StartMitListePalettenlauf

                dgvMessauftragListenPalettenlauf.Visible = APPSetting.StartMitListePalettenlauf

                EingabemoeglichkeitParameterPalettenlauf(False) 'Eingabemöglichkeiten im Tab Palettenlauf setzen

                WerteFuerPalettenlaufSetzen()

                GridBreiteSetzen()
                ButtonBackGroundImage(BtLoadRoutine)

                SchowTitle()

                ObjekteFuerBarcodeAktivieren()

                ChkAllPlaces.Checked = True

                ' The barcode text box needs both an active barcode setting and the list view. The
                ' file-reading menu item is hidden whenever the program settings view is shown.
                tbxBarkodeStart.Visible = APPSetting.StartMitBarCodeActiv AndAlso Not rbtAnsichtProgrammeinstellungen.Checked
                MenueBarcodeFileReadingActivate.Visible = Not rbtAnsichtProgrammeinstellungen.Checked
            End If
        Catch ex As Exception
            ' Unlike the other handlers in this form, this one passes True as the third WriteError
            ' argument.
            WriteError(ex.StackTrace, True, True)
        End Try
    End Sub
#End Region

#Region "Registerkarte-Setup"
    Private Sub Register_0()
        Try
            MRManuelLoaded = False

            ' While a measurement runs, switching tabs changes neither the layout nor the run
            ' type.
            If APPSetting.WirdGemessen = False Then

                RbMultiPallet.Checked = False
                APPSetting.Lauftyp = "Einfachlauf"
                ProgrammStartenMenu.Visible = True
                butStartPalletRun.Visible = False
                ListeMenu.Visible = True
                NeuMenue.Visible = True
                ListeLadenMenu.Visible = True
                ListeSpeichernMenu.Visible = True
                StartargumentlisteEinrichtenMenu.Visible = True
                MessauftragMenu.Visible = False

                GridBreiteSetzen()

                With dgvMessauftragEinzell
                    For I = 0 To .RowCount - 1
                        .Rows(I).DefaultCellStyle.BackColor = Color.FromArgb(31, 56, 63)
                        ' Rows already coloured as locked keep that colour. All other rows are
                        ' reset to the free colour.
                        If (.Rows(I).DefaultCellStyle.ForeColor <> APPSetting.FarbeGesperrt) Then .Rows(I).DefaultCellStyle.ForeColor = APPSetting.FarbeFrei
                    Next
                End With
                SchowTitle()
                ' The file is deleted on every switch to this layout, so a released test list does
                ' not carry over.
                If System.IO.File.Exists(APPSetting.FolderAlleUserEinstellungen & "ForTestReleasedList.ini") Then Kill(APPSetting.FolderAlleUserEinstellungen & "ForTestReleasedList.ini")
                ObjekteFuerBarcodeAktivieren()
            End If


        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace)
        End Try
    End Sub



    'Set layout for multiruns
    Private Sub Register_1()
        Try
            MRManuelLoaded = False
            If (APPSetting.WirdGemessen = False) Then

                RbMultiPallet.Checked = False


                APPSetting.Lauftyp = "Mehrfachlauf"
                StartArt = "Manual-Multiple"
                OeffnenMenu.Visible = True
                SpeichernMenu.Visible = True
                NeuMenu.Visible = True
                StartargumentlisteEinrichtenMenu.Visible = True
                ListeMenu.Visible = APPSetting.StartMitListeMehrfachlauf
                NeuMenue.Visible = True
                ListeLadenMenu.Visible = True
                ListeSpeichernMenu.Visible = True
                ImportMenu.Visible = False
                butStartPalletRun.Visible = ShowPlayButton()
                MessauftragMenu.Visible = Not APPSetting.StartMitListeMehrfachlauf
                ProgrammStartenMenu.Visible = False
                ' Each of these pairs is complementary: the setting shows either the list view or
                ' the single-job grid.
                rbt_AnsichtListe.Checked = Not APPSetting.StartMitListeMehrfachlauf
                rbt_AnsichtListen.Checked = APPSetting.StartMitListeMehrfachlauf
                dgvMessauftragMehrfachlauf.Visible = Not APPSetting.StartMitListeMehrfachlauf
                dgvMessauftragListen.Visible = APPSetting.StartMitListeMehrfachlauf


                GridBreiteSetzen()

                With Me
                    Select Case APPSetting.APP_WindowState
                        Case FormWindowState.Normal
                            ' The net width is unchanged. The two assignments only raise the
                            ' form's resize handling, and only in Normal window state.
                            .Width += 1
                            .Width -= 1
                    End Select
                End With

                ButtonBackGroundImage(but_PPHinzu)

                SchowTitle()
                If System.IO.File.Exists(APPSetting.FolderAlleUserEinstellungen & "ForTestReleasedList.ini") Then Kill(APPSetting.FolderAlleUserEinstellungen & "ForTestReleasedList.ini")

                ObjekteFuerBarcodeAktivieren()
                ' Reads the radio button set above from StartMitListeMehrfachlauf, so it must stay
                ' after that assignment.
                PanLoadRemove.Visible = rbt_AnsichtListe.Checked

            End If

        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace)
        End Try
    End Sub


    'Set layout for palettenruns
    Public Sub Register_2()
        Try
            If (APPSetting.WirdGemessen = False) Then
                APPSetting.Lauftyp = "Palettenlauf"
                StartArt = "Manual-Pallet"

                NeuMenu.Visible = False
                OeffnenMenu.Visible = False
                SpeichernMenu.Visible = False
                ProgrammStartenMenu.Visible = False
                ListeMenu.Visible = APPSetting.StartMitListePalettenlauf
                NeuMenue.Visible = True
                ListeLadenMenu.Visible = True
                ListeSpeichernMenu.Visible = True
                ImportMenu.Visible = False
                MessauftragMenu.Visible = False
                StartargumentlisteEinrichtenMenu.Visible = True

                grb_BereicheTabelle.Visible = False
                grb_VariablenTabelle.Visible = False
                pic_Teil.Image = Nothing
                lbl_AusgewaehltesProgramm.Text = "..."
                but_Palettenprogramm_Start.Enabled = False
                ' An empty 0 x 0 array rather than Nothing, so code reading it can call GetLength
                ' without a null check.
                LaufvariablenPalettenlauf = New String(-1, -1) {}

                dgvMessauftragPalettenlaufBereiche.RowCount = 0
                dgvMessauftragPalettenlaufVariablenShow.RowCount = 0

                If System.IO.File.Exists(APPSetting.FolderAlleUserEinstellungen & "ForTestReleasedList.ini") Then Kill(APPSetting.FolderAlleUserEinstellungen & "ForTestReleasedList.ini")

                ' Multi-pallet start skips the rest of the single-pallet layout. An active barcode
                ' mode is toggled off through the same permission check as the menu, so without
                ' permission it stays on.
                If APPSetting.MultiplePallet.Enabled AndAlso APPSetting.MultiplePallet.UseAtStart Then
                    If APPSetting.StartMitBarCodeActiv Then
                        ContextBarcodeActivate(Lng.Menu(44))
                        TimerCopyBarcodeFromFile.Enabled = False
                    End If
                    SchowTitle()
                    RbMultiPallet.Checked = True
                    Exit Sub
                End If

                butStartPalletRun.Visible = ShowPlayButton()
                rbtAnsichtProgrammeinstellungen.Checked = Not APPSetting.StartMitListePalettenlauf
                rbtAuflistungPalettenlauf.Checked = APPSetting.StartMitListePalettenlauf
                dgvMessauftragListenPalettenlauf.Visible = APPSetting.StartMitListePalettenlauf

                EingabemoeglichkeitParameterPalettenlauf(False)
                WerteFuerPalettenlaufSetzen()

                GridBreiteSetzen()

                ButtonBackGroundImage(BtLoadRoutine)
                SchowTitle()
                ObjekteFuerBarcodeAktivieren()
                ChkAllPlaces.Checked = True
                ' Depends on the view selected above, so it must stay after those assignments.
                tbxBarkodeStart.Visible = APPSetting.StartMitBarCodeActiv AndAlso (Not rbtAnsichtProgrammeinstellungen.Checked)

                MenueBarcodeFileReadingActivate.Visible = Not (rbtAnsichtProgrammeinstellungen.Checked)

            End If

        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, , True)
        End Try
    End Sub
#End Region

#Region "Start by timer"

    Private Sub TimerCopyBarcodeFromFile_Tick(sender As Object, e As EventArgs) Handles TimerCopyBarcodeFromFile.Tick
        ' Stopping first makes this timer fire once per Start. The Invoke branch runs the stop on
        ' the UI thread when the tick comes from another thread.
        Try
            If InvokeRequired Then
                Invoke(Sub()
                           TimerCopyBarcodeFromFile.Stop()
                       End Sub)
            Else
                TimerCopyBarcodeFromFile.Stop()
            End If

            ' With StartBarcodeReadingByHand the barcode file is read once right away. Otherwise
            ' each tick switches file monitoring: a running monitor is stopped and the item turns
            ' GreenYellow, and a stopped monitor is started and the item turns Orange.
            If APPSetting.StartBarcodeReadingByHand Then
                StartBCRunWithFile()
            Else
                If TimerMonitoringBarcodeFileExists.Enabled Then
                    If InvokeRequired Then
                        Invoke(Sub()
                                   TimerMonitoringBarcodeFileExists.Stop()
                                   MenueBarcodeFileReadingActivate.BackColor = Color.GreenYellow
                               End Sub)
                    Else
                        TimerMonitoringBarcodeFileExists.Stop()
                        MenueBarcodeFileReadingActivate.BackColor = Color.GreenYellow
                    End If
                Else
                    If InvokeRequired Then
                        Invoke(Sub()
                                   TimerMonitoringBarcodeFileExists.Start()
                                   MenueBarcodeFileReadingActivate.BackColor = Color.Orange
                               End Sub)
                    Else
                        TimerMonitoringBarcodeFileExists.Start()
                        MenueBarcodeFileReadingActivate.BackColor = Color.Orange
                    End If
                End If
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub TimerMonitoringBarcodeFileExists_Tick(sender As Object, e As EventArgs) Handles TimerMonitoringBarcodeFileExists.Tick
        ' While monitoring, the menu item blinks by swapping GreenYellow and Orange on every tick.
        ' Any other colour, such as the Red set by BarcodeAktivieren, matches neither case and is
        ' left as it is.
        Try
            With MenueBarcodeFileReadingActivate
                Select Case .BackColor
                    Case = Color.GreenYellow
                        .BackColor = Color.Orange
                    Case = Color.Orange
                        .BackColor = Color.GreenYellow
                End Select
            End With
            ' AddOnIsRunning is True while StartBCRunWithFile runs add-ons, so a tick that falls
            ' in that time does not start a second read of the same file.
            If Not AddOnIsRunning Then
                StartBCRunWithFile()
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Function StartBCRunWithFile() As Boolean
        ' The name of this method becomes the caption of the access-error message box below.
        Dim currentMethodName As String = New StackTrace().GetFrame(0).GetMethod().Name
        Try
            ' The result is True whenever no exception is caught, even if no file existed or
            ' nothing was read. It is False only after a caught exception.
            Dim tmpBarcode As String = Nothing
            If APPSetting.WirdGemessen = False Then
                Dim isInEditMode As Boolean = False
                ' Edit mode depends on the selected tab text. Entry 1 always allows reading.
                ' Entries 2 and 17 allow it only when the matching list radio button is checked.
                ' On any other tab the file is left in place and is checked again on the next
                ' poll.
                Select Case RegisterKarten.SelectedTab.Text
                    Case Lng.Registerkarten(1)
                        isInEditMode = True
                    Case Lng.Registerkarten(2)
                        isInEditMode = rbt_AnsichtListen.Checked
                    Case Lng.Registerkarten(17)
                        isInEditMode = rbtAuflistungPalettenlauf.Checked
                End Select
                If File.Exists(APPSetting.BarcodeFileForReading) Then
                    If isInEditMode Then
                        ' Only the first line of the file is used. If WaitUntilFileNotInUse
                        ' returns False, the file is left in place and read on a later call.
                        If WaitUntilFileNotInUse(APPSetting.BarcodeFileForReading) Then
                            Using SRin As New StreamReader(APPSetting.BarcodeFileForReading)
                                tmpBarcode = SRin.ReadLine()
                            End Using
                        Else
                            Return True
                        End If
                        ' The flag set around RunAddOns is what
                        ' TimerMonitoringBarcodeFileExists_Tick checks before polling again.
                        AddOnIsRunning = True
                        If InvokeRequired Then
                            Invoke(Sub()
                                       RunAddOns(APPSetting.UseAddOns.UseAddOnAfterReceivedDataFromBarCodeReader.Use, APPSetting.UseAddOns.UseAddOnAfterReceivedDataFromBarCodeReader.ListOfUsedMethod, Lng.KommentareFuerMSGBOX(97), "After received data from barcode reader")  '10.02.2023
                                   End Sub)
                        Else
                            RunAddOns(APPSetting.UseAddOns.UseAddOnAfterReceivedDataFromBarCodeReader.Use, APPSetting.UseAddOns.UseAddOnAfterReceivedDataFromBarCodeReader.ListOfUsedMethod, Lng.KommentareFuerMSGBOX(97), "After received data from barcode reader")  '10.02.2023
                        End If
                        AddOnIsRunning = False
                        ' The file is deleted after the add-ons have run, so they can still find
                        ' it. WirdGemessen is checked again because a measurement may have started
                        ' while the add-ons ran, and then the text box keeps its value.
                        If File.Exists(APPSetting.BarcodeFileForReading) Then
                            Thread.Sleep(20)
                            File.Delete(APPSetting.BarcodeFileForReading)
                            If APPSetting.WirdGemessen = False Then
                                tbxBarkodeStart.Text = tmpBarcode
                            End If
                        End If
                    End If
                End If
            End If
            Return True
        Catch ex As UnauthorizedAccessException
            ' A new TopMost form owns the message box, so the access error shows above other
            ' windows.
            Using ownerForm As New Form With {.TopMost = True}
                MessageBox.Show(ownerForm, ex.Message, currentMethodName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Using
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        Return False
    End Function
#End Region

#Region "by context"
    ''' <summary>
    ''' A right-click rebuilds the context menu with one entry, but only when the app is open,
    ''' barcode input is active and barcodes are read from a file. The entry text is Lng.Context(9)
    ''' while monitoring runs and Lng.Context(8) when it does not.
    ''' </summary>
    Private Sub MenueBarcodeFileReadingActivate_MouseDown(sender As Object, e As MouseEventArgs) Handles MenueBarcodeFileReadingActivate.MouseDown
        Try
            If APPSetting.APP_Open = False Then
                Exit Sub
            End If
            If e.Button = MouseButtons.Right Then
                If APPSetting.StartMitBarCodeActiv Then
                    If APPSetting.ReadBarcodeFromFile Then
                        ' Clearing the items first keeps repeated right-clicks from stacking
                        ' entries.
                        taskmenu.Items.Clear()
                        Dim BarcodeActivate As ToolStripMenuItem
                        If TimerMonitoringBarcodeFileExists.Enabled Then
                            BarcodeActivate = New ToolStripMenuItem(Lng.Context(9))
                        Else
                            BarcodeActivate = New ToolStripMenuItem(Lng.Context(8))
                        End If
                        taskmenu.Items.Add(BarcodeActivate)
                        AddHandler BarcodeActivate.Click, AddressOf MenueBarcodeFileReadingActivateDoubleClick

                        BarcodeActivate.ForeColor = Color.Black
                        BarcodeActivate.BackColor = Color.FromArgb(0, 151, 186)
                        BarcodeActivate.Font = New Font("Open Sans", 12, FontStyle.Regular)
                        ' The menu opens near the right end of MenuLeiste. For example, with a
                        ' menu bar 800 wide and an item 60 wide, X is 800 - 60 + 10 = 750.
                        Dim tmpPoint As New Point With {
                            .X = MenuLeiste.Width - MenueBarcodeFileReadingActivate.Width + 10,
                            .Y = MenuLeiste.Top
                        }
                        taskmenu.Show(MenuLeiste, tmpPoint)
                    End If
                End If
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub MenueBarcodeFileReadingActivate_Click(sender As Object, e As EventArgs) Handles MenueBarcodeFileReadingActivate.Click
        Try
            If APPSetting.APP_Open = False Then
                Exit Sub
            End If
            ' Lng.Menu(44) is used while barcode input is active and Lng.Menu(43) while it is not.
            ' These are the same two texts that ContextBarcodeActivate accepts for toggling.
            Dim tmpText As String = If(APPSetting.StartMitBarCodeActiv, Lng.Menu(44), Lng.Menu(43))
            ' The tooltip is created only if none exists, and its Tag text is what
            ' ContextBarcodeActivate compares. If Tool_Tip already exists, its current Tag is used
            ' as it is.
            If Tool_Tip Is Nothing Then
                Dim item As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
                Dim tmpMenuItem As ContextMenuStrip = New System.Windows.Forms.ContextMenuStrip
                tmpMenuItem.Items.Add(tmpText)
                AddToolTip(item.Owner, tmpText)
            End If
            ContextBarcodeActivate(Tool_Tip?.Tag.ToString)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Hovering rebuilds the tooltip with the text for the current barcode state, so it follows
    ''' each toggle.
    ''' </summary>
    Private Sub MenueBarcodeFileReadingActivate_MouseHover(sender As Object, e As EventArgs) Handles MenueBarcodeFileReadingActivate.MouseHover
        Try
            If APPSetting.APP_Open = False Then
                Exit Sub
            End If
            Dim item As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
            Dim tmpText As String = If(APPSetting.StartMitBarCodeActiv, Lng.Menu(44), Lng.Menu(43))
            Dim tmpMenuItem As ContextMenuStrip = New System.Windows.Forms.ContextMenuStrip
            tmpMenuItem.Items.Add(tmpText)
            AddToolTip(item.Owner, tmpText)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub MenueBarcodeFileReadingActivate_MouseLeave(sender As Object, e As EventArgs) Handles MenueBarcodeFileReadingActivate.MouseLeave
        If Tool_Tip IsNot Nothing Then
            Tool_Tip.Active = False
        End If
    End Sub

    Private Sub ContextBarcodeAktivieren_Click(sender As Object, e As EventArgs)
        ContextBarcodeActivate(sender.ToString)
    End Sub

    Private Sub ContextBarcodeActivate(scannerText As String)
        Try
            ' Only the two barcode menu texts toggle, compared without regard to case. Any other
            ' text skips straight to the tooltip and focus handling below.
            If scannerText.Equals(Lng.Menu(43), StringComparison.OrdinalIgnoreCase) OrElse
           scannerText.Equals(Lng.Menu(44), StringComparison.OrdinalIgnoreCase) Then
                ' Or evaluates every part. When MultiPallet is Nothing, MultiPallet?.Use = True
                ' gives Nothing, and that part alone does not allow the toggle. Without release,
                ' an empty settings password or BarCodeImmerWaehlbar, the info message is shown
                ' instead.
                If (Freigabe Or APPSetting.EinstellungenPasswort = "" Or APPSetting.BarCodeImmerWaehlbar) Or MultiPallet?.Use = True Then
                    APPSetting.StartMitBarCodeActiv = Not APPSetting.StartMitBarCodeActiv
                    BarcodeAktivieren()
                Else
                    InfoEinstellungenImGespaertenZustand()
                End If
            End If

            '########################################################################################
            'Bei Systemen ohne Maus den Focus dorthin schieben wo er gebraucht wird
            '########################################################################################
            If Tool_Tip IsNot Nothing Then
                Tool_Tip.Active = False
            End If
            SetBarcodeFocusIfNeeded()
            '########################################################################################
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub BarcodeAktivieren()
        Try
            ' On the tab matched by Lng.Registerkarten(17), the barcode text box follows the
            ' setting only in the list view. On every other tab it always follows the setting.
            If RegisterKarten.SelectedTab.Text = Lng.Registerkarten(17) Then
                If rbtAuflistungPalettenlauf.Checked Then
                    tbxBarkodeStart.Visible = APPSetting.StartMitBarCodeActiv
                End If
            Else
                tbxBarkodeStart.Visible = APPSetting.StartMitBarCodeActiv
            End If
            ' Active barcode input gets the focus and a GreenYellow item. Inactive input returns
            ' the focus to the form, turns the item Red and stops TimerBarcodeActiviert.
            Select Case APPSetting.StartMitBarCodeActiv
                Case = True
                    tbxBarkodeStart.Focus()
                    MenueBarcodeFileReadingActivate.BackColor = Color.GreenYellow
                Case Else
                    Me.Focus()
                    MenueBarcodeFileReadingActivate.BackColor = Color.Red
                    TimerBarcodeActiviert.Stop()
            End Select

            ' While barcode input is active, the cell hover handler is removed from the three job
            ' grids. When barcode input is off, it is attached again. RemoveHandler does nothing
            ' when the handler is not attached.
            For Each DGV As DataGridView In {dgvMessauftragEinzell, dgvMessauftragListen, dgvMessauftragListenPalettenlauf}
                If APPSetting.StartMitBarCodeActiv Then
                    RemoveHandler DGV.CellMouseEnter, AddressOf DgvJob_CellMouseEnter
                Else
                    AddHandler DGV.CellMouseEnter, AddressOf DgvJob_CellMouseEnter
                End If
            Next

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub
#End Region

#Region "Start by button click"

    Private Sub Rbt_AnsichtListen_CheckedChanged(sender As Object, e As EventArgs) Handles rbt_AnsichtListen.CheckedChanged
        Try
            ' Only the button that becomes checked acts. The partner button's unchecked event
            ' passes through without changes.
            Dim RbChecked As RadioButton = CType(sender, RadioButton)
            With dgvMessauftragMehrfachlauf
                If RbChecked.Checked Then
                    .Visible = Not RbChecked.Checked
                    dgvMessauftragListen.Visible = RbChecked.Checked
                    ListeMenu.Visible = RbChecked.Checked
                    NeuMenue.Visible = RbChecked.Checked
                    ListeLadenMenu.Visible = RbChecked.Checked
                    ListeSpeichernMenu.Visible = RbChecked.Checked
                    ' The list view hides the load/remove panel and the play button, and it
                    ' removes the border of Pic_Gruppe. Rbt_AnsichtListe_CheckedChanged sets all
                    ' three back.
                    PanLoadRemove.Visible = Not RbChecked.Checked
                    ImportMenu.Visible = False
                    MessauftragMenu.Visible = Not RbChecked.Checked

                    SchowTitle()
                    ObjekteFuerBarcodeAktivieren()
                    butStartPalletRun.Visible = False
                    Pic_Gruppe.BorderStyle = BorderStyle.None
                End If
            End With
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub Rbt_AnsichtListe_CheckedChanged(sender As Object, e As EventArgs) Handles rbt_AnsichtListe.CheckedChanged
        Try
            Dim RbChecked As RadioButton = CType(sender, RadioButton)
            With dgvMessauftragMehrfachlauf
                If RbChecked.Checked Then
                    .Visible = RbChecked.Checked
                    ' The single-table view also hides dgvFictureAssignment. The list view handler
                    ' leaves that grid alone.
                    dgvFictureAssignment.Visible = False
                    dgvMessauftragListen.Visible = Not RbChecked.Checked
                    ListeMenu.Visible = Not RbChecked.Checked
                    NeuMenue.Visible = RbChecked.Checked
                    ListeLadenMenu.Visible = RbChecked.Checked
                    ListeSpeichernMenu.Visible = RbChecked.Checked
                    PanLoadRemove.Visible = RbChecked.Checked
                    ImportMenu.Visible = False
                    MessauftragMenu.Visible = RbChecked.Checked

                    SchowTitle()
                    ObjekteFuerBarcodeAktivieren()
                    butStartPalletRun.Visible = ShowPlayButton()
                    Pic_Gruppe.BorderStyle = BorderStyle.FixedSingle
                End If
            End With
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub RbtAuflistungPalettenlauf_CheckedChanged(sender As Object, e As EventArgs) Handles rbtAuflistungPalettenlauf.CheckedChanged
        Try
            Dim tmpRadioButton As RadioButton = CType(sender, RadioButton)

            ' The list menus follow the button on both check and uncheck. The steps below run only
            ' when it becomes checked.
            ListeMenu.Visible = tmpRadioButton.Checked
            NeuMenue.Visible = tmpRadioButton.Checked
            ListeLadenMenu.Visible = tmpRadioButton.Checked
            ListeSpeichernMenu.Visible = tmpRadioButton.Checked

            With tmpRadioButton
                If .Checked Then
                    dgvFictureAssignment.Visible = False
                    dgvMessauftragListenPalettenlauf.Visible = True
                    ImportMenu.Visible = False
                    ' In the list view the alignment box and pallet configuration are disabled.
                    ' AnsichtProgrammeinstellungen enables them again unless parameter input for
                    ' pallet runs is locked.
                    cbx_ListeDerExtAusrichtungen.Enabled = False
                    butConfigPallet.Enabled = False
                    SchowTitle()
                    ObjekteFuerBarcodeAktivieren()
                    butStartPalletRun.Visible = ShowPlayButton()
                End If
            End With
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

#End Region

    Private Sub RbtAnsichtProgrammeinstellungen_CheckedChanged(sender As Object, e As EventArgs) Handles rbtAnsichtProgrammeinstellungen.CheckedChanged
        ' The handler passes the check state to the public AnsichtProgrammeinstellungen, which
        ' code outside this handler can call with a value.
        Dim tmpBtn As RadioButton = CType(sender, RadioButton)
        AnsichtProgrammeinstellungen(tmpBtn.Checked)
    End Sub
    Public Sub AnsichtProgrammeinstellungen(ByVal checked As Boolean)
        Try
            ' Only True changes anything. Switching away from this view is handled by the list
            ' view handler.
            If checked Then 'Programmeinstellungen
                CloseForm(FrmContext)
                dgvMessauftragListenPalettenlauf.Visible = False
                ListeMenu.Visible = False
                ImportMenu.Visible = False

                NeuMenue.Visible = True
                ListeLadenMenu.Visible = True
                ListeSpeichernMenu.Visible = True

                If APPSetting.ParameterEingabemoeglichkeitBeiPalettenlaufSperren Then
                Else
                    cbx_ListeDerExtAusrichtungen.Enabled = True
                    butConfigPallet.Enabled = True
                End If

                ' Both select buttons read the fixture grid's visibility as it stands before the
                ' grid may be shown below.
                PbSelectAllPlaces.Enabled = dgvFictureAssignment.Visible
                PbDeselectAllPlaces.Enabled = dgvFictureAssignment.Visible

                SchowTitle()
                Dim tmpProgramPart As String = lbl_AusgewaehltesProgramm.Text 'Programment und Pfad in der Ansicht "Einstellungen"
                ' The fixture grid is sized and shown only when the setting asks for it, the label
                ' holds the path of an existing file and the grid has rows. With the label "..."
                ' set by RegisterPalletRun, File.Exists is False and the grid stays as it is.
                If APPSetting.NachLadenVomProgrammZuVorrichtungWechseln AndAlso
                   File.Exists(tmpProgramPart) AndAlso
                    dgvFictureAssignment.RowCount > 0 Then
                    SizeRowsColsFictureAssignment()
                    dgvFictureAssignment.Visible = True
                End If
                ObjekteFuerBarcodeAktivieren()
                butStartPalletRun.Visible = ShowPlayButton()
                tbx_AnzahlDerTeile.Focus()
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

#Region "MultiPallet"

    Private Sub RbMultiPallet_CheckedChanged(sender As Object, e As EventArgs) Handles RbMultiPallet.CheckedChanged
        Dim tmpBtn As RadioButton = CType(sender, RadioButton)
        ' This handler runs on both check and uncheck, and it suspends layout of RegisterKarten
        ' before SetMultiPallet gets the button.
        RegisterKarten.SuspendLayout()
        SetMultiPallet(tmpBtn)
        RegisterKarten.ResumeLayout()
    End Sub
#End Region
End Class
