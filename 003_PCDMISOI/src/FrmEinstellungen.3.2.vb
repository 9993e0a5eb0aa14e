' Drives the settings dialog. Loading snapshots the multi-pallet start offsets, stops the main
' form's barcode-file timer and labels every control from the language tables. It then decides
' which option pages are in use from a comma-separated setting and opens the page that matches the
' run tab selected on the main form. Cancel puts back the settings source and the start offsets
' from that snapshot. The remaining handlers pick colours, clean up numeric input, choose folders
' and fill the name combo boxes from one another.
Imports System.ComponentModel
Imports Newtonsoft.Json
Imports PCDMIS_OI.PalletRun.Mdl_MultiPalletHelper

Partial Public Class FrmEinstellungen
    Inherits Form

    ''' <summary>
    ''' ListeWirdGeladen stays True for the whole load, so Cbx_Name_1_SelectedIndexChanged restores
    ''' the stored Name_2 selection instead of resetting it to index 0.
    ''' </summary>
    Private Sub Frm_Einstellungen_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ListeWirdGeladen = True
            ' The offsets are read from file only when myStartOffset is still Nothing, so later
            ' openings of the dialog reuse the list already in memory.
            If myStartOffset Is Nothing Then
                myStartOffset = PalletRun.Mdl_MultiPalletHelper.DefinedOffsetsFromFile()
            End If
            ' Builds a snapshot of the current offsets from new Cls_StartOffset objects with the
            ' ID and X/Y/Z values copied, so edits to the live entries do not reach it.
            ' But_Abbrechen_Click restores this list on cancel. Entries with an empty or Nothing
            ' ID are skipped, so a cancel also drops them from the live list.
            oriStartOffset = New BindingList(Of PalletRun.Cls_StartOffset)
            For Each offset In MultiPallet.DefinedOffset
                If Not String.IsNullOrEmpty(offset.ID) Then
                    oriStartOffset.Add(New PalletRun.Cls_StartOffset With {.ID = offset.ID, .X = offset.X, .Y = offset.Y, .Z = offset.Z})
                End If
            Next
            'Timer anhalten
            With FrmHaupt
                ' The barcode-file monitoring timer on the main form is stopped while this dialog
                ' is open.
                .TimerMonitoringBarcodeFileExists.Stop()

                ' The menu item's colour shows whether barcode start is active: green-yellow when
                ' it is, red otherwise.
                Select Case APPSetting.StartMitBarCodeActiv
                    Case True
                        .MenueBarcodeFileReadingActivate.BackColor = Color.GreenYellow

                    Case Else
                        .MenueBarcodeFileReadingActivate.BackColor = Color.Red

                End Select
            End With

            tabAllgemein.BackColor = Me.BackColor
            tabEinzellauf.BackColor = Me.BackColor
            tabMehrfachlauf.BackColor = Me.BackColor
            tabPalettenlauf.BackColor = Me.BackColor
            Call Labeling()
            ' UseOptions holds page keys separated by commas. For example "Single,Pallet" gives
            ' {"Single","Pallet"}.
            usePages = APPSetting.UseOptions.Split(CChar(","))

            ' These are the checkboxes for the optional pages. Each checkbox's name minus the
            ' "ChUsePage" prefix must match a key in UseOptions exactly.
            Dim addOns As CheckBox() = {ChUsePageSingle, ChUsePageMulti, ChUsePagePallet, ChUsePageAddOns}
            mdlTabControl.HideTabPageHeaders(tabsEinstellungen)
            For Each addOn In addOns
                ' ChUsePagePallet becomes "Pallet" and is checked only if that exact string is in
                ' usePages. The match is case-sensitive and nothing is trimmed, so "Single,
                ' Pallet" would leave the Pallet box unchecked because of the leading space.
                addOn.Checked = usePages.Contains(addOn.Name.Replace("ChUsePage", ""))
                ' The handler is attached only after Checked has been set, so the initial
                ' assignment does not trigger ChUsePage_CheckedChanged.
                AddHandler addOn.CheckedChanged, AddressOf ChUsePage_CheckedChanged
            Next
            mdlTabControl.ShowUsedOptions(TlpSettings, usePages, False, Nothing)

            'Anzeige der akutellen Einstellungen
            Call AktiviereEinstellungen()

            'Anzeige der korrekten Registerkarte
            Select Case FrmHaupt.RegisterKarten.SelectedIndex
                'Einzellauf
                Case 0
                    ' Maps the main form's run tab to a settings page: 0 opens page 2, 1 opens
                    ' page 3, 2 opens page 4, and anything else opens page 0. runLabel is only
                    ' assigned in the three run cases.
                    tabsEinstellungen.SelectedIndex = 2
                    runLabel = FrmHaupt.LblSingle
                'Mehrfachlauf
                Case 1
                    tabsEinstellungen.SelectedIndex = 3
                    runLabel = FrmHaupt.LblMulti
                'Palettenlauf
                Case 2
                    tabsEinstellungen.SelectedIndex = 4
                    runLabel = FrmHaupt.LblPallet
                ' For any other main tab runLabel keeps whatever value it already had.
                Case Else
                    tabsEinstellungen.SelectedIndex = 0
            End Select

            ' White or gray text marks whether the setting this option depends on is switched on.
            If APPSetting.UebergebenImPalettenlauf Then
                ChkLoadDefaultValPallet.ForeColor = Color.White
            Else
                ChkLoadDefaultValPallet.ForeColor = Color.Gray
            End If

            If APPSetting.BestaetigungBeiPPStartManuellOhneBestaetigungPalettenlauf Then
                ChShowImageAfterLoadRoutine.ForeColor = Color.White
            Else
                ChShowImageAfterLoadRoutine.ForeColor = Color.Gray
            End If
            ' Clamps the dialog's left and top to zero or more, so it never opens beyond the
            ' screen's left or top edge even when the main form has been pushed there.
            Me.Left = CInt(IIf(FrmHaupt.Left < 0, 0, FrmHaupt.Left))
            Me.Top = CInt(IIf(FrmHaupt.Top < 0, 0, FrmHaupt.Top))
            ' Gives the add-on checkboxes their starting look (checked is white bold, unchecked is
            ' light gray regular). ChkAddOns_CheckedChanged keeps the same look after the handler
            ' is attached.
            For Each checker In GrpUseAddOns.Controls.OfType(Of CheckBox)
                Select Case checker.Checked
                    Case True
                        checker.ForeColor = Color.White
                        checker.Font = New Font(checker.Font, FontStyle.Bold)
                    Case False
                        checker.ForeColor = Color.LightGray
                        checker.Font = New Font(checker.Font, FontStyle.Regular)
                End Select
                AddHandler checker.CheckedChanged, AddressOf ChkAddOns_CheckedChanged

            Next
            ChkColorWhenPictureShouldShowing()
            ' These flags are reached only when nothing above throws. After an exception
            ' ListeWirdGeladen stays True and FormLoaded is not set.
            ListeWirdGeladen = False
            FormLoaded = True
        Catch ex As Exception
            ' Only the stack trace is passed on to WriteError, not the exception message.
            WriteError(ex.StackTrace, True, False)

        End Try

    End Sub

    ''' <summary>
    ''' Fills control captions from the language arrays in Lng by fixed index. Several controls
    ''' share one entry, such as the run names from Registerkarten(1), (2) and (17).
    ''' </summary>
    Private Sub Labeling()
        Try
            With Lng
                Me.Text = .Einstellungen(1)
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
                chk_Unsichtbar.Text = .Einstellungen(6)
                grb_LaufEinzell.Text = .Einstellungen(7)
                grb_LaufMehrfach.Text = .Einstellungen(7)
                lbl_Aktiviert.Text = .Einstellungen(8)
                lbl_Deaktiviert.Text = .Einstellungen(9)
                but_Uebernehmen.Text = .Einstellungen(10)
                but_Abbrechen.Text = .Einstellungen(11)
                chk_APPMinimieren.Text = .Einstellungen(12)
                LbCancelTraceField.Text = .Einstellungen(13)
                but_Listenpfad.Text = .Einstellungen(33)
                chk_AufBarCodeFokusSetzen.Text = .Einstellungen(14)
                BtChangePath.Text = .Einstellungen(15)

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

                chk_APPEinstellungenPfadWaehlbar.Text = .Einstellungen(32)
                but_APPEinstellungenPfadSetzen.Text = .Einstellungen(33)

                chkMessungMitLokalerProgrammKopie.Text = .Einstellungen(34)

                butTempOrdnerFuerMessablauf.Text = .Einstellungen(35)
                lblVerzoegerungszeitBeiBCStart.Text = .Einstellungen(36)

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
                ' A new ToolTip component is created each time Labeling runs.
                Dim tipSplittPattern As New ToolTip With {.ShowAlways = True}
                tipSplittPattern.SetToolTip(ChkUseSplittPattern, .Einstellungen(47))
                ChkUseSplittPattern.Text = .Einstellungen(48)
                butTrennmusterDefinieren.Text = .Einstellungen(49)
                chk_ParameterEingabemoeglichkeitBeiPalettenlaufSperren.Text = .Einstellungen(61)
                Chk_ShowClampingNumber.Text = .Einstellungen(107)

                Chk_OriginAfterAbortMulti.Text = .Einstellungen(108)
                Chk_OriginAfterAbortPallet.Text = .Einstellungen(108)

                GrpAvailableClosingOptionsMulti.Text = .Einstellungen(112)
                ChkRestartMulti.Text = .PPAbbruch(3)
                ChkNextMrMulti.Text = .PPAbbruch(4)
                ChkAbortMulti.Text = .PPAbbruch(5)

                GrpAvailableClosingOptionsPallet.Text = .Einstellungen(112)
                ChkRestartPallet.Text = .PPAbbruch(3)
                ChkNextMrPallet.Text = .PPAbbruch(4)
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
                ' This unit suffix is fixed text and is not taken from the language tables.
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

                lbl_PPMessungAbgeschlossenMasseCrit.Text = .Einstellungen(104)
                lbl_PPMessungAbgeschlossenMasseCritEinzel.Text = .Einstellungen(104)

                Chk_PcdAutoStart.Text = .Einstellungen(105)
                ChkMsgMoveWristMulti.Text = .Einstellungen(115)
                ChkMsgMoveWristPallet.Text = .Einstellungen(115)

                LblAttentionMoveWristMulti.Text = .Einstellungen(116)
                LblAttentionMoveWristPallet.Text = .Einstellungen(116)
                ChkLoadDefaultValPallet.Text = .Einstellungen(117)

                GbUseOptions.Text = .Einstellungen(119)

                GrpStartOffset.Text = .Einstellungen(120)
                ChbEnableMultiPallet.Text = .Einstellungen(121)
                ChkUseDefinedStartOffset.Text = .Einstellungen(122)
                ChkPresetDefinedStartOffset.Text = .Einstellungen(123)

            End With

            ' Places each warning label just right of its checkbox. X = checkbox X + width + right
            ' margin + left margin, so X 10, width 200 and margins of 3 give 216. The label's Y
            ' does not change.
            Dim PositionX As Integer
            With ChkMsgMoveWristMulti
                With LblAttentionMoveWristMulti
                    ' Inside the inner With, .Visible refers to the label. It is shown only while
                    ' the checkbox is checked.
                    .Visible = ChkMsgMoveWristMulti.Checked
                    PositionX = ChkMsgMoveWristMulti.Location.X + ChkMsgMoveWristMulti.Width + ChkMsgMoveWristMulti.Margin.Right + ChkMsgMoveWristMulti.Margin.Left
                    LblAttentionMoveWristMulti.Location = New Point(PositionX, LblAttentionMoveWristMulti.Location.Y)
                End With
            End With

            With ChkMsgMoveWristPallet
                With LblAttentionMoveWristPallet
                    .Visible = ChkMsgMoveWristPallet.Checked
                    PositionX = ChkMsgMoveWristPallet.Location.X + ChkMsgMoveWristPallet.Width + ChkMsgMoveWristPallet.Margin.Right + ChkMsgMoveWristPallet.Margin.Left
                    LblAttentionMoveWristPallet.Location = New Point(PositionX, LblAttentionMoveWristPallet.Location.Y)
                End With
            End With

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)

        End Try

    End Sub

    ''' <summary>
    ''' Widens the drop-down list on hover to the width returned by DropDownWidth. An empty combo
    ''' box is skipped.
    ''' </summary>
    Private Sub Cb_MouseHover(sender As Object, e As EventArgs) Handles cbx_Name_4.MouseHover, cbx_Name_3.MouseHover, cbx_Name_2.MouseHover, cbx_Name_1.MouseHover
        Dim comboboxsender As ComboBox = CType(sender, ComboBox)
        If comboboxsender.Items.Count > 0 Then
            comboboxsender.DropDownWidth = DropDownWidth(comboboxsender)
        End If

    End Sub

    ''' <summary>
    ''' Restyles an add-on checkbox after it changes, in the same way as the load loop. Any
    ''' exception is swallowed without logging.
    ''' </summary>
    Private Sub ChkAddOns_CheckedChanged(sender As Object, e As EventArgs)
        Try
            With CType(sender, CheckBox)
                Select Case .Checked
                    Case True
                        .ForeColor = Color.White
                        .Font = New Font(.Font, FontStyle.Bold)
                    Case False
                        .ForeColor = Color.LightGray
                        .Font = New Font(.Font, FontStyle.Regular)
                End Select
            End With
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Val reads only the leading numeric part, so "12abc" becomes "12" and "abc" becomes "0". The
    ''' box therefore always holds a number once focus leaves it.
    ''' </summary>
    Private Sub TbxShutDownCounter_LostFocus(sender As Object, e As EventArgs) Handles tbxShutDownCounter.LostFocus
        Try

            tbxShutDownCounter.Text = CStr(Val(tbxShutDownCounter.Text))

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)

        End Try

    End Sub

    ''' <summary>
    ''' If the settings source flag differs from the one recorded as the current source, the values
    ''' are reread, the flag is toggled and the settings are loaded again from the matching source.
    ''' False means local storage under "\Settings\"; True means the INI files.
    ''' </summary>
    Private Sub But_Abbrechen_Click(sender As Object, e As EventArgs) Handles but_Abbrechen.Click
        Try
            If Not EinstellungenAktuelleQuelle = APPSetting.APPEinstellungenPfadWaehlbar Then
                ' LokaleVariableLesen runs before the flag is toggled.
                Call LokaleVariableLesen()
                APPSetting.APPEinstellungenPfadWaehlbar = Not APPSetting.APPEinstellungenPfadWaehlbar
                Select Case APPSetting.APPEinstellungenPfadWaehlbar
                    Case False
                        SubKey = "\Settings\"
                        Call LesenEinstellungenLokal()

                    Case True
                        Call APP_Ini_Lesen_WennEinstellungenGlobalSpeichern()
                        Call PCDOIINILesen()

                End Select

            End If

            'recover old settings
            MultiPallet.DefinedOffset = oriStartOffset
            ' The offsets must be restored before the form closes. The snapshot list object itself
            ' becomes the live list.
            Call FormBeenden()

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)

        End Try

    End Sub

    ''' <summary>
    ''' Turns text into a positive whole number or falls back to a default. Non-numeric text and the
    ''' exact string "0" both return DefaultValue. Other numbers lose their sign and are rounded by
    ''' CInt, so "-7" gives 7. "0.0" does not equal "0" and so returns 0.
    ''' </summary>
    Private Function AktuellerWert(curValue As String, DefaultValue As String) As Integer
        Try
            Select Case IsNumeric(curValue)
                Case False
                    Return CInt(DefaultValue)

                Case True
                    Select Case curValue
                        Case CStr(0)
                            Return CInt(DefaultValue)

                        Case Else
                            ' CInt uses banker's rounding, so 2.5 gives 2 and 3.5 gives 4. A value
                            ' beyond the Integer range overflows, is logged, and falls through to
                            ' the default.
                            Return CInt(Math.Abs(CDbl(curValue)))

                    End Select

            End Select
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)

        End Try
        ' This conversion is outside the Try block, so a non-numeric DefaultValue throws to the
        ' caller.
        Return CInt(DefaultValue)

    End Function

    ''' <summary>
    ''' The folder browser starts in Listenpfad, and the chosen path is shown with a trailing
    ''' backslash. "C:\Lists" is shown as "C:\Lists\". Cancelling leaves the label unchanged.
    ''' </summary>
    Private Sub But_Listenpfad_Click(sender As Object, e As EventArgs) Handles but_Listenpfad.Click
        Try
            Dim folderBrowserDialog As New OpenFolderDialog With {.InitialDirectory = Listenpfad}
            If folderBrowserDialog.ShowDialog() = DialogResult.OK Then
                Select Case folderBrowserDialog.SelectedPath.EndsWith("\")
                    Case True
                        lbl_Listenpfad.Text = folderBrowserDialog.SelectedPath

                    Case False
                        lbl_Listenpfad.Text = folderBrowserDialog.SelectedPath & "\"

                End Select

            End If

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)

        End Try

    End Sub

    ''' <summary>
    ''' Forces the delay text boxes to non-negative numbers. Empty or non-numeric text becomes "0"
    ''' and a leading minus is removed, so "-5" becomes "5". Each change to .Text runs this handler
    ''' again, and the second pass leaves the text alone because it is then numeric and unsigned.
    ''' </summary>
    Private Sub Tbx_AnzeigeDauerBeiBarcodestart_TextChanged(sender As Object, e As EventArgs) Handles tbx_AnzeigeDauerBeiBarcodestart.TextChanged, txtVerzoegerungszeitBeiBCStart.TextChanged
        Try
            With CType(sender, TextBox)
                If Not IsNumeric(.Text) Then
                    .Text = CStr(0)
                End If
                If Strings.Left(.Text, 1) = "-" Then
                    .Text = Strings.Right(.Text, .Text.Length - 1)
                End If
            End With

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)

        End Try

    End Sub

    ''' <summary>
    ''' The colour dialog opens at the saved setting, not the swatch's current colour, and accepts
    ''' only solid colours. The dialog result is not checked, so after Cancel the swatch shows the
    ''' saved colour again and any pick made earlier in the session is lost.
    ''' </summary>
    Private Sub Anz_Markiert_Click(sender As Object, e As EventArgs) Handles anz_Markiert.Click
        Try
            With ColorDialog
                .Color = APPSetting.FarbeMessen
                .AnyColor = False
                .SolidColorOnly = True
            End With
            ColorDialog.ShowDialog()
            anz_Markiert.BackColor = ColorDialog.Color

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)

        End Try

    End Sub

    ''' <summary>
    ''' Works the same way for the colour of items marked not to be measured.
    ''' </summary>
    Private Sub Anz_Demarkiert_Click(sender As Object, e As EventArgs) Handles anz_Demarkiert.Click
        Try
            With ColorDialog
                .Color = APPSetting.FarbeNichtMessen
                .AnyColor = False
                .SolidColorOnly = True
            End With
            ColorDialog.ShowDialog()
            anz_Demarkiert.BackColor = ColorDialog.Color

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)

        End Try

    End Sub

    ''' <summary>
    ''' Works the same way for the colour of measurements finished within tolerance.
    ''' </summary>
    Private Sub Anz_Abgeschlossen_Click(sender As Object, e As EventArgs) Handles anz_Abgeschlossen.Click
        Try

            With ColorDialog
                .Color = APPSetting.FarbeGemessen_IO
                .AnyColor = False
                .SolidColorOnly = True
            End With
            ColorDialog.ShowDialog()
            anz_Abgeschlossen.BackColor = ColorDialog.Color

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)

        End Try

    End Sub

    ''' <summary>
    ''' Works the same way for the colour of finished measurements with critical dimensions.
    ''' </summary>
    Private Sub Anz_AbgeschlossenMasseCrit_Click(sender As Object, e As EventArgs) Handles anz_AbgeschlossenMasseCrit.Click
        Try

            With ColorDialog
                .Color = APPSetting.FarbeGemessen_Crit
                .AnyColor = False
                .SolidColorOnly = True
            End With
            ColorDialog.ShowDialog()
            anz_AbgeschlossenMasseCrit.BackColor = ColorDialog.Color

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)

        End Try

    End Sub

    ''' <summary>
    ''' Works the same way for the colour of finished measurements with dimensions out of tolerance.
    ''' </summary>
    Private Sub Anz_AbgeschlossenMasseOOT_Click(sender As Object, e As EventArgs) Handles anz_AbgeschlossenMasseOOT.Click
        Try

            With ColorDialog
                .Color = APPSetting.FarbeGemessen_NIO
                .AnyColor = False
                .SolidColorOnly = True
            End With
            ColorDialog.ShowDialog()
            anz_AbgeschlossenMasseOOT.BackColor = ColorDialog.Color

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)

        End Try

    End Sub

    ''' <summary>
    ''' Works the same way for the colour of a measurement in progress.
    ''' </summary>
    Private Sub Anz_MessungLaeuft_Click(sender As Object, e As EventArgs) Handles anz_MessungLaeuft.Click
        Try

            With ColorDialog
                .Color = APPSetting.FarbeInMessung
                .AnyColor = False
                .SolidColorOnly = True
            End With
            ColorDialog.ShowDialog()
            anz_MessungLaeuft.BackColor = ColorDialog.Color

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)

        End Try

    End Sub

    ''' <summary>
    ''' The name panel follows this checkbox. The path button is enabled only when both this
    ''' checkbox and chk_ProgrammHauptAuswaehlen are checked.
    ''' </summary>
    Private Sub Chk_ProgrammkopieAnlegen_CheckedChanged(sender As Object, e As EventArgs) Handles chk_ProgrammkopieAnlegen.CheckedChanged
        Try
            With CType(sender, CheckBox)
                PanName.Enabled = .Checked
                Select Case .Checked
                    Case True
                        but_PfadSaetzen.Enabled = chk_ProgrammHauptAuswaehlen.Checked

                    Case False
                        but_PfadSaetzen.Enabled = False

                End Select

            End With
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)

        End Try

    End Sub

    ''' <summary>
    ''' Refills combo boxes 2 to 4 with combo 1's items minus the one selected there, always keeping
    ''' empty entries. Items {"", "A", "B"} with "A" selected give {"", "B"}.
    ''' </summary>
    Private Sub Cbx_Name_1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbx_Name_1.SelectedIndexChanged
        Try
            With CType(sender, ComboBox)
                cbx_Name_2.Items.Clear()
                cbx_Name_3.Items.Clear()
                cbx_Name_4.Items.Clear()
                For i = 0 To .Items.Count - 1
                    If .SelectedIndex <> i Or cbx_Name_1.Items.Item(i) = "" Then
                        cbx_Name_2.Items.Add(.Items.Item(i))
                        cbx_Name_3.Items.Add(.Items.Item(i))
                        cbx_Name_4.Items.Add(.Items.Item(i))

                    End If

                Next
                ' While the dialog is loading, the stored Name_2 index is restored. That index
                ' refers to the filtered list, so it must stay below the new item count. Any later
                ' change resets the selection to the first entry.
                If ListeWirdGeladen Then
                    cbx_Name_2.SelectedIndex = APPSetting.Name_2
                Else
                    cbx_Name_2.SelectedIndex = 0
                End If
            End With

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)

        End Try

    End Sub

End Class
