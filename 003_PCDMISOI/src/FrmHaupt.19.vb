Imports System.IO
Imports System.Net.Mail
Imports System.Threading
Imports PCDMIS_OI.mdlFunktionen
Imports PCDMIS_OI.PCDLRN
Imports PCDMIS_OI.mdlMeasurementSequenceErrors
Imports PCDMIS_OI.PalletRun.Multi
Imports PCDMIS_OI.ProbeValidation
Imports Newtonsoft.Json
Partial Public Class FrmHaupt
    Inherits System.Windows.Forms.Form

    Private Sub RunMultiPallet()
        Dim Visible As Boolean = True
        Try
            If Me.InvokeRequired Then
                ' The caller may be a worker thread, so the text box reads and grid clears are
                ' marshalled to the UI thread through Invoke; both branches do the same work. CInt
                ' throws on non-numeric text, which lands in the outer handler and stops the run
                ' before anything is started.
                Me.Invoke(New MethodInvoker(Sub()
                                                GesetzteParameterAmMessauftragStartPalettenlauf.StartPlatz = CInt(tbx_AktuellerLauf.Text)
                                                GesetzteParameterAmMessauftragStartPalettenlauf.AnzahlDerTeile = CInt(tbx_AnzahlDerTeile.Text)
                                                dgvMessauftragPalettenlaufVariablenShow.Rows.Clear()
                                                dgvMessauftragPalettenlaufBereiche.Rows.Clear()
                                            End Sub))
            Else
                GesetzteParameterAmMessauftragStartPalettenlauf.StartPlatz = CInt(tbx_AktuellerLauf.Text)
                GesetzteParameterAmMessauftragStartPalettenlauf.AnzahlDerTeile = CInt(tbx_AnzahlDerTeile.Text)
                dgvMessauftragPalettenlaufVariablenShow.Rows.Clear()
                dgvMessauftragPalettenlaufBereiche.Rows.Clear()
            End If

            ' The pallets are shown before the automation object is fetched, so the display
            ' updates even if fetching it fails.
            ShowPallets()
            Try
                ' The application object is only fetched when none is held yet. Any exception here
                ' is swallowed, so the run continues with whatever PCD.App and PCD.Parts hold.
                If PCD.App Is Nothing Then PCD.App = GetObject("", "PCDLRN.Application")
                PCD.Parts = PCD.App?.PartPrograms
            Catch ex As Exception

            End Try

            BereicheVorMessungSperren()

            ' The part count is taken from the current pallet's places, replacing the text box
            ' value stored at 24, and the last program number follows from it; e.g. start place 3
            ' with 5 places gives 3 + 5 - 1 = 7.
            AnzahlDerTeile = MultiPallet.CurPallet.Place.Count
            ' Val returns 0 for non-numeric text instead of throwing, unlike CInt at 23.
            StartSpannplatz = Val(tbx_AktuellerLauf.Text)
            AnzahlProgramme = (StartSpannplatz + AnzahlDerTeile) - 1
            DefinierteAnzahlDerProgramme = AnzahlProgramme
            APPSetting.ProgrammQuelle = lbl_AusgewaehltesProgramm.Text
            APPSetting.FirstFicturePlace = True
            ' These flags mark a run as active. ObjekteFuerBarcodeAktivieren, BCAktivieren,
            ' SetBCStatusBeforeSwitch and the start button all test WirdGemessen and do nothing
            ' while it is set.
            MessauftragLaeuft = True
            APPSetting.WirdGemessen = True
            ' Anfangswert festsetzen
            PalettenLaufErstesProgramm = True

            'Timer starten für das jeweilige Programm
            If Me.InvokeRequired Then
                ' The timer is started the same way as the controls above, through Invoke when
                ' called off the UI thread, and drives the run from here on.
                Me.Invoke(New MethodInvoker(Sub() TimerMessAblaufStart.Start()))
            Else
                TimerMessAblaufStart.Start()
            End If


        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub


    ''' <summary>
    ''' Application.Run starts a message loop on the calling thread and blocks until FrmWait is
    ''' closed, so this is only useful when called on a thread of its own; TopMost keeps the wait
    ''' window above the main form.
    ''' </summary>
    Public Sub Task_A()
        FrmWait = New FrmWarten() With {
            .TopMost = True
        }
        System.Windows.Forms.Application.Run(FrmWait)
    End Sub

    Private Sub ObjekteFuerBarcodeAktivieren()
        Dim RadioButtons As Boolean = True
        Try
            ' Nothing changes before the form has finished loading or while a run is active, so
            ' the barcode controls stay as they were during measurement.
            If FormIsLoaded = False Then Exit Sub
            If APPSetting.WirdGemessen Then Exit Sub

            ' Tabs are told apart by their localized caption text, so each caption must match its
            ' Lng.Registerkarten entry exactly or no case applies.
            Select Case RegisterKarten.SelectedTab.Text
                Case Lng.Registerkarten(1)
                    tbxBarkodeStart.Visible = APPSetting.StartMitBarCodeActiv
                    MenueBarcodeFileReadingActivate.Visible = True
                Case Lng.Registerkarten(2)
                    Select Case rbt_AnsichtListen.Checked
                        ' RadioButtons is True, so this case is taken when the list view is
                        ' checked; otherwise the barcode box and menu are hidden.
                        Case RadioButtons
                            tbxBarkodeStart.Visible = APPSetting.StartMitBarCodeActiv
                            MenueBarcodeFileReadingActivate.Visible = True
                            If APPSetting.StartMitBarCodeActiv Then
                                tbxBarkodeStart.Focus()
                                MenueBarcodeFileReadingActivate.BackColor = Color.GreenYellow
                            End If

                        Case Else
                            tbxBarkodeStart.Visible = False
                            MenueBarcodeFileReadingActivate.Visible = False
                    End Select

                Case Lng.Registerkarten(17)
                    ' The pallet tab uses the same rule with its own listing radio button; in both
                    ' cases focus and the green menu highlight are only applied when barcode start
                    ' is enabled.
                    Select Case rbtAuflistungPalettenlauf.Checked
                        Case True
                            tbxBarkodeStart.Visible = APPSetting.StartMitBarCodeActiv
                            MenueBarcodeFileReadingActivate.Visible = True
                            If APPSetting.StartMitBarCodeActiv Then
                                tbxBarkodeStart.Focus()
                                MenueBarcodeFileReadingActivate.BackColor = Color.GreenYellow
                            End If

                        Case Else
                            tbxBarkodeStart.Visible = False
                            MenueBarcodeFileReadingActivate.Visible = False
                    End Select

            End Select

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub BCAktivieren()
        Try
            If APPSetting.WirdGemessen Then Exit Sub
            Select Case RegisterKarten.SelectedTab.Text
                Case Lng.Registerkarten(1)
                    tbxBarkodeStart.Focus()
                Case Lng.Registerkarten(2)
                    ' List view is forced first, because barcode entry only exists in that view on
                    ' this tab.
                    rbt_AnsichtListen.Checked = True
                    If rbt_AnsichtListen.Checked Then
                        tbxBarkodeStart.Focus()
                    End If
                Case Lng.Registerkarten(17)
                    ' When multi-pallet mode is in use, the pallet tab never gets barcode focus.
                    ' Otherwise the box and menu are shown and the box focused, but only if
                    ' barcode start is enabled.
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
            ' This runs after the switch for every tab, passing the form's caption to
            ' AufProcessFocusSetzen.
            AufProcessFocusSetzen(Me.Text)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub BarkodeStartGotFocus(sender As Object, e As EventArgs) Handles tbxBarkodeStart.GotFocus


    End Sub

    Private Sub Tbx_BarkodeStart_Leave(sender As Object, e As EventArgs) Handles tbxBarkodeStart.Leave
        Try
            ' Leaving the barcode box stops TimerBarcodeActiviert and hides MnuFlash, so neither
            ' keeps running once focus is elsewhere.
            TimerBarcodeActiviert.Stop()
            MnuFlash.Visible = False
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub SprungInBarcodeBereichMenu_Click(sender As Object, e As EventArgs) Handles SprungInBarcodeBereichMenu.Click
        Try
            ' SetBCStatusBeforeSwitch runs first because it can change StartMitBarCodeActiv, which
            ' BCAktivieren then reads on the pallet tab.
            SetBCStatusBeforeSwitch()
            BCAktivieren()
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub SprungInBarcodeBereich2_Click(sender As Object, e As EventArgs) Handles SprungInBarcodeBereichMenu2.Click
        Try
            ' Same sequence as the first barcode menu entry, so both menu items behave alike.
            SetBCStatusBeforeSwitch()
            BCAktivieren()
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub SetBCStatusBeforeSwitch()
        Dim RadioButtons As Boolean = True
        Try
            If Not APPSetting.WirdGemessen Then
                Select Case RegisterKarten.SelectedTab.Text
                    Case Lng.Registerkarten(1)
                        APPSetting.StartMitBarCodeActiv = APPSetting.StartMitBarCodeActiv
                    Case Lng.Registerkarten(2)
                        Select Case rbt_AnsichtListen.Checked
                            Case RadioButtons
                                APPSetting.StartMitBarCodeActiv = APPSetting.StartMitBarCodeActiv
                            Case Else
                                ' In this branch Checked is False, so barcode start is switched
                                ' off when the list view is not selected; the pallet tab at 206
                                ' follows the same rule.
                                APPSetting.StartMitBarCodeActiv = rbt_AnsichtListen.Checked
                        End Select

                    Case Lng.Registerkarten(17)
                        Select Case rbtAuflistungPalettenlauf.Checked
                            Case RadioButtons
                                APPSetting.StartMitBarCodeActiv = APPSetting.StartMitBarCodeActiv
                            Case Else
                                APPSetting.StartMitBarCodeActiv = rbtAuflistungPalettenlauf.Checked
                        End Select

                End Select

                ' The context menu entry is refreshed after the setting is decided, and only when
                ' no run is active.
                ContextBarcodeActivate(Lng.Menu(43))

            End If

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try

    End Sub


    Private Sub ButStartPalletRun_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles butStartPalletRun.MouseMove
        Try
            Dim text As String = Lng.Registerkarten(16)
            ' The sender is cast to a ToolStripStatusLabel, so this handler only works for a
            ' status strip label.
            Dim lbl As ToolStripStatusLabel = sender
            Dim size As Size
            Using measureFont As New Font("Open Sans", 9.75!, FontStyle.Regular)
                size = TextRenderer.MeasureText(text, measureFont)
            End Using
            ' The tip's right edge is placed about at the label's left edge; e.g. a label at Left
            ' 400 and a measured width of 120 gives x = 400 - 120 + 5 = 285.
            Dim location As New Point(lbl.Bounds.Left - size.Width + 5, lbl.Bounds.Top)
            tt.Show(text, tooStatus, location)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub ButStartPalletRun_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butStartPalletRun.MouseLeave
        Try
            tt?.Hide(tooStatus)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub


    Private Sub ButStartPalletRun_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles butStartPalletRun.MouseDown
        Try
            tt?.Hide(tooStatus)

            ' Only the left button starts a run. The context form is closed first, and a second
            ' start while measuring is ignored.
            If e.Button = MouseButtons.Left Then
                CloseForm(FrmContext)
                If APPSetting.WirdGemessen Then
                    Exit Sub
                End If
                ' The window state is stored before starting so it can be read back from
                ' APPSetting later.
                APPSetting.curAPP_WindowState = WindowState
                Select Case (RegisterKarten.SelectedTab.Text)
                    Case Lng.Registerkarten(2)
                        APPSetting.ErsteVariablenEingabeUebernommen = False
                        FrmVariableEinzelUndMehrfachlaufEinrichten.Opacity = 1
                        MehrfachlaufMessungStart()
                    Case Lng.Registerkarten(17)
                        If MultiPallet.Use Then


                            ' The start code is cleared and the preview values saved before any
                            ' check, so this happens even when the start is refused.
                            TbStartCode.Text = Nothing
                            SavePreviewValues()

                            If MultiPallet.UseDefinedOffset Then
                                ' Every pallet's StartOffset must be one of the non-blank defined
                                ' offset IDs. E.g. with IDs A and B defined, a pallet whose offset
                                ' is C triggers StartOffsetMissing and nothing starts.
                                Dim offset = (From x As PalletRun.Cls_StartOffset In MultiPallet.DefinedOffset
                                              Where Not String.IsNullOrWhiteSpace(x.ID)).Select(Function(x) x.ID).ToArray()
                                If MultiPallet.Pallets.Any(Function(y) Not offset.Contains(y.StartOffset.ID)) Then
                                    StartOffsetMissing()
                                    Exit Sub
                                End If
                            End If

                            ' A start only happens if at least one place on any pallet is marked
                            ' for use; otherwise the click does nothing.
                            If MultiPallet.Pallets.Any(Function(x) x.Place.Any(Function(p) p.Use)) Then
                                ' Calibration is checked against all pallets' routines together.
                                ' If any routine needs it the measurement is aborted; if not, the
                                ' run starts only when all variables were set.
                                If AbortIfCalibrationRequired(MultiPallet.Pallets.Select(Function(x) x.Routine).ToList) Then
                                    AbortMeasurement()
                                Else
                                    If SetAllMultiPalletVariables() Then
                                        StartMultiPalletRun()
                                    End If
                                End If
                            End If

                            ' Exit Select keeps the single-pallet path below from also running
                            ' after the multi-pallet branch.
                            Exit Select
                        End If
                        If PalletCanMeasure() = True Then
                            PalettenprogrammStartenMenu.Visible = True
                            ' The single-pallet start reuses the menu item's Click handler; the
                            ' item is shown only around the call and hidden again.
                            PalettenprogrammStartenMenu.PerformClick()
                            PalettenprogrammStartenMenu.Visible = False
                        End If
                End Select
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Function PalletCanMeasure() As Boolean
        Try
            Dim iniPath As String = Path.Combine(APPSetting.FolderAlleUserEinstellungen, "ForTestReleasedList.ini")
            ' With no release list file present, measuring is always allowed.
            If Not File.Exists(iniPath) Then Return True
            Dim RowCount, ColumnCount As String
            ColumnCount = IniRead("Settings", "ColumnCount", 1, iniPath)
            RowCount = IniRead("Settings", "RowCount", 1, iniPath)
            Dim Checked As String
            ' Places are numbered 1 to ColumnCount times RowCount, and the first one released
            ' returns True. A missing key defaults to released. E.g. a 2 by 3 grid with all six
            ' entries False returns False.
            For i As Integer = 1 To Val(ColumnCount) * Val(RowCount) Step +1
                Checked = IniRead("ReleaseStatus", i, True, iniPath)
                If CBool(Checked) Then Return True
            Next
        Catch ex As Exception
            ' Any exception, such as CBool failing on a stored value, is logged, and the function
            ' then returns False, so measuring is refused.
            WriteError(ex.StackTrace, True, False)
        End Try
        Return False
    End Function

    Private Sub SelectTabByIndex(tc As TabControl, tp As TabPage)
        Try
            ' A page that is not in the control is silently ignored instead of raising an error.
            If tc.TabPages.Contains(tp) Then
                Dim tabIndex As Integer = tc.TabPages.IndexOf(tp)
                tc.SelectTab(tabIndex)
            End If

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Public Sub RegisterKarten_Selecting(sender As Object, e As TabControlCancelEventArgs) Handles RegisterKarten.Selecting
        Dim Radio As Boolean
        Dim RadioButtons As Boolean = True
        Dim RegisterCollection As TabControl = sender
        Try
            If Not APPSetting.APP_Open Then Exit Sub
            If RegisterKarten?.SelectedTab Is Nothing Then Exit Sub
            ' Selecting is raised before the switch, so SelectedTab is still the page being left;
            ' the Register_ routine for that page runs here.
            Select Case RegisterKarten.SelectedTab.Text
                Case Lng.Registerkarten(1)
                    Register_0()
                Case Lng.Registerkarten(2)
                    Register_1()
                Case Lng.Registerkarten(17)
                    Register_2()
                Case Lng.Registerkarten(38)
                    ' On this tab, WirdGemessen decides the path: while measuring, the run's
                    ' labels are refreshed; otherwise the view jumps to the tab of the stored run
                    ' type.
                    Radio = APPSetting.WirdGemessen
                    Select Case Radio
                        Case RadioButtons
                            ' A program label of three characters or fewer leaves the pallet label
                            ' unchanged. Otherwise the {0} placeholder is filled with the current
                            ' pallet name in multi-pallet mode, or with the program's file name
                            ' without extension.
                            If lbl_AusgewaehltesProgramm.Text.Length > 3 Then
                                If MultiPallet?.Use Then
                                    LblCurrentPallet.Text = Lng.Registerkarten(60).Replace("{0}", MultiPallet.CurPallet?.PalletName)
                                Else
                                    Dim palletName As String = Path.GetFileNameWithoutExtension(lbl_AusgewaehltesProgramm.Text)
                                    LblCurrentPallet.Text = Lng.Registerkarten(60).Replace("{0}", palletName)
                                End If

                            End If

                            ' The comparison ignores case, and the pause button and pallet/place
                            ' labels are shown only for pallet runs.
                            Dim isPalletRun As Boolean = APPSetting.Lauftyp.Equals("Palettenlauf", StringComparison.InvariantCultureIgnoreCase)
                            butPause.Visible = isPalletRun
                            LblPause.Visible = isPalletRun
                            LblCurrentPallet.Visible = isPalletRun
                            LblCurrentPlace.Visible = isPalletRun
                        Case Else
                            Select Case APPSetting.Lauftyp

                                Case "Einfachlauf"
                                    SelectTabByIndex(RegisterCollection, EinzelllaufRegister)
                                Case "Mehrfachlauf"
                                    SelectTabByIndex(RegisterCollection, MehrfacheLaufRegister)
                                Case "Palettenlauf"
                                    SelectTabByIndex(RegisterCollection, PalettenLaufRegister)
                            End Select
                    End Select
            End Select
            ' Lauftyp is saved for every tab change, including changes that were redirected.
            SaveSetting(MainKey, SubKey, "Lauftyp", APPSetting.Lauftyp)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub RegisterKarten_Selected(sender As Object, e As TabControlEventArgs) Handles RegisterKarten.Selected
        Try
            Dim RegisterCollection As TabControl = sender
            Dim CurPage As TabPage = RegisterCollection?.SelectedTab

            ' Nothing here runs until the automation application object exists.
            If PCD.App IsNot Nothing Then
                ' While a run is active, landing on another run type's tab sends the user back.
                ' E.g. during a Mehrfachlauf, choosing the tab captioned by Registerkarten(1)
                ' reselects MehrfacheLaufRegister. Other tabs stay reachable.
                If APPSetting.WirdGemessen AndAlso CurPage IsNot Nothing Then
                    Select Case APPSetting.Lauftyp
                        Case "Einfachlauf"
                            If CurPage.Text.Equals(Lng.Registerkarten(2)) OrElse CurPage.Text.Equals(Lng.Registerkarten(17)) Then
                                SelectTabByIndex(RegisterCollection, EinzelllaufRegister)
                            End If

                        Case "Mehrfachlauf"
                            If CurPage.Text.Equals(Lng.Registerkarten(1)) OrElse CurPage.Text.Equals(Lng.Registerkarten(17)) Then
                                SelectTabByIndex(RegisterCollection, MehrfacheLaufRegister)
                            End If

                        Case "Palettenlauf"
                            If CurPage.Text.Equals(Lng.Registerkarten(1)) OrElse CurPage.Text.Equals(Lng.Registerkarten(2)) Then
                                SelectTabByIndex(RegisterCollection, PalettenLaufRegister)
                            End If
                    End Select
                Else
                    ' When no run is active, ConfigPalletNotVisible is called on every tab change.
                    ConfigPalletNotVisible()
                End If
                ' The pallet configuration button's tooltip is cleared after each tab change.
                ToolTipPallet.SetToolTip(butConfigPallet, Nothing)
                myToolTip.Show(Nothing, butConfigPallet)
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

End Class
