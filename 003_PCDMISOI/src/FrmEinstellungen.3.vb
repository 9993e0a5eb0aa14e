Imports System.ComponentModel
Imports PCDMIS_OI.Mdl_FileHandling
Imports PCDMIS_OI.Mdl_SettingsIniFile
Imports PCDMIS_OI.PalletRun

Partial Public Class FrmEinstellungen
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The constructor takes a snapshot of the multi-pallet start offsets before the user can edit
    ''' anything, so that the cancel handler can put that exact list back.
    ''' </summary>
    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        Call InitializeComponent()
        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        oriStartOffset = Mdl_MultiPalletHelper.DefinedOffsetsFromFile().ToList()
        ' Both MultiPallet flags are captured at the same moment as the offsets, so they hold the
        ' state from before the dialog opened.
        useMPDefaultOffset = MultiPallet.UseDefinedOffset
        useMPPresetOffset = MultiPallet.PresetDefinedOffset
    End Sub

#Region "Eventhandlers"

    ''' <summary>
    ''' The Load handler runs in this order: stop the main form's barcode timer, set captions, call
    ''' AktiviereEinstellungen, pick the tab that matches the main form's run mode, then colour the
    ''' checkboxes. Captions therefore exist before anything below reads the controls.
    ''' </summary>
    Private Sub Frm_Einstellungen_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' This constant is True; every Select Case and If in the handler compares against it.
        Const wahr As Boolean = True
        Try

            ' The shared ListeWirdGeladen flag is raised for the whole load and lowered only at
            ' the end of the Try block. If any step throws, it stays True and FormLoaded is never
            ' set.
            ListeWirdGeladen = True
            With FrmHaupt
                ' This handler only stops the main form's barcode-file monitoring timer; it never
                ' restarts it.
                .TimerMonitoringBarcodeFileExists.Stop() 'Timer stoppen!
                ' The menu item is green-yellow when StartMitBarCodeActiv is True and red
                ' otherwise, so it mirrors that setting as the dialog opens.
                If APPSetting.StartMitBarCodeActiv = wahr Then
                    .MenueBarcodeFileReadingActivate.BackColor = Color.GreenYellow
                Else
                    .MenueBarcodeFileReadingActivate.BackColor = Color.Red
                End If
            End With

            ' Each tab page is given the form's own background colour so the pages match the
            ' dialog.
            tabAllgemein.BackColor = Me.BackColor
            tabEinzellauf.BackColor = Me.BackColor
            tabMehrfachlauf.BackColor = Me.BackColor
            tabPalettenlauf.BackColor = Me.BackColor

            Labeling()
            AktiviereEinstellungen()
            ' The main form's tab decides which settings tab opens. Main index 0 opens tab 2, 1
            ' opens tab 3, 2 opens tab 4, and anything else opens tab 0. For example, index 1
            ' selects tab 3 and sets runLabel to LblMulti; in the Else case runLabel is left as it
            ' was.
            Select Case FrmHaupt.RegisterKarten.SelectedIndex
                Case 0
                    tabsEinstellungen.SelectedIndex = 2
                    runLabel = FrmHaupt.LblSingle
                Case 1
                    tabsEinstellungen.SelectedIndex = 3
                    runLabel = FrmHaupt.LblMulti
                Case 2
                    tabsEinstellungen.SelectedIndex = 4
                    runLabel = FrmHaupt.LblPallet
                Case Else
                    tabsEinstellungen.SelectedIndex = 0
            End Select
            ' These two captions are white when their related setting is True and gray when it is
            ' False.
            ChkLoadDefaultValPallet.ForeColor = If(APPSetting.UebergebenImPalettenlauf, Color.White, Color.Gray)
            ChShowImageAfterLoadRoutine.ForeColor =
                If(APPSetting.BestaetigungBeiPPStartManuellOhneBestaetigungPalettenlauf, Color.White, Color.Gray)

            ' The dialog is aligned with the main form's top-left corner, but neither coordinate
            ' may be negative. For example, a main form at Left = -8 places the dialog at 0. IIf
            ' returns an Object, which is converted back to Integer on assignment.
            Left = IIf(FrmHaupt.Left < 0, 0, FrmHaupt.Left)
            Top = IIf(FrmHaupt.Top < 0, 0, FrmHaupt.Top)

            'Change the color of each checkbox, if it is activated.
            For Each singleCheckBox As CheckBox In GrpUseAddOns.Controls.OfType(Of CheckBox)
                ' Every CheckBox that sits directly in GrpUseAddOns is styled white and bold when
                ' checked and light gray and regular when not. This is the same rule that
                ' ChkAddOns_CheckedChanged applies, so later toggles stay consistent with the
                ' starting look.
                Select Case singleCheckBox.Checked
                    Case wahr
                        singleCheckBox.ForeColor = Color.White
                        singleCheckBox.Font = New Font(singleCheckBox.Font, FontStyle.Bold)

                    Case Else
                        singleCheckBox.ForeColor = Color.LightGray
                        singleCheckBox.Font = New Font(singleCheckBox.Font, FontStyle.Regular)
                End Select
                ' The handler is attached in code rather than with Handles, so it covers every
                ' direct CheckBox child of GrpUseAddOns without naming each one.
                AddHandler singleCheckBox.CheckedChanged, AddressOf ChkAddOns_CheckedChanged
            Next
            ChkColorWhenPictureShouldShowing()

            ListeWirdGeladen = False
            ' FormLoaded becomes True only when every step above has completed without an
            ' exception.
            FormLoaded = True
        Catch ex As Exception
            ' Only the stack trace is passed to WriteError; the exception message itself is not.
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    '''     Bezeichnungen aus Language einladen
    ''' </summary>
    ''' ************************************************************************************************
    Private Sub Labeling()
        'Elemente des ToolTipps
        Try
            ' A new ToolTip is built on each call. ShowAlways makes its tips appear even when the
            ' form is not the active window.
            Dim ToolTips_Compi As New ToolTip With {
                    .ShowAlways = True
                }

            ' Lng exposes numbered caption tables, and one entry often serves several controls.
            ' For example, Registerkarten(1) labels the single-run tab, its label and its
            ' checkbox.
            With Lng
                Text = .Einstellungen(1)

                tabEinzellauf.Text = .Registerkarten(1)
                LblSingle.Text = .Registerkarten(1)
                ChUsePageSingle.Text = .Registerkarten(1)
                grb_Anwendung.Text = .Einstellungen(2)

                tabMehrfachlauf.Text = .Registerkarten(2)
                LblMulti.Text = .Registerkarten(2)
                ChUsePageMulti.Text = .Registerkarten(2)
                chk_APPImmerVorne.Text = .Einstellungen(3)
                chk_BarCodeImmerWaehlbar.Text = .Einstellungen(4)
                grb_PCDMIS.Text = .Einstellungen(5)
                butProzessliste.Text = .ListeDerProzesseEinrichten(5)
                ToolTips_Compi.SetToolTip(butProzessliste,
                                          .ListeDerProzesseEinrichten(6))

                chk_Unsichtbar.Text = .Einstellungen(6)
                grb_LaufEinzell.Text = .Einstellungen(7)
                grb_LaufMehrfach.Text = .Einstellungen(7)
                lbl_Aktiviert.Text = .Einstellungen(8)
                lbl_Deaktiviert.Text = .Einstellungen(9)
                but_Uebernehmen.Text = .Einstellungen(10)
                but_Abbrechen.Text = .Einstellungen(11)
                chk_APPMinimieren.Text = .Einstellungen(12)
                LbCancelTraceField.Text = .Einstellungen(13)
                ' Einstellungen(33) is shared by this button and but_APPEinstellungenPfadSetzen,
                ' so both carry the same caption.
                but_Listenpfad.Text = .Einstellungen(33)
                chk_AufBarCodeFokusSetzen.Text = .Einstellungen(14)
                BtChangePath.Text = .Einstellungen(15)
                ToolTips_Compi.SetToolTip(BtChangePath, .Context(29))

                tabPalettenlauf.Text = .Registerkarten(17)
                LblPallet.Text = .Registerkarten(17)
                ChUsePagePallet.Text = .Registerkarten(17)
                lbl_VerzuegerungszeitStartBarcode.Text = .Einstellungen(17)
                chk_BildBeiBCAnzeigen.Text = .Einstellungen(18)
                chk_PPLogdateiSchreiben.Text = .Einstellungen(19)
                lbl_MessungLaeuft.Text = .Einstellungen(21)
                chk_ProgrammkopieAnlegen.Text = .Einstellungen(22)
                chk_ProgrammHauptAuswaehlen.Text = .Einstellungen(28)
                but_PfadSaetzen.Text = .Einstellungen(29)
                ChkProgrammAuswahlSperren.Text = .Einstellungen(30)
                LblConfirmMeasSingle.Text = .Einstellungen(109)
                chkBestaetigungBeiPPStartMitBCOhneBestaetigungEinfachlauf.Text = .Einstellungen(110)
                chkBestaetigungBeiPPStartManuellOhneBestaetigungEinfachlauf.Text = .Einstellungen(111)
                GbSettingsLocation.Text = .Einstellungen(124)
                RbRegistry.Text = .Einstellungen(125)
                RbFile.Text = .Einstellungen(126)
                ChSettingsReadOnly.Text = .Einstellungen(127)
                BtDefaultSettingsPath.Text = .Einstellungen(128)
                but_APPEinstellungenPfadSetzen.Text = .Einstellungen(33)
                chkMessungMitLokalerProgrammKopie.Text = .Einstellungen(34)
                butTempOrdnerFuerMessablauf.Text = .Einstellungen(35)
                lblVerzoegerungszeitBeiBCStart.Text = .Einstellungen(36)
                ' Einstellungen(37) is reused for all three run-mode checkboxes.
                chkEinzelllauf.Text = .Einstellungen(37)
                chkMehrfachlauf.Text = .Einstellungen(37)
                chkPalettenlauf.Text = .Einstellungen(37)
                cbx_KurzberichtAnzeigen.Text = .Einstellungen(38)
                lbl_PPMessungAbgeschlossen.Text = .Einstellungen(41)
                lbl_PPMessungAbgeschlossenEinzell.Text = .Einstellungen(41)
                lbl_PPMessungAbgeschlossenMasseOOT.Text = .Einstellungen(42)
                lbl_PPMessungAbgeschlossenMasseOOTEinzell.Text = .Einstellungen(42)
                chkProgrammMitDoppelklickStarten.Text = .Einstellungen(45)
                grpBarcode.Text = .Einstellungen(46)
                ToolTips_Compi.SetToolTip(ChkUseSplittPattern, .Einstellungen(47))
                ToolTips_Compi.SetToolTip(BtSaveIni, .Context(30))
                ChkUseSplittPattern.Text = .Einstellungen(48)
                butTrennmusterDefinieren.Text = .Einstellungen(49)
                chk_ParameterEingabemoeglichkeitBeiPalettenlaufSperren.Text = .Einstellungen(61)
                Chk_ShowClampingNumber.Text = .Einstellungen(107)
                Chk_OriginAfterAbortMulti.Text = .Einstellungen(108)
                Chk_OriginAfterAbortPallet.Text = .Einstellungen(108)
                GrpAvailableClosingOptionsMulti.Text = .Einstellungen(112)
                ' The abort options share PPAbbruch(5) in both run modes. Restart and next use
                ' separate entries: 3 and 4 for the multi run, 8 and 9 for the pallet run.
                ChkRestartMulti.Text = .PPAbbruch(3)
                ChkNextMrMulti.Text = .PPAbbruch(4)
                ChkAbortMulti.Text = .PPAbbruch(5)
                GrpAvailableClosingOptionsPallet.Text = .Einstellungen(112)
                ChkRestartPallet.Text = .PPAbbruch(8)
                ChkNextMrPallet.Text = .PPAbbruch(9)
                ChkAbortPallet.Text = .PPAbbruch(5)

                tabAllgemein.Text = .Einstellungen(63)
                LblGeneral.Text = .Einstellungen(63)
                chk_BestaetigungBeiPPStartMitBCOhneBestaetigungMehrfachlauf.Text = .Einstellungen(64)
                LblConfirmMeasPallet.Text = .Einstellungen(109)
                chk_BestaetigungBeiPPStartMitBCOhneBestaetigungPalettenlauf.Text = .Einstellungen(110)
                chk_BestaetigungBeiPPStartManuellOhneBestaetigungPalettenlauf.Text = .Einstellungen(111)
                grpStartoptionMehrfachlauf.Text = .Einstellungen(66)
                grpStartoptionPalettenlauf.Text = .Einstellungen(66)
                rbtListeMehrfachlauf.Text = .Einstellungen(67)
                rbtListePalettenlauf.Text = .Einstellungen(67)
                ' Multi and pallet share caption 67 for the list option, but their settings
                ' options use different entries, 68 and 69.
                rbtEinstellungenMehrfachlauf.Text = .Einstellungen(68)
                rbtEinstellungenPalettenlauf.Text = .Einstellungen(69)
                chkNachLadenVomProgrammZuVorrichtungWechseln.Text = .Einstellungen(70)
                chkNachProgrammStartRemotePanelAktivierenEinfachlauf.Text = .Einstellungen(71)
                chkNachProgrammStartRemotePanelAktivierenMehrfachlauf.Text = .Einstellungen(71)
                chkNachProgrammStartRemotePanelAktivierenPalettenlauf.Text = .Einstellungen(71)
                chkZuletztVerwendeteVariablenwertFuerJedesProgrammVorschlagen.Text = .Einstellungen(72)
                rbtImmer.Text = .Einstellungen(73)
                rbtNurEinmal.Text = .Einstellungen(74)
                ChShowImageAfterLoadRoutine.Text = .Einstellungen(75)
                chkReadBarcodeFromFile.Text = .Einstellungen(76)
                butSetFile.Text = .Einstellungen(77)
                chkStartBarcodeReadingByHand.Text = .Einstellungen(78)
                chkSaveCloseProgramOptionEverytime.Text = .Einstellungen(79)
                chkNachEinscannenImmerEinProgrammStartenEinfachlauf.Text = .Einstellungen(80)
                chkNachEinscannenImmerEinProgrammStartenPalettenlauf.Text = .Einstellungen(80)
                lblShutDownCounter.Text = .Einstellungen(82)
                lblTimes.Text = .Einstellungen(83)
                ' These unit labels are fixed literals and do not change with the language.
                lblTimes2.Text = "(s)"
                lblWaitTimeOnStartPCDMIS.Text = .Einstellungen(84)

                GrpUseAddOns.Text = .Einstellungen(88)
                TabAddOns.Text = .Einstellungen(89)
                LblAddOns.Text = .Einstellungen(89)
                ChUsePageAddOns.Text = .Einstellungen(89)
                chkUseAddOnBeforeProgramStart.Text = .Einstellungen(90)
                chkUseAddOnBeforeProgramClose.Text = .Einstellungen(91)
                chkUseAddOnIfProgramClosed.Text = .Einstellungen(92)
                chkUseAddOnAfterReceivedDataFromBarCodeReader.Text = .Einstellungen(93)
                chkUseAddOnAfterReceivedDataFromBarCodeReaderForTheTextBox.Text = .Einstellungen(94)
                chkActivateLastStatus.Text = .Einstellungen(95)
                chkUseAddOnAfterCreatingFileForSettingsByPalletRun.Text = .Einstellungen(97)
                butApplikationPfadSetzen.Text = .Einstellungen(98)
                chkAplicationRun.Text = .Einstellungen(99)
                chkUseAddOnStartOfOperatorInterface.Text = .Einstellungen(100)
                chkUseAddOnAfterPartProgramWasOpen.Text = .Einstellungen(101)
                ChkUseAddOnAfterClosingOfPictureForm.Text = .Einstellungen(106)

                lblWarningLimit.Text = .Einstellungen(103)
                lblWarningLimitUnit.Text = "%"
                lbl_PPMessungAbgeschlossenMasseCrit.Text = .Einstellungen(104)
                lbl_PPMessungAbgeschlossenMasseCritEinzel.Text = .Einstellungen(104)
            End With

            ' These captions are set after the With block by naming Lng directly; the effect is
            ' the same.
            Chk_PcdAutoStart.Text = Lng.Einstellungen(105)

            ChkMsgMoveWristMulti.Text = Lng.Einstellungen(115)
            ChkMsgMoveWristPallet.Text = Lng.Einstellungen(115)

            LblAttentionMoveWristMulti.Text = Lng.Einstellungen(116)
            LblAttentionMoveWristPallet.Text = Lng.Einstellungen(116)

            ChkLoadDefaultValPallet.Text = Lng.Einstellungen(117)
            GbUseOptions.Text = Lng.Einstellungen(119)
            GrpStartOffset.Text = Lng.Einstellungen(120)
            ChbEnableMultiPallet.Text = Lng.Einstellungen(121)
            ChkUseDefinedStartOffset.Text = Lng.Einstellungen(122)
            ChkPresetDefinedStartOffset.Text = Lng.Einstellungen(123)

            ChbProbeValidation.Text = Lng.Einstellungen(129)
            SettingsToolTip.SetToolTip(ChbProbeValidation, Lng.Einstellungen(130))

            ' This lambda shows an attention label only when its checkbox is checked, and moves
            ' the label to the checkbox's right edge plus both horizontal margins, keeping its Y.
            ' For example, X = 10, Width = 120 and margins of 3 and 3 put the label at X = 136.
            Dim sndrcbCheck = Sub(singleCheckbox As CheckBox, singleLabel As Label)
                                  Dim locX As Integer
                                  singleLabel.Visible = singleCheckbox.Checked

                                  locX = singleCheckbox.Location.X + singleCheckbox.Width + singleCheckbox.Margin.Right + singleCheckbox.Margin.Left

                                  singleLabel.Location = New Point(locX, singleLabel.Location.Y)
                              End Sub

            ' The lambda runs once here, using whatever Checked state the boxes have when Labeling
            ' is called. It is not connected to their CheckedChanged events.
            sndrcbCheck(ChkMsgMoveWristMulti, LblAttentionMoveWristMulti)
            sndrcbCheck(ChkMsgMoveWristPallet, LblAttentionMoveWristPallet)
        Catch ex As Exception
            ' If a caption lookup throws, every control after that point keeps its designer text,
            ' and the error is logged.
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' This handler is wired only to the four ComboBoxes, so the cast of sender cannot meet another
    ''' control type.
    ''' </summary>
    Private Sub Cb_MouseHover(sender As Object, e As EventArgs) _
        Handles cbx_Name_1.MouseHover, cbx_Name_2.MouseHover, cbx_Name_3.MouseHover, cbx_Name_4.MouseHover
        Dim Gerät As ComboBox = sender
        ' An empty list keeps its current drop-down width; the width is recalculated only when the
        ' list has items.
        If Gerät.Items.Count > 0 Then
            Gerät.DropDownWidth = DropDownWidth(Gerät)
        End If
    End Sub

    ''' <summary>
    '''     Change the color of each checkbox, if it is activated.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' ************************************************************************************************
    Private Sub ChkAddOns_CheckedChanged(sender As Object, e As EventArgs)
        ' As in the Load handler, this constant is True and the Select Case compares against it.
        Const wahr As Boolean = True
        ' Unlike the other handlers here, an exception in this restyling is swallowed without
        ' being logged.
        Try

            ' sender is always one of the CheckBoxes in GrpUseAddOns, because the Load handler
            ' attaches this method only to them.
            Dim singleCheckBox As CheckBox = sender
            ' A new Font is built from the current one, which keeps its family and size and
            ' switches only the style.
            Select Case singleCheckBox.Checked
                Case wahr
                    singleCheckBox.ForeColor = Color.White
                    singleCheckBox.Font = New Font(singleCheckBox.Font, FontStyle.Bold)

                Case Else
                    singleCheckBox.ForeColor = Color.LightGray
                    singleCheckBox.Font = New Font(singleCheckBox.Font, FontStyle.Regular)
            End Select
        Catch ex As Exception
            'ignore
        End Try
    End Sub

    ''' <summary>
    ''' Val reads the leading numeric part of the text and ignores spaces. For example, "12abc"
    ''' becomes "12", and an empty or non-numeric entry becomes "0".
    ''' </summary>
    Private Sub TbxShutDownCounter_LostFocus(sender As Object, e As EventArgs) _
        Handles tbxShutDownCounter.LostFocus
        Try
            tbxShutDownCounter.Text = CType(Val(tbxShutDownCounter.Text), String)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

#Region "Form handeling"

    ''' <summary>
    ''' Cancel undoes two things: a change of settings storage made while the dialog was open, and
    ''' any edits to the start offsets.
    ''' </summary>
    Private Sub But_Abbrechen_Click(sender As Object, e As EventArgs) Handles but_Abbrechen.Click
        Const wahr As Boolean = True
        Try
            ' A reload happens only when the current source, EinstellungenAktuelleQuelle, no
            ' longer matches APPEinstellungenPfadWaehlbar. If they still match, settings are left
            ' untouched and only the offsets are restored.
            If EinstellungenAktuelleQuelle <> APPSetting.APPEinstellungenPfadWaehlbar Then
                LokaleVariableLesen()

                'Umkehrung auf bestehenden Zustand wiederherstellen!
                APPSetting.APPEinstellungenPfadWaehlbar = Not APPSetting.APPEinstellungenPfadWaehlbar

                ' After the flag is inverted back, True means the ini file is read, followed by
                ' OiIniLesen. Any other value means the registry is read, with SubKey assigned
                ' first. For example, a flag of False while the source is True flips to True and
                ' takes the ini branch.
                Select Case APPSetting.APPEinstellungenPfadWaehlbar
                    Case wahr
                        If APPSetting.APPEinstellungenPfadWaehlbar = wahr Then
                            ReadSettingsFromIniFile()
                            OiIniLesen()
                        End If

                    Case Else
                        SubKey = "\Settings\"
                        ReadSettingsFromRegistry()
                End Select
            End If

            ' This restore runs on every cancel, whatever the branch above did. BindingList wraps
            ' the list it is given, so the snapshot list itself becomes the backing store of
            ' DefinedOffset.
            MultiPallet.DefinedOffset =
                New BindingList(Of Cls_StartOffset)(oriStartOffset)

            ' FormBeenden is called only after settings and offsets have been restored.
            FormBeenden()
        Catch ex As Exception
            ' If a reload throws, FormBeenden is skipped and the error is only logged.
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

#End Region

#End Region

End Class
