' Settings dialog logic that copies every control value into the shared APPSetting object, pushes
' the dependent state straight onto FrmHaupt, saves it with EinstellungenSchreiben and then closes
' through FormBeenden. Before saving, the two chosen folders are checked for existence and for
' copy, read and write rights, and an option that depends on a folder is switched off when a check
' fails. FormBeenden then settles the multi-pallet start offsets: on an OK result it takes them
' from the grid and the file, otherwise it restores the offset flags held in useMPDefOffset and
' usePresetOffset. The FormClosed handler can switch barcode file reading back on and shows the
' main form again.
Imports System.IO
Imports System.ComponentModel

Partial Public Class FrmEinstellungen
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each assignment runs inside one Try, so an exception such as CInt failing on empty or
    ''' non-numeric text jumps to the Catch. The remaining assignments, EinstellungenSchreiben and
    ''' FormBeenden are then skipped, and the dialog stays open.
    ''' </summary>
    Private Sub But_Uebernehmen_Click(sender As Object, e As EventArgs) Handles but_Uebernehmen.Click
        Dim pass As Boolean = True
        Try
            ' When the application was started from the command line, the whole With block is
            ' skipped and only the page refresh and the close below run.
            If GestartetMitCommandZeile = False Then
                With APPSetting
                    .BarCodeImmerWaehlbar = chk_BarCodeImmerWaehlbar.Checked
                    .PCDMIS_Unsichtbar = chk_Unsichtbar.Checked

                    ' Visibility is applied to PCD.App at once, and the Select reads it back: when
                    ' hidden, closing the program at the end is forced on; when visible, the
                    ' stored ProgrammAmEndeSchliessen preference is restored to the checkbox.
                    PCD.App.Visible = Not .PCDMIS_Unsichtbar
                    Select Case PCD.App.Visible
                        Case True
                            If pass Then
                                FrmHaupt.cbx_ProgrammAmEndeSchliessen.Checked = .ProgrammAmEndeSchliessen
                            End If
                        Case False
                            FrmHaupt.cbx_ProgrammAmEndeSchliessen.Checked = True
                    End Select
                    ' The enabled state comes from Freigabe, not from either checkbox value set
                    ' above.
                    FrmHaupt.cbx_ProgrammAmEndeSchliessen.Enabled = Freigabe
                    Listenpfad = lbl_Listenpfad.Text
                    .BarCodeStatus.ActivateLastStatus = chkActivateLastStatus.Checked

                    ' The raw text is assigned without parsing. The two CInt lines below throw on
                    ' empty or non-numeric text, which aborts the whole apply through the Catch.
                    .WarnGrenze = tbxWarningLimit.Text
                    .ShutDownCounter = CInt(tbxShutDownCounter.Text)
                    .WaitTimeOnStartPCDMIS = CInt(tbxWaitTimeOnStartPCDMIS.Text)
                    .CancelTraceName = TbCancelTraceField.Text

                    .SaveCloseProgramOptionEverytime = chkSaveCloseProgramOptionEverytime.Checked
                    .StartBarcodeReadingByHand = chkStartBarcodeReadingByHand.Checked

                    .ReadBarcodeFromFile = chkReadBarcodeFromFile.Checked
                    .BarcodeFileForReading = lblBarcodeStartFile.Text

                    .NachLadenVomProgrammZuVorrichtungWechseln = chkNachLadenVomProgrammZuVorrichtungWechseln.Checked
                    .ShowImageAfterLoadRoutine = ChShowImageAfterLoadRoutine.Checked

                    ' The same helper is used again for the barcode start delay, with 2 in place
                    ' of 5 as the second argument.
                    .AnzeigeDauerBarcodeStart = AktuellerWert(tbx_AnzeigeDauerBeiBarcodestart.Text, 5)

                    .BildBeiBCAnzeigen = chk_BildBeiBCAnzeigen.Checked
                    .AufBarCodeFokusSetzen = chk_AufBarCodeFokusSetzen.Checked
                    .KurzberichtAnzeigen = cbx_KurzberichtAnzeigen.Checked
                    .APPImmerVorne = chk_APPImmerVorne.Checked

                    ' The main form's TopMost follows the new setting at once.
                    FrmHaupt.TopMost = .APPImmerVorne

                    .APP_Minimieren = chk_APPMinimieren.Checked

                    .LogDateiSchreiben = chk_PPLogdateiSchreiben.Checked

                    ' Each colour is read from the BackColor of its preview panel, so whatever
                    ' colour the user gave a panel becomes the stored value.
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

                    .BestaetigungBeiPPStartManuellOhneBestaetigungEinfachlauf = chkBestaetigungBeiPPStartManuellOhneBestaetigungEinfachlauf.Checked
                    .BestaetigungBeiPPStartManuellOhneBestaetigungPalettenlauf = chk_BestaetigungBeiPPStartManuellOhneBestaetigungPalettenlauf.Checked

                    .APPEinstellungenPfadWaehlbar = chk_APPEinstellungenPfadWaehlbar.Checked
                    .FolderAlleEinstellungen = lbl_Einstellungenpfad.Text

                    ' The settings folder stays selectable only if it exists and
                    ' DirectoryPermissionsExist returns True for FileCopy, then FileRead, then
                    ' FileWrite, each asked through a fresh UserAccessRights. The first failing
                    ' check clears the flag and skips the rest. For example, copy and read granted
                    ' but write denied gives False, while FolderAlleEinstellungen still keeps the
                    ' chosen path.
                    If .APPEinstellungenPfadWaehlbar Then
                        If IO.Directory.Exists(.FolderAlleEinstellungen) Then
                            Dim ok As Boolean
                            Dim useRights As UserAccessRights

                            ok = False
                            useRights = New UserAccessRights(.FolderAlleEinstellungen)
                            Dim copyDir As Boolean = useRights.DirectoryPermissionsExist(.FolderAlleUserEinstellungen,
                                                                                         .FolderAlleEinstellungen,
                                                                                         "FileCopy")
                            If copyDir Then
                                Dim readDir As Boolean

                                useRights = New UserAccessRights(.FolderAlleEinstellungen)
                                readDir = useRights.DirectoryPermissionsExist(.FolderAlleUserEinstellungen,
                                                                              .FolderAlleEinstellungen,
                                                                              "FileRead")

                                If readDir Then
                                    Dim writeDir As Boolean

                                    useRights = New UserAccessRights(.FolderAlleEinstellungen)
                                    writeDir = useRights.DirectoryPermissionsExist(.FolderAlleUserEinstellungen,
                                                                              .FolderAlleEinstellungen,
                                                                              "FileWrite")
                                    If writeDir = False Then
                                        .APPEinstellungenPfadWaehlbar = False
                                    End If
                                Else
                                    .APPEinstellungenPfadWaehlbar = False
                                End If
                            Else
                                .APPEinstellungenPfadWaehlbar = False
                            End If
                        Else
                            ' The dialog is minimized while InfoPathDoesntExist reports the
                            ' missing folder, then restored to Normal.
                            WindowState = FormWindowState.Minimized
                            InfoPathDoesntExist(.FolderAlleEinstellungen, Lng.Einstellungen(32))
                            .APPEinstellungenPfadWaehlbar = False

                            WindowState = FormWindowState.Normal
                        End If
                    End If

                    ' The text goes through the same AktuellerWert helper as the barcode display
                    ' duration, here with 2 as the second argument.
                    .VerzoegerungsZeitBeimBCStart = AktuellerWert(txtVerzoegerungszeitBeiBCStart.Text, 2)

                    .UebergebenImEinzelllauf = chkEinzelllauf.Checked
                    .UebergebenImMehrfachlauf = chkMehrfachlauf.Checked
                    .UebergebenImPalettenlauf = chkPalettenlauf.Checked
                    .LoadDefaultValuesPallet = ChkLoadDefaultValPallet.Checked
                    ' SelectedIndex is stored, so the stored value is -1 for a combo box with
                    ' nothing selected.
                    .Name_1 = cbx_Name_1.SelectedIndex
                    .Name_2 = cbx_Name_2.SelectedIndex
                    .Name_3 = cbx_Name_3.SelectedIndex
                    .Name_4 = cbx_Name_4.SelectedIndex
                    .ProgrammkopiePfadGesetzt = chk_ProgrammHauptAuswaehlen.Checked
                    ' The copy path is overwritten only while the option is on; otherwise the
                    ' previous ProgrammkopiePfad is kept.
                    If .ProgrammkopiePfadGesetzt = True Then
                        .ProgrammkopiePfad = TbRoutineKopiePath.Text
                    End If

                    .ProgrammAuswahlSperren = ChkProgrammAuswahlSperren.Checked

                    ' Locking program selection replaces the shown program name with the "..."
                    ' placeholder, which the checks at 217 and 228 then rely on.
                    If .ProgrammAuswahlSperren = True Then
                        FrmHaupt.lbl_AusgewaehltesProgramm.Text = "..."
                    End If

                    FrmHaupt.dgvMessauftragMehrfachlauf.DefaultCellStyle.ForeColor = .FarbeMessen
                    .MessungMitLokalerProgrammKopie = chkMessungMitLokalerProgrammKopie.Checked

                    .ProgrammDefaultPath = lblTempOrdnerFuerMessablauf.Text

                    ' The same exist, copy, read and write chain as for the settings folder is run
                    ' on the temporary program folder. A missing folder or any missing right
                    ' switches measuring with a local program copy off.
                    If .MessungMitLokalerProgrammKopie Then

                        If IO.Directory.Exists(.ProgrammDefaultPath) Then
                            Dim ok As Boolean
                            Dim useRights As UserAccessRights

                            ok = False
                            useRights = New UserAccessRights(.ProgrammDefaultPath)
                            Dim copyDir As Boolean = useRights.DirectoryPermissionsExist(.FolderAlleUserEinstellungen,
                                                                                         .ProgrammDefaultPath,
                                                                                         "FileCopy")
                            If copyDir Then
                                Dim readDir As Boolean

                                useRights = New UserAccessRights(.ProgrammDefaultPath)
                                readDir = useRights.DirectoryPermissionsExist(.FolderAlleUserEinstellungen,
                                                                              .ProgrammDefaultPath,
                                                                              "FileRead")

                                If readDir Then
                                    Dim writeDir As Boolean

                                    useRights = New UserAccessRights(.ProgrammDefaultPath)
                                    writeDir = useRights.DirectoryPermissionsExist(.FolderAlleUserEinstellungen,
                                                                              .ProgrammDefaultPath,
                                                                              "FileWrite")

                                    If writeDir = False Then
                                        .MessungMitLokalerProgrammKopie = False
                                    End If
                                Else
                                    .MessungMitLokalerProgrammKopie = False
                                End If
                            Else
                                .MessungMitLokalerProgrammKopie = False
                            End If
                        Else
                            WindowState = FormWindowState.Minimized
                            InfoPathDoesntExist(.ProgrammDefaultPath, Lng.Einstellungen(34))
                            .MessungMitLokalerProgrammKopie = False
                            WindowState = FormWindowState.Normal
                        End If
                    End If

                    .ProgrammMitDoppelklickStarten = chkProgrammMitDoppelklickStarten.Checked

                    ' The setting is stored inverted: a checked split-pattern box means
                    ' BarcodeNichtSplitten is False.
                    .BarcodeNichtSplitten = Not ChkUseSplittPattern.Checked

                    .ParameterEingabemoeglichkeitBeiPalettenlaufSperren = chk_ParameterEingabemoeglichkeitBeiPalettenlaufSperren.Checked

                    .ShowClampingNumber = Chk_ShowClampingNumber.Checked
                    If .ShowClampingNumber Then
                        ' The size is reread from the AppSettings section, key ClampingNumSize, of
                        ' an INI file named after Application.ProductName in the settings folder,
                        ' with 52 as the fallback. When the option is off, the previous size is
                        ' kept.
                        .ClampingNumSize = IniRead("AppSettings", "ClampingNumSize", 52, Path.Combine(.FolderAlleEinstellungen, Application.ProductName.ToString & ".ini"))

                    End If

                    .OriginAfterAbortMulti = Chk_OriginAfterAbortMulti.Checked
                    .OriginAfterAbortPallet = Chk_OriginAfterAbortPallet.Checked

                    .AbortOptionsMulti.Restart = ChkRestartMulti.Checked
                    .AbortOptionsMulti.NextMR = ChkNextMrMulti.Checked
                    .AbortOptionsMulti.Abort = ChkAbortMulti.Checked

                    .AbortOptionsPallet.Restart = ChkRestartPallet.Checked
                    .AbortOptionsPallet.NextMR = ChkNextMrPallet.Checked
                    .AbortOptionsPallet.Abort = ChkAbortPallet.Checked

                    ' A program name longer than three characters counts as a selected program,
                    ' and then the parameter lock decides. The three-character "..." placeholder
                    ' or anything shorter always enables parameter input.
                    If FrmHaupt.lbl_AusgewaehltesProgramm.Text.Length > 3 Then
                        EingabemoeglichkeitParameterPalettenlauf(Not .ParameterEingabemoeglichkeitBeiPalettenlaufSperren)
                    Else
                        EingabemoeglichkeitParameterPalettenlauf(True)
                    End If

                    ProgrammPfadBestandsteileErmitteln()

                    FrmHaupt.but_PPHinzu.Enabled = Not .ProgrammAuswahlSperren
                    FrmHaupt.BtLoadRoutine.Enabled = Not .ProgrammAuswahlSperren

                    ' With the "..." placeholder the pallet start button is disabled whatever the
                    ' lock says; with a real name it is enabled only when selection is not locked.
                    Select Case FrmHaupt.lbl_AusgewaehltesProgramm.Text = "..."
                        Case True
                            FrmHaupt.but_Palettenprogramm_Start.Enabled = False
                        Case False
                            FrmHaupt.but_Palettenprogramm_Start.Enabled = Not .ProgrammAuswahlSperren
                    End Select

                    FrmHaupt.ProgrammStartenMenu.Enabled = Not .ProgrammAuswahlSperren

                    .StartMitListeMehrfachlauf = rbtListeMehrfachlauf.Checked
                    .StartMitListePalettenlauf = rbtListePalettenlauf.Checked

                    .NachProgrammStartRemotePanelAktivierenEinfachlauf = chkNachProgrammStartRemotePanelAktivierenEinfachlauf.Checked
                    .NachProgrammStartRemotePanelAktivierenMehrfachlauf = chkNachProgrammStartRemotePanelAktivierenMehrfachlauf.Checked
                    .NachProgrammStartRemotePanelAktivierenPalettenlauf = chkNachProgrammStartRemotePanelAktivierenPalettenlauf.Checked

                    .ZuletztVerwendeteVariablenwertFuerJedesProgrammVorschlagen = chkZuletztVerwendeteVariablenwertFuerJedesProgrammVorschlagen.Checked
                    ' One radio button decides whether the last variables are taken over
                    ' automatically.
                    .LetzteVariablenAutomatischUebernehmen = rbtNurEinmal.Checked

                    ' A start program is accepted only if its file exists. Otherwise the name is
                    ' reset to "..." and auto-start is forced off, so the flag is never left on
                    ' for a missing file.
                    If File.Exists(lblStartProgrammNameEinfachlauf.Text) Then

                        .NachEinscannenImmerEinProgrammStartenEinfachlauf = chkNachEinscannenImmerEinProgrammStartenEinfachlauf.Checked
                        .StartProgrammNameEinfachlauf = lblStartProgrammNameEinfachlauf.Text
                    Else
                        .StartProgrammNameEinfachlauf = "..."
                        .NachEinscannenImmerEinProgrammStartenEinfachlauf = False
                    End If

                    ' Same existence rule for the pallet run start program.
                    If File.Exists(lblStartProgrammNamePalettenlauf.Text) Then
                        .NachEinscannenImmerEinProgrammStartenPalettenlauf = chkNachEinscannenImmerEinProgrammStartenPalettenlauf.Checked
                        .StartProgrammNamePalettenlauf = lblStartProgrammNamePalettenlauf.Text
                    Else
                        .StartProgrammNamePalettenlauf = "..."
                        .NachEinscannenImmerEinProgrammStartenPalettenlauf = False
                    End If

                    ' Each add-on hook gets its on/off flag here and its method list from the
                    ' matching grid below.
                    .UseAddOns.UseAddOnStartOfOperatorInterface.Use = chkUseAddOnStartOfOperatorInterface.Checked
                    .UseAddOns.UseAddOnBeforeProgramStart.Use = chkUseAddOnBeforeProgramStart.Checked
                    .UseAddOns.UseAddOnBeforeProgramClose.Use = chkUseAddOnBeforeProgramClose.Checked
                    .UseAddOns.UseAddOnIfProgramClosed.Use = chkUseAddOnIfProgramClosed.Checked

                    .UseAddOns.UseAddOnAfterReceivedDataFromBarCodeReader.Use = chkUseAddOnAfterReceivedDataFromBarCodeReader.Checked
                    .UseAddOns.UseAddOnAfterReceivedDataFromBarCodeReaderForTextBox.Use = chkUseAddOnAfterReceivedDataFromBarCodeReaderForTheTextBox.Checked
                    .UseAddOns.UseAddOnAfterCreatingFileForSettingsByPalletRun.Use = chkUseAddOnAfterCreatingFileForSettingsByPalletRun.Checked
                    .UseAddOns.UseAddOnAfterPartProgramWasOpen.Use = chkUseAddOnAfterPartProgramWasOpen.Checked
                    .UseAddOns.UseAddOnAfterClosingOfPictureForm.Use = ChkUseAddOnAfterClosingOfPictureForm.Checked

                    ' CreateStringWithAllAddOns turns each hook's grid into the string stored as
                    ' its list of methods.
                    .UseAddOns.UseAddOnStartOfOperatorInterface.ListOfUsedMethod = CreateStringWithAllAddOns(dgvUseAddOnStartOfOperatorInterface)
                    .UseAddOns.UseAddOnBeforeProgramStart.ListOfUsedMethod = CreateStringWithAllAddOns(dgvUseAddOnBeforeProgramStart)
                    .UseAddOns.UseAddOnBeforeProgramClose.ListOfUsedMethod = CreateStringWithAllAddOns(dgvUseAddOnBeforeProgramClose)
                    .UseAddOns.UseAddOnIfProgramClosed.ListOfUsedMethod = CreateStringWithAllAddOns(dgvUseAddOnIfProgramClosed)

                    .UseAddOns.UseAddOnAfterReceivedDataFromBarCodeReader.ListOfUsedMethod = CreateStringWithAllAddOns(dgvUseAddOnAfterReceivedDataFromBarCodeReader)
                    .UseAddOns.UseAddOnAfterReceivedDataFromBarCodeReaderForTextBox.ListOfUsedMethod = CreateStringWithAllAddOns(dgvUseAddOnAfterReceivedDataFromBarCodeReaderForTheTextBox)
                    .UseAddOns.UseAddOnAfterCreatingFileForSettingsByPalletRun.ListOfUsedMethod = CreateStringWithAllAddOns(dgvUseAddOnAfterCreatingFileForSettingsByPalletRun)
                    .UseAddOns.UseAddOnAfterPartProgramWasOpen.ListOfUsedMethod = CreateStringWithAllAddOns(dgvUseAddOnAfterPartProgramWasOpen)
                    .UseAddOns.UseAddOnAfterClosingOfPictureForm.ListOfUsedMethod = CreateStringWithAllAddOns(DgvUseAddOnAfterClosingOfPictureForm)


                    ' The external application path is taken from the label text as it stands,
                    ' without an existence check.
                    .RunExternalApplication.AplicationFullName = lblAplicationFullName.Text
                    .RunExternalApplication.Run = chkAplicationRun.Checked

                    .PCDMIS_AutoStart = Chk_PcdAutoStart.Checked

                    .IgnorePcdMsg.MoveWristMulti = ChkMsgMoveWristMulti.Checked
                    .IgnorePcdMsg.MoveWristPallet = ChkMsgMoveWristPallet.Checked


                    ' UseOptions is stored as a comma-separated string, which is split again on
                    ' commas after saving.
                    .UseOptions = CollectUsedPages()


                    .MultiplePallet.Enabled = ChbEnableMultiPallet.Checked
                    .MultiplePallet.UseDefinedStartOffset = ChkUseDefinedStartOffset.Checked
                    .MultiplePallet.PresetDefinedStartOffset = ChkPresetDefinedStartOffset.Checked

                    ' Saving happens only after every field is set, including the flags that the
                    ' folder checks corrected.
                    EinstellungenSchreiben()
                End With
            End If

            ' This also runs when the With block was skipped, rebuilding the visible option pages
            ' on TlpHome from the current UseOptions.
            usePages = APPSetting.UseOptions.Split(","c)
            ShowUsedOptions(FrmHaupt.TlpHome, usePages, True, runLabel)
            EnableDisableFunctions()

            ' FormBeenden is reached only when nothing above threw an exception.
            FormBeenden()
        Catch ex As Exception
            ' Only the stack trace is logged.
            WriteError(ex.StackTrace, True, False)
        End Try

    End Sub

    ''' <summary>
    ''' The main form's multi-pallet radio button follows this checkbox as soon as it is toggled,
    ''' before Apply is pressed.
    ''' </summary>
    Private Sub ChbEnableMultiPallet_CheckedChanged(sender As Object, e As EventArgs) Handles ChbEnableMultiPallet.CheckedChanged
        Try
            FrmHaupt.RbMultiPallet.Enabled = ChbEnableMultiPallet.Checked
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Closes the dialog, then either applies or restores the multi-pallet offset state depending
    ''' on DialogResult, and finally syncs the main form's pallet controls and shows it.
    ''' </summary>
    Private Sub FormBeenden()
        Try
            Me.Close()

            SetBarcodeFocusIfNeeded()

            If Me.DialogResult = DialogResult.OK Then
                ' Offsets are processed only when multi-pallet mode is in use and at least one
                ' pallet exists.
                If MultiPallet.Use AndAlso MultiPallet.Pallets.Count > 0 Then

                    Dim offsets As New BindingList(Of PalletRun.Cls_StartOffset)
                    ' Grid rows whose ID is null or empty are dropped. For example, rows with IDs
                    ' "A", "" and "B" give a list of two, which is then written to file by
                    ' DefinedOffsetsToFile.
                    For Each offset As PalletRun.Cls_StartOffset In DgvStartOffsets.DataSource

                        If Not String.IsNullOrEmpty(offset.ID) Then offsets.Add(offset)
                    Next

                    MultiPallet.DefinedOffset = offsets
                    PalletRun.Mdl_MultiPalletHelper.DefinedOffsetsToFile()

                    ' offsetChanged is True only when the new list differs from oriStartOffset
                    ' item by item under SequenceEqual's default equality and defined offsets are
                    ' in use. useMPOffsetChanged compares the current flag with the one held in
                    ' useMPDefOffset.
                    Dim offsetChanged As Boolean = Not MultiPallet.DefinedOffset.SequenceEqual(oriStartOffset) AndAlso MultiPallet.UseDefinedOffset
                    Dim useMPOffsetChanged As Boolean = (useMPDefOffset <> MultiPallet.UseDefinedOffset)
                    Dim doneChange As Boolean = False

                    ' When defined offsets were just switched on, the list is reloaded from the
                    ' file written above.
                    If useMPOffsetChanged AndAlso MultiPallet.UseDefinedOffset Then
                        MultiPallet.DefinedOffset = PalletRun.Mdl_MultiPalletHelper.DefinedOffsetsFromFile()

                    End If

                    ' Every pallet's StartOffset is replaced by a new ClsStartOffset, then the
                    ' grid is rebound at index 0 and its values reloaded. doneChange stops the
                    ' same rebind from running a second time below.
                    If offsetChanged Then
                        For Each palett As PalletRun.Multi.ClsPallets In MultiPallet.Pallets

                            palett.StartOffset = New PalletRun.Multi.ClsStartOffset
                        Next

                        FrmHaupt.SetMultiPalletDgvSource(MultiPallet.Pallets, 0)
                        FrmHaupt.SetPalletValues(0)
                        doneChange = True

                    End If

                    If useMPOffsetChanged Then

                        ' Switched on without an offset change, the grid is rebound here; switched
                        ' off, the StartOffset column is only hidden.
                        If MultiPallet.UseDefinedOffset Then
                            If Not doneChange Then
                                FrmHaupt.SetMultiPalletDgvSource(MultiPallet.Pallets, 0)
                                FrmHaupt.SetPalletValues(0)

                            End If

                        Else
                            FrmHaupt.DgvMultiPallet.Columns("StartOffset").Visible = False

                        End If
                    End If
                End If
            Else
                ' Any result other than OK copies the offset flags held in useMPDefOffset and
                ' usePresetOffset back into both MultiPallet and APPSetting, discarding toggles
                ' made in the dialog.
                MultiPallet.UseDefinedOffset = useMPDefOffset
                MultiPallet.PresetDefinedOffset = usePresetOffset

                APPSetting.MultiplePallet.UseDefinedStartOffset = useMPDefOffset
                APPSetting.MultiplePallet.PresetDefinedStartOffset = usePresetOffset

            End If

            ' When multi-pallet mode is in use but disabled in the settings, its use and start-up
            ' flags are cleared and Register_2 is called; otherwise the pallet controls follow the
            ' parameter-lock setting.
            If MultiPallet.Use Then
                If APPSetting.MultiplePallet.Enabled Then
                    FrmHaupt.PalletControlsEnableState(APPSetting.ParameterEingabemoeglichkeitBeiPalettenlaufSperren)
                Else
                    MultiPallet.Use = False
                    APPSetting.MultiplePallet.UseAtStart = False
                    FrmHaupt.Register_2()

                End If
            End If

            FrmHaupt.Show()
            FrmHaupt.Refresh()

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Barcode file reading is switched back on only when manual barcode start is off, restoring
    ''' the last status is on, and the last status was True.
    ''' </summary>
    Private Sub Frm_Einstellungen_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Try
            If APPSetting.StartBarcodeReadingByHand = False Then
                If APPSetting.BarCodeStatus.ActivateLastStatus Then
                    If APPSetting.BarCodeStatus.LastStatus Then
                        FrmHaupt.MenueBarcodeFileReadingActivateDoubleClick()
                    End If
                End If
            End If

            FrmHaupt.Show()
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' The dialog is hidden, not closed, so neither the FormClosed handler nor FormBeenden runs
    ''' here.
    ''' </summary>
    Private Sub BtChangePath_Click(sender As Object, e As EventArgs) Handles BtChangePath.Click
        Me.Hide()
        FrmChangePath.Show()
    End Sub

End Class
