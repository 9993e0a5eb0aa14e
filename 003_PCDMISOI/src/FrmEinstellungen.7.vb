Option Explicit On
Imports System.IO


Partial Public Class FrmEinstellungen
    Inherits Form


    ''' <summary>
    ''' Keeps at least one of the three multi-run abort options checked. They are not exclusive, so
    ''' any two or all three may be on. When a box is unchecked while the other two are also off, it
    ''' is checked again. That raises this handler a second time, but the box is now Checked, so
    ''' nothing more happens. The sender is matched by its upper-cased control name, so renaming one
    ''' of these boxes silently turns off its guard.
    ''' </summary>
    Private Sub AbortOptionsM_CheckedChanged(sender As Object, e As EventArgs) Handles ChkAbortMulti.CheckedChanged, ChkNextMrMulti.CheckedChanged, ChkRestartMulti.CheckedChanged

        Try
            Dim obj As CheckBox = DirectCast(sender, CheckBox)
            ' Only unchecking can leave the group empty, so checking a box needs no handling.
            If obj.CheckState <> CheckState.Checked Then
                If obj.Name.ToUpper = "CHKRESTARTMULTI" Then
                    If Not ChkNextMrMulti.Checked And Not ChkAbortMulti.Checked Then
                        ChkRestartMulti.Checked = True
                    End If
                ElseIf obj.Name.ToUpper = "CHKNEXTMRMULTI" Then
                    If Not ChkRestartMulti.Checked And Not ChkAbortMulti.Checked Then
                        ChkNextMrMulti.Checked = True
                    End If
                ElseIf obj.Name.ToUpper = "CHKABORTMULTI" Then
                    If Not ChkRestartMulti.Checked And Not ChkNextMrMulti.Checked Then
                        ChkAbortMulti.Checked = True
                    End If
                End If
            End If
        Catch ex As Exception
            ' Only the stack trace is logged. The event is swallowed and the boxes keep whatever
            ' state they reached.
            WriteError(ex.StackTrace, True, False)
        End Try

    End Sub

    ''' <summary>
    ''' Same rule as for the multi-run group, applied to the pallet-run abort options: if the last
    ''' checked one of restart, next and abort is cleared, it is checked again at once.
    ''' </summary>
    Private Sub AbortOptionsP_CheckedChanged(sender As Object, e As EventArgs) Handles ChkRestartPallet.CheckedChanged, ChkNextMrPallet.CheckedChanged, ChkAbortPallet.CheckedChanged
        Try
            Dim obj As CheckBox = DirectCast(sender, CheckBox)
            If obj.CheckState <> CheckState.Checked Then
                If obj.Name.ToUpper = "CHKRESTARTPALLET" Then
                    If Not ChkNextMrPallet.Checked And Not ChkAbortPallet.Checked Then
                        ChkRestartPallet.Checked = True
                    End If
                ElseIf obj.Name.ToUpper = "CHKNEXTMRPALLET" Then
                    If Not ChkRestartPallet.Checked And Not ChkAbortPallet.Checked Then
                        ChkNextMrPallet.Checked = True
                    End If
                ElseIf obj.Name.ToUpper = "CHKABORTPALLET" Then
                    If Not ChkRestartPallet.Checked And Not ChkNextMrPallet.Checked Then
                        ChkAbortPallet.Checked = True
                    End If
                End If
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Recolours the confirmation box only at the moment it becomes checked. White means
    ''' chk_BildBeiBCAnzeigen is on; gray means it is off. Unchecking leaves the last colour in
    ''' place, and the box stays usable either way because only ForeColor changes.
    ''' </summary>
    Private Sub ShowPicture_CheckedChanged(sender As Object, e As EventArgs) Handles chk_BestaetigungBeiPPStartMitBCOhneBestaetigungPalettenlauf.CheckedChanged, chkBestaetigungBeiPPStartMitBCOhneBestaetigungEinfachlauf.CheckedChanged

        Dim obj As CheckBox = DirectCast(sender, CheckBox)
        If obj.CheckState = CheckState.Checked Then
            Select Case chk_BildBeiBCAnzeigen.Checked
                Case True
                    obj.ForeColor = Color.White
                Case Else
                    obj.ForeColor = Color.Gray
            End Select
        End If

    End Sub

    Private Sub ShowPicture_MouseHover(sender As Object, e As EventArgs) Handles chk_BestaetigungBeiPPStartMitBCOhneBestaetigungPalettenlauf.MouseHover, chkBestaetigungBeiPPStartMitBCOhneBestaetigungEinfachlauf.MouseHover
        Dim Chk As CheckBox = DirectCast(sender, CheckBox)
        ' Placeholder {0} in the tooltip text is replaced by the caption of text 18, written in
        ' angle brackets.
        Dim ToolTipText As String = Lng.Einstellungen(113).Replace("{0}", "<" & Lng.Einstellungen(18) & ">")
        SettingsToolTip.SetToolTip(Chk, ToolTipText)
    End Sub

    Private Sub ChkMsgMoveWrist_MouseHover(sender As Object, e As EventArgs) Handles ChkMsgMoveWristPallet.MouseHover
        Dim Chk As CheckBox = DirectCast(sender, CheckBox)
        SettingsToolTip.SetToolTip(Chk, Lng.Einstellungen(114))
    End Sub

    Private Sub ChkMsgMoveWristMulti_CheckedChanged(sender As Object, e As EventArgs) Handles ChkMsgMoveWristMulti.CheckedChanged
        ' The warning label is tied directly to the box, so it is visible exactly while ignoring
        ' the move-wrist message is on for multi runs.
        LblAttentionMoveWristMulti.Visible = ChkMsgMoveWristMulti.Checked
    End Sub

    Private Sub ChkMsgMoveWristPallet_CheckedChanged(sender As Object, e As EventArgs) Handles ChkMsgMoveWristPallet.CheckedChanged
        ' Pallet-run counterpart: the attention label shows while the pallet move-wrist message is
        ' being ignored.
        LblAttentionMoveWristPallet.Visible = ChkMsgMoveWristPallet.Checked
    End Sub

    Private Sub ChkPalettenlauf_CheckedChanged(sender As Object, e As EventArgs) Handles chkPalettenlauf.CheckedChanged

        Dim obj As CheckBox = DirectCast(sender, CheckBox)

        ' Only the colour of the load-default-values box follows the pallet transfer option. The
        ' box stays enabled and its value is saved whether or not pallet transfer is on.
        ChkLoadDefaultValPallet.ForeColor = If(obj.Checked, Color.White, Color.Gray)

    End Sub

    Private Sub ChShowImageAfterLoadRoutine_CheckedChanged(sender As Object, e As EventArgs) Handles chk_BestaetigungBeiPPStartManuellOhneBestaetigungPalettenlauf.CheckedChanged

        Dim obj As CheckBox = DirectCast(sender, CheckBox)

        ' Grays the show-image-after-load option whenever manual pallet start without confirmation
        ' is off. This is a visual hint only and does not block the option.
        ChShowImageAfterLoadRoutine.ForeColor = If(obj.Checked, Color.White, Color.Gray)

    End Sub

    Private Sub ChkUseDefinedStartOffset_CheckedChanged(sender As Object, e As EventArgs) Handles ChkUseDefinedStartOffset.CheckedChanged

        Dim ctrl As CheckBox = DirectCast(sender, CheckBox)

        ' The start-offset grid can only be edited while defined offsets are in use. The preset
        ' option is grayed, not disabled, so it can still be toggled.
        DgvStartOffsets.Enabled = ctrl.Checked
        ChkPresetDefinedStartOffset.ForeColor = If(ctrl.Checked, Color.White, Color.Gray)

    End Sub

    ''' <summary>
    ''' This handler has no Handles clause, so it runs only for check boxes attached to it with
    ''' AddHandler. It shows or hides the label that matches the page check box.
    ''' </summary>
    Private Sub ChUsePage_CheckedChanged(sender As Object, e As EventArgs)

        Try

            Dim checkBox As CheckBox = DirectCast(sender, CheckBox)
            ' Maps the check box to its label by name, for example "ChUsePageMulti" becomes
            ' "LblMulti". ControlCollection returns Nothing for an unknown key, so a box with no
            ' matching label in TlpSettings is ignored.
            Dim nameFromCheckBox As String = checkBox.Name.Replace("ChUsePage", "Lbl")
            Dim obj As Label = DirectCast(TlpSettings.Controls(nameFromCheckBox), Label)

            If obj IsNot Nothing Then

                Dim clsSettings As New ClsUse
                ' Strips the three-character "Lbl" prefix, so "LblMulti" becomes "Multi", which is
                ' then looked up in ClsUse.Options.
                Dim temp As String = obj.Name.Substring(3) 'drop "Lbl" from name of object

                If clsSettings.Options.Contains(temp) Then

                    Dim chkBoxes As CheckBox() = {ChUsePageSingle, ChUsePageMulti, ChUsePagePallet}
                    ' Single, multi and pallet pages form a group in which at least one must stay
                    ' checked. The add-ons box is not in the group and may be cleared freely.
                    If chkBoxes.Contains(checkBox) Then   'Please, always check at least one
                        If chkBoxes.Where(Function(x) x.Checked).ToArray.Count > 0 Then
                            obj.Visible = checkBox.Checked
                        Else
                            ' Re-checking the last remaining run page raises this handler again
                            ' with the box checked. That nested call makes the label visible.
                            checkBox.Checked = True
                        End If
                    Else
                        obj.Visible = checkBox.Checked
                    End If

                    ' Whatever branch ran, the label ends up matching the box's current state.
                    ' After a forced re-check that state is True, so the label stays shown.
                    obj.Visible = checkBox.Checked
                End If

            End If

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try

    End Sub

    ''' <summary>
    ''' Builds the stored page list from the checked page boxes, always in the order Single, Multi,
    ''' Pallet, AddOns. For example, Single and Pallet checked gives "Single,Pallet". If no box is
    ''' checked the result is an empty string. "Single" is returned only when building the list
    ''' throws.
    ''' </summary>
    Private Function CollectUsedPages() As String

        Try

            ' Each name is the control name without its "ChUsePage" prefix, so these names must
            ' match what ClsUse.Options and the label names expect.
            Dim chkUsedPages As String() = {ChUsePageSingle, ChUsePageMulti, ChUsePagePallet, ChUsePageAddOns}.Where(Function(x) x.Checked).Select(Function(x) x.Name.Replace("ChUsePage", "")).ToArray
            Return String.Join(",", chkUsedPages)

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        Return "Single"

    End Function


    Private Sub Me_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' Any F1 press opens the manual, with or without Alt, because the first test already
        ' matches on the key code alone.
        If e.KeyCode = Keys.F1 Or (e.Alt AndAlso e.KeyCode = Keys.F1) Then
            mdlFunktionenBerechnungen.OpenManual()
        End If
    End Sub


    Private Sub But_Uebernehmen_Click(sender As Object, e As EventArgs) Handles but_Uebernehmen.Click

        ' Settings are applied and saved before the form is closed, so the main window is already
        ' updated when the dialog goes away.
        SetSettings()
        FormBeenden()

    End Sub


    ''' <summary>
    ''' Copies every control of the dialog into APPSetting, updates the main window to match and
    ''' then writes the settings. An exception at any step, such as CInt on non-numeric text, jumps
    ''' to the catch. Values assigned before that point stay in APPSetting in memory, but nothing is
    ''' written and the page layout is not refreshed.
    ''' </summary>
    Private Sub SetSettings()
        Try
            ' When started from the command line, nothing from the dialog is taken over. The page
            ' layout and function states below are still refreshed from the settings already
            ' loaded.
            If Not GestartetMitCommandZeile Then

                Listenpfad = TbListenpfad.Text
                With APPSetting
                    .BarCodeImmerWaehlbar = chk_BarCodeImmerWaehlbar.Checked
                    .PCDMIS_Unsichtbar = chk_Unsichtbar.Checked
                    ' PCD.App visibility is applied at once and is the inverse of the invisible
                    ' option. While the application is hidden, the main window's close-at-end box
                    ' is forced on. Otherwise it gets the stored ProgrammAmEndeSchliessen value
                    ' back. The host is attached here when no run has attached it yet.
                    If PCD.App Is Nothing Then PCD.App = GetObject("", "PCDLRN.Application")
                    PCD.App.Visible = Not APPSetting.PCDMIS_Unsichtbar
                    Select Case PCD.App.Visible
                        Case False
                            FrmHaupt.cbx_ProgrammAmEndeSchliessen.Checked = True
                        Case True
                            FrmHaupt.cbx_ProgrammAmEndeSchliessen.Checked = .ProgrammAmEndeSchliessen
                    End Select
                    FrmHaupt.cbx_ProgrammAmEndeSchliessen.Enabled = Freigabe
                    .BarCodeStatus.ActivateLastStatus = chkActivateLastStatus.Checked
                    ' The warning limit is taken as raw text with no parsing here.
                    .WarnGrenze = tbxWarningLimit.Text
                    ' CInt throws on empty or non-numeric text, which abandons the rest of the
                    ' save as described above.
                    .ShutDownCounter = CInt(tbxShutDownCounter.Text)
                    .WaitTimeOnStartPCDMIS = CInt(tbxWaitTimeOnStartPCDMIS.Text)
                    .CancelTraceName = TbCancelTraceField.Text
                    .SaveCloseProgramOptionEverytime = chkSaveCloseProgramOptionEverytime.Checked
                    .StartBarcodeReadingByHand = chkStartBarcodeReadingByHand.Checked
                    .ReadBarcodeFromFile = chkReadBarcodeFromFile.Checked
                    .BarcodeFileForReading = TbBarcodeStartFile.Text
                    .NachLadenVomProgrammZuVorrichtungWechseln = chkNachLadenVomProgrammZuVorrichtungWechseln.Checked
                    .ShowImageAfterLoadRoutine = ChShowImageAfterLoadRoutine.Checked
                    .AnzeigeDauerBarcodeStart = AktuellerWert(tbx_AnzeigeDauerBeiBarcodestart.Text, 5)
                    .BildBeiBCAnzeigen = chk_BildBeiBCAnzeigen.Checked
                    .AufBarCodeFokusSetzen = chk_AufBarCodeFokusSetzen.Checked
                    .KurzberichtAnzeigen = cbx_KurzberichtAnzeigen.Checked
                    .APPImmerVorne = chk_APPImmerVorne.Checked
                    ' Always-on-top takes effect on the main window immediately, not only after a
                    ' restart.
                    FrmHaupt.TopMost = .APPImmerVorne
                    .APP_Minimieren = chk_APPMinimieren.Checked
                    .LogDateiSchreiben = chk_PPLogdateiSchreiben.Checked

                    .ProbeValidation = ChbProbeValidation.Checked

                    .FarbeNichtMessen = anz_Demarkiert.BackColor
                    .FarbeMessen = anz_Markiert.BackColor
                    .FarbeGemessen_IOEinzell = anz_AbgeschlossenEinzell.BackColor
                    .FarbeGemessen_NIOEinzell = anz_AbgeschlossenMasseOOTEinzell.BackColor
                    .FarbeGemessen_CritEinzel = anz_AbgeschlossenMasseCritEinzel.BackColor
                    .FarbeGemessen_IO = anz_Abgeschlossen.BackColor
                    .FarbeGemessen_NIO = anz_AbgeschlossenMasseOOT.BackColor
                    .FarbeGemessen_Crit = anz_AbgeschlossenMasseCrit.BackColor
                    .FarbeInMessung = anz_MessungLaeuft.BackColor
                    .ProgrammkopieAnlegen = chk_ProgrammkopieAnlegen.Checked
                    .BestaetigungBeiPPStartMitBCOhneBestaetigungEinfachlauf = chkBestaetigungBeiPPStartMitBCOhneBestaetigungEinfachlauf.Checked
                    .BestaetigungBeiPPStartMitBCOhneBestaetigungMehrfachlauf = chk_BestaetigungBeiPPStartMitBCOhneBestaetigungMehrfachlauf.Checked
                    .BestaetigungBeiPPStartMitBCOhneBestaetigungPalettenlauf = chk_BestaetigungBeiPPStartMitBCOhneBestaetigungPalettenlauf.Checked
                    .BestaetigungBeiPPStartManuellOhneBestaetigungEinfachlauf =
                         chkBestaetigungBeiPPStartManuellOhneBestaetigungEinfachlauf.Checked
                    .BestaetigungBeiPPStartManuellOhneBestaetigungPalettenlauf = chk_BestaetigungBeiPPStartManuellOhneBestaetigungPalettenlauf.Checked
                    .SettingsReadOnly = ChSettingsReadOnly.Checked
                    .APPEinstellungenPfadWaehlbar = RbFile.Checked
                    .FolderAlleEinstellungen = TbEinstellungenpfad.Text
                    ' A blank settings folder falls back to the folder of DefaultSettingsFile with
                    ' a trailing backslash added, so a file in folder X gives "X\".
                    If String.IsNullOrWhiteSpace(.FolderAlleEinstellungen) Then
                        .FolderAlleEinstellungen = IO.Path.GetDirectoryName(DefaultSettingsFile)
                        If Not .FolderAlleEinstellungen.EndsWith("\") Then
                            .FolderAlleEinstellungen &= "\"
                        End If
                    End If
                    ' The user-chosen settings folder is kept only if it exists and passes the
                    ' copy, read and write permission checks, each with 5000 as its argument. Any
                    ' failure turns the choice off but keeps the folder text.
                    If .APPEinstellungenPfadWaehlbar Then
                        If System.IO.Directory.Exists(.FolderAlleEinstellungen) Then

                            If UserPermission(.FolderAlleEinstellungen, "FileCopy", 5000) Then
                                If UserPermission(.FolderAlleEinstellungen, "FileRead", 5000) Then
                                    If UserPermission(.FolderAlleEinstellungen, "FileWrite", 5000) Then
                                    Else
                                        .APPEinstellungenPfadWaehlbar = False
                                    End If
                                Else
                                    .APPEinstellungenPfadWaehlbar = False
                                End If
                            Else
                                .APPEinstellungenPfadWaehlbar = False
                            End If
                        Else
                            ' The dialog is minimized while the missing-path message, which uses
                            ' language entry 32, is shown, and is restored afterwards.
                            Me.WindowState = FormWindowState.Minimized
                            InfoPathDoesntExist(.FolderAlleEinstellungen, Lng.Einstellungen(32))
                            .APPEinstellungenPfadWaehlbar = False
                            Me.WindowState = FormWindowState.Normal
                        End If
                    End If

                    .VerzoegerungsZeitBeimBCStart = AktuellerWert(txtVerzoegerungszeitBeiBCStart.Text, 2)
                    .UebergebenImEinzelllauf = chkEinzelllauf.Checked
                    .UebergebenImMehrfachlauf = chkMehrfachlauf.Checked
                    .UebergebenImPalettenlauf = chkPalettenlauf.Checked
                    .LoadDefaultValuesPallet = ChkLoadDefaultValPallet.Checked
                    ' SelectedIndex is stored as is, so an empty selection saves -1.
                    .Name_1 = cbx_Name_1.SelectedIndex
                    .Name_2 = cbx_Name_2.SelectedIndex
                    .Name_3 = cbx_Name_3.SelectedIndex
                    .Name_4 = cbx_Name_4.SelectedIndex
                    .ProgrammkopiePfadGesetzt = chk_ProgrammHauptAuswaehlen.Checked
                    ' The copy path is updated only while its option is on. Otherwise the
                    ' previously stored path is kept.
                    If .ProgrammkopiePfadGesetzt Then .ProgrammkopiePfad = TbRoutineKopiePath.Text
                    .ProgrammAuswahlSperren = ChkProgrammAuswahlSperren.Checked
                    ' Locking program selection clears the main window's program label to "...".
                    ' The pallet start check further down then sees "..." and disables that
                    ' button.
                    If .ProgrammAuswahlSperren Then FrmHaupt.lbl_AusgewaehltesProgramm.Text = "..."
                    FrmHaupt.dgvMessauftragMehrfachlauf.DefaultCellStyle.ForeColor = .FarbeMessen
                    .MessungMitLokalerProgrammKopie = chkMessungMitLokalerProgrammKopie.Checked
                    .ProgrammDefaultPath = TbTempOrdnerFuerMessablauf.Text
                    ' Same existence and permission checks as for the settings folder, here for
                    ' the local program copy folder. A failure turns local copies off, and a
                    ' missing folder gets the message with language entry 34.
                    If .MessungMitLokalerProgrammKopie Then
                        If System.IO.Directory.Exists(.ProgrammDefaultPath) Then

                            If UserPermission(.ProgrammDefaultPath, "FileCopy", 5000) Then
                                If UserPermission(.ProgrammDefaultPath, "FileRead", 5000) Then
                                    If UserPermission(.ProgrammDefaultPath, "FileWrite", 5000) Then
                                    Else
                                        .MessungMitLokalerProgrammKopie = False
                                    End If
                                Else
                                    .MessungMitLokalerProgrammKopie = False
                                End If
                            Else
                                .MessungMitLokalerProgrammKopie = False
                            End If
                        Else
                            Me.WindowState = FormWindowState.Minimized
                            InfoPathDoesntExist(.ProgrammDefaultPath, Lng.Einstellungen(34))
                            .MessungMitLokalerProgrammKopie = False
                            Me.WindowState = FormWindowState.Normal
                        End If
                    End If
                    .ProgrammMitDoppelklickStarten = chkProgrammMitDoppelklickStarten.Checked
                    ' The stored flag is the inverse of the check box: a checked split pattern
                    ' means the barcode is split.
                    .BarcodeNichtSplitten = Not ChkUseSplittPattern.Checked
                    .ParameterEingabemoeglichkeitBeiPalettenlaufSperren = chk_ParameterEingabemoeglichkeitBeiPalettenlaufSperren.Checked
                    .ShowClampingNumber = Chk_ShowClampingNumber.Checked
                    ' The clamping number size is read from the application's ini file in the
                    ' settings folder, with 52 as the fallback. It is read only when the number is
                    ' shown, and CDbl throws if the entry is not numeric.
                    If .ShowClampingNumber Then .ClampingNumSize = CDbl(IniRead("AppSettings", "ClampingNumSize", CStr(52), Path.Combine(.FolderAlleEinstellungen, Application.ProductName & ".ini")))
                    .OriginAfterAbortMulti = Chk_OriginAfterAbortMulti.Checked
                    .OriginAfterAbortPallet = Chk_OriginAfterAbortPallet.Checked
                    ' The abort handlers above guarantee that at least one option in each group is
                    ' true when these are copied.
                    .AbortOptionsMulti.Restart = ChkRestartMulti.Checked
                    .AbortOptionsMulti.NextMR = ChkNextMrMulti.Checked
                    .AbortOptionsMulti.Abort = ChkAbortMulti.Checked
                    .AbortOptionsPallet.Restart = ChkRestartPallet.Checked
                    .AbortOptionsPallet.NextMR = ChkNextMrPallet.Checked
                    .AbortOptionsPallet.Abort = ChkAbortPallet.Checked

                    ' A label longer than three characters means a program is selected, as opposed
                    ' to "..." (length 3). Then the lock setting decides whether pallet parameters
                    ' can be edited. With no program selected, editing always stays allowed.
                    Select Case FrmHaupt.lbl_AusgewaehltesProgramm.Text.Length > 3
                        Case True
                            EingabemoeglichkeitParameterPalettenlauf(Not .ParameterEingabemoeglichkeitBeiPalettenlaufSperren)
                        Case Else
                            EingabemoeglichkeitParameterPalettenlauf(True)
                    End Select

                    ProgrammPfadBestandsteileErmitteln()
                    FrmHaupt.but_PPHinzu.Enabled = Not .ProgrammAuswahlSperren
                    FrmHaupt.BtLoadRoutine.Enabled = Not .ProgrammAuswahlSperren
                    ' With no program selected the pallet start button is always disabled.
                    ' Otherwise it is enabled unless program selection is locked.
                    Select Case FrmHaupt.lbl_AusgewaehltesProgramm.Text = "..."
                        Case True
                            FrmHaupt.but_Palettenprogramm_Start.Enabled = False
                        Case Else
                            FrmHaupt.but_Palettenprogramm_Start.Enabled = Not .ProgrammAuswahlSperren
                    End Select
                    FrmHaupt.ProgrammStartenMenu.Enabled = Not .ProgrammAuswahlSperren
                    .StartMitListeMehrfachlauf = rbtListeMehrfachlauf.Checked
                    .StartMitListePalettenlauf = rbtListePalettenlauf.Checked
                    .NachProgrammStartRemotePanelAktivierenEinfachlauf = chkNachProgrammStartRemotePanelAktivierenEinfachlauf.Checked
                    .NachProgrammStartRemotePanelAktivierenMehrfachlauf = chkNachProgrammStartRemotePanelAktivierenMehrfachlauf.Checked
                    .NachProgrammStartRemotePanelAktivierenPalettenlauf = chkNachProgrammStartRemotePanelAktivierenPalettenlauf.Checked
                    .ZuletztVerwendeteVariablenwertFuerJedesProgrammVorschlagen = chkZuletztVerwendeteVariablenwertFuerJedesProgrammVorschlagen.Checked
                    .LetzteVariablenAutomatischUebernehmen = rbtNurEinmal.Checked
                    ' A start program is kept only if its file exists. Otherwise the name resets
                    ' to "..." and starting it automatically after scanning is switched off, so no
                    ' missing file is ever stored as active.
                    If File.Exists(lblStartProgrammNameEinfachlauf.Text) Then
                        .NachEinscannenImmerEinProgrammStartenEinfachlauf = chkNachEinscannenImmerEinProgrammStartenEinfachlauf.Checked
                        .StartProgrammNameEinfachlauf = lblStartProgrammNameEinfachlauf.Text
                    Else
                        .StartProgrammNameEinfachlauf = "..."
                        .NachEinscannenImmerEinProgrammStartenEinfachlauf = False
                    End If
                    If File.Exists(lblStartProgrammNamePalettenlauf.Text) Then
                        .NachEinscannenImmerEinProgrammStartenPalettenlauf = chkNachEinscannenImmerEinProgrammStartenPalettenlauf.Checked
                        .StartProgrammNamePalettenlauf = lblStartProgrammNamePalettenlauf.Text
                    Else
                        .StartProgrammNamePalettenlauf = "..."
                        .NachEinscannenImmerEinProgrammStartenPalettenlauf = False
                    End If

                    ' Each add-on hook has an on/off flag below and a method list taken from its
                    ' own grid. The flag and the list are stored independently, so a list is kept
                    ' even while its hook is off.
                    .UseAddOns.UseAddOnStartOfOperatorInterface.Use = chkUseAddOnStartOfOperatorInterface.Checked
                    .UseAddOns.UseAddOnBeforeProgramStart.Use = chkUseAddOnBeforeProgramStart.Checked
                    .UseAddOns.UseAddOnBeforeProgramClose.Use = chkUseAddOnBeforeProgramClose.Checked
                    .UseAddOns.UseAddOnIfProgramClosed.Use = chkUseAddOnIfProgramClosed.Checked
                    .UseAddOns.UseAddOnAfterReceivedDataFromBarCodeReader.Use = chkUseAddOnAfterReceivedDataFromBarCodeReader.Checked
                    .UseAddOns.UseAddOnAfterReceivedDataFromBarCodeReaderForTextBox.Use = chkUseAddOnAfterReceivedDataFromBarCodeReaderForTheTextBox.Checked
                    .UseAddOns.UseAddOnAfterCreatingFileForSettingsByPalletRun.Use = chkUseAddOnAfterCreatingFileForSettingsByPalletRun.Checked
                    .UseAddOns.UseAddOnAfterPartProgramWasOpen.Use = chkUseAddOnAfterPartProgramWasOpen.Checked
                    .UseAddOns.UseAddOnAfterClosingOfPictureForm.Use = ChkUseAddOnAfterClosingOfPictureForm.Checked

                    .UseAddOns.UseAddOnStartOfOperatorInterface.ListOfUsedMethod = CStr(CreateStringWithAllAddOns(dgvUseAddOnStartOfOperatorInterface))
                    .UseAddOns.UseAddOnBeforeProgramStart.ListOfUsedMethod = CStr(CreateStringWithAllAddOns(dgvUseAddOnBeforeProgramStart))
                    .UseAddOns.UseAddOnBeforeProgramClose.ListOfUsedMethod = CStr(CreateStringWithAllAddOns(dgvUseAddOnBeforeProgramClose))
                    .UseAddOns.UseAddOnIfProgramClosed.ListOfUsedMethod = CStr(CreateStringWithAllAddOns(dgvUseAddOnIfProgramClosed))
                    .UseAddOns.UseAddOnAfterReceivedDataFromBarCodeReader.ListOfUsedMethod = CStr(CreateStringWithAllAddOns(dgvUseAddOnAfterReceivedDataFromBarCodeReader))
                    .UseAddOns.UseAddOnAfterReceivedDataFromBarCodeReaderForTextBox.ListOfUsedMethod = CStr(CreateStringWithAllAddOns(dgvUseAddOnAfterReceivedDataFromBarCodeReaderForTheTextBox))
                    .UseAddOns.UseAddOnAfterCreatingFileForSettingsByPalletRun.ListOfUsedMethod = CStr(CreateStringWithAllAddOns(dgvUseAddOnAfterCreatingFileForSettingsByPalletRun))
                    .UseAddOns.UseAddOnAfterPartProgramWasOpen.ListOfUsedMethod = CStr(CreateStringWithAllAddOns(dgvUseAddOnAfterPartProgramWasOpen))
                    .UseAddOns.UseAddOnAfterClosingOfPictureForm.ListOfUsedMethod = CStr(CreateStringWithAllAddOns(DgvUseAddOnAfterClosingOfPictureForm))

                    .RunExternalApplication.AplicationFullName = TbAplicationFullName.Text
                    .RunExternalApplication.Run = chkAplicationRun.Checked

                    .PCDMIS_AutoStart = Chk_PcdAutoStart.Checked

                    .IgnorePcdMsg.MoveWristMulti = ChkMsgMoveWristMulti.Checked
                    .IgnorePcdMsg.MoveWristPallet = ChkMsgMoveWristPallet.Checked

                    ' The page list is collected last among the options so it reflects the final
                    ' state of the page boxes.
                    .UseOptions = CollectUsedPages()

                    .MultiplePallet.Enabled = ChbEnableMultiPallet.Checked
                    .MultiplePallet.UseDefinedStartOffset = ChkUseDefinedStartOffset.Checked
                    .MultiplePallet.PresetDefinedStartOffset = ChkPresetDefinedStartOffset.Checked

                    ' The read-only flag just taken from the dialog is passed to the write, so it
                    ' already applies to this save.
                    EinstellungenSchreiben(APPSetting.SettingsReadOnly)

                End With

            End If

            ' An empty UseOptions splits into a single empty entry, not an empty array.
            usePages = APPSetting.UseOptions.Split(","c)
            ' Rebuilds the main window's visible run pages from the stored list, passing the row
            ' of LblSingle in FrmHaupt.TlpHome as the position.
            Call mdlTabControl.ShowUsedOptions(FrmHaupt.TlpHome, usePages, FrmHaupt.TlpHome.GetRow(FrmHaupt.LblSingle), True, runLabel)
            EnableDisableFunctions()

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try

    End Sub

    Private Sub ChbEnableMultiPallet_CheckedChanged(sender As Object, e As EventArgs) Handles ChbEnableMultiPallet.CheckedChanged
        Try
            ' The main window's multi-pallet choice is enabled or disabled as soon as this box
            ' changes, before the settings are applied or saved.
            FrmHaupt.RbMultiPallet.Enabled = ChbEnableMultiPallet.Checked
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

End Class
