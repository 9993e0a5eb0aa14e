Imports System.Linq
Imports System.ComponentModel
Imports System.IO
Imports Engine
Imports PCDMIS_OI.PalletRun

Partial Public Class FrmEinstellungen
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Copies every stored option from APPSetting into the form's controls and sets each dependent
    ''' control's Enabled or Visible state from the same setting, so the form opens consistent
    ''' without any CheckedChanged handler firing. The final steps bind the start-offset options to
    ''' MultiPallet and decide which option pages are shown. Any exception jumps to the single
    ''' Catch, so every control after the failing step keeps its previous value.
    ''' </summary>
    Private Sub AktiviereEinstellungen()
        Try

            ' Clearing first means a repeated call does not append a second copy of the localized
            ' entries to cbx_Name_1.
            cbx_Name_1.Items.Clear()
            cbx_Name_2.Items.Clear()
            cbx_Name_3.Items.Clear()
            cbx_Name_4.Items.Clear()

            tbxWarningLimit.Text = APPSetting.WarnGrenze

            tbxShutDownCounter.Text = APPSetting.ShutDownCounter

            tbxWaitTimeOnStartPCDMIS.Text = APPSetting.WaitTimeOnStartPCDMIS

            TbCancelTraceField.Text = APPSetting.CancelTraceName

            ' The label and button for the single-run start program are only usable while the
            ' matching option is on. The checkbox Click handler further down keeps the same rule.
            chkNachEinscannenImmerEinProgrammStartenEinfachlauf.Checked = APPSetting.NachEinscannenImmerEinProgrammStartenEinfachlauf
            lblStartProgrammNameEinfachlauf.Enabled = APPSetting.NachEinscannenImmerEinProgrammStartenEinfachlauf
            lblStartProgrammNameEinfachlauf.Text = APPSetting.StartProgrammNameEinfachlauf
            butProgrammSetzenEinfachlauf.Enabled = APPSetting.NachEinscannenImmerEinProgrammStartenEinfachlauf

            lblStartProgrammNamePalettenlauf.Text = APPSetting.StartProgrammNamePalettenlauf
            ' The pallet start program is kept only if its file still exists on disk; the checked
            ' state is loaded only in that case.
            If File.Exists(lblStartProgrammNamePalettenlauf.Text) Then
                chkNachEinscannenImmerEinProgrammStartenPalettenlauf.Checked = APPSetting.NachEinscannenImmerEinProgrammStartenPalettenlauf
            Else
                ' A missing file switches the option off and writes the "..." placeholder back
                ' into APPSetting itself. Loading the form therefore changes the stored settings,
                ' not just the display.
                APPSetting.NachEinscannenImmerEinProgrammStartenPalettenlauf = False
                chkNachEinscannenImmerEinProgrammStartenPalettenlauf.Checked = False
                lblStartProgrammNamePalettenlauf.Text = "..."
                APPSetting.StartProgrammNamePalettenlauf = "..."
            End If
            ' These read the setting after the missing-file reset above, so a vanished program
            ' leaves the label and button disabled.
            lblStartProgrammNamePalettenlauf.Enabled = APPSetting.NachEinscannenImmerEinProgrammStartenPalettenlauf
            butProgrammSetzenPalettenlauf.Enabled = APPSetting.NachEinscannenImmerEinProgrammStartenPalettenlauf

            chkSaveCloseProgramOptionEverytime.Checked = APPSetting.SaveCloseProgramOptionEverytime

            chkStartBarcodeReadingByHand.Checked = APPSetting.StartBarcodeReadingByHand

            ' Without a valid licence the short-report checkbox is greyed out, but its stored
            ' value is still shown.
            cbx_KurzberichtAnzeigen.Enabled = License.EKLizenzGueltig
            cbx_KurzberichtAnzeigen.Checked = APPSetting.KurzberichtAnzeigen

            Chk_PcdAutoStart.Checked = APPSetting.PCDMIS_AutoStart

            chk_Unsichtbar.Checked = APPSetting.PCDMIS_Unsichtbar

            ' The colour swatches only display the stored colours here. The Click handlers below
            ' change only a swatch's BackColor and never write to APPSetting.
            anz_Markiert.BackColor = APPSetting.FarbeMessen

            anz_Demarkiert.BackColor = APPSetting.FarbeNichtMessen

            chk_APPImmerVorne.Checked = APPSetting.APPImmerVorne

            chk_BarCodeImmerWaehlbar.Checked = APPSetting.BarCodeImmerWaehlbar

            chk_APPMinimieren.Checked = APPSetting.APP_Minimieren

            chk_BildBeiBCAnzeigen.Checked = APPSetting.BildBeiBCAnzeigen

            anz_AbgeschlossenEinzell.BackColor = APPSetting.FarbeGemessen_IOEinzell ' ture / ture

            anz_AbgeschlossenMasseOOTEinzell.BackColor = APPSetting.FarbeGemessen_NIOEinzell ' true / false

            anz_AbgeschlossenMasseCritEinzel.BackColor = APPSetting.FarbeGemessen_CritEinzel ' true / false

            anz_Abgeschlossen.BackColor = APPSetting.FarbeGemessen_IO  'False / True

            anz_AbgeschlossenMasseOOT.BackColor = APPSetting.FarbeGemessen_NIO  'False / False

            anz_AbgeschlossenMasseCrit.BackColor = APPSetting.FarbeGemessen_Crit

            anz_MessungLaeuft.BackColor = APPSetting.FarbeInMessung

            chkBestaetigungBeiPPStartMitBCOhneBestaetigungEinfachlauf.Checked = APPSetting.BestaetigungBeiPPStartMitBCOhneBestaetigungEinfachlauf
            chk_BestaetigungBeiPPStartMitBCOhneBestaetigungMehrfachlauf.Checked = APPSetting.BestaetigungBeiPPStartMitBCOhneBestaetigungMehrfachlauf
            chk_BestaetigungBeiPPStartMitBCOhneBestaetigungPalettenlauf.Checked = APPSetting.BestaetigungBeiPPStartMitBCOhneBestaetigungPalettenlauf
            chkBestaetigungBeiPPStartManuellOhneBestaetigungEinfachlauf.Checked = APPSetting.BestaetigungBeiPPStartManuellOhneBestaetigungEinfachlauf
            chk_BestaetigungBeiPPStartManuellOhneBestaetigungPalettenlauf.Checked = APPSetting.BestaetigungBeiPPStartManuellOhneBestaetigungPalettenlauf

            chkNachLadenVomProgrammZuVorrichtungWechseln.Checked = APPSetting.NachLadenVomProgrammZuVorrichtungWechseln

            chkZuletztVerwendeteVariablenwertFuerJedesProgrammVorschlagen.Checked = APPSetting.ZuletztVerwendeteVariablenwertFuerJedesProgrammVorschlagen
            ' rbtNurEinmal is checked straight from LetzteVariablenAutomatischUebernehmen. Its
            ' Enabled state is set further down from UebergebenImMehrfachlauf.
            rbtNurEinmal.Checked = APPSetting.LetzteVariablenAutomatischUebernehmen
            ChShowImageAfterLoadRoutine.Checked = APPSetting.ShowImageAfterLoadRoutine

            TbListenpfad.Text = Listenpfad
            TbListenpfad.Hint = Path.GetDirectoryName(DefaultSettingsFile)
            LblListPath.Text = Lng.Einstellungen(16)

            chk_AufBarCodeFokusSetzen.Checked = APPSetting.AufBarCodeFokusSetzen

            chk_PPLogdateiSchreiben.Checked = APPSetting.LogDateiSchreiben

            ChbProbeValidation.Checked = APPSetting.ProbeValidation

            tbx_AnzeigeDauerBeiBarcodestart.Text = APPSetting.AnzeigeDauerBarcodeStart
            chk_ProgrammkopieAnlegen.Checked = APPSetting.ProgrammkopieAnlegen

            chkProgrammMitDoppelklickStarten.Checked = APPSetting.ProgrammMitDoppelklickStarten
            ' The checkbox is the inverse of BarcodeNichtSplitten, so a stored True shows as
            ' unchecked and also disables the pattern editor button.
            ChkUseSplittPattern.Checked = Not APPSetting.BarcodeNichtSplitten 'Oder läuft nur ein Programm ohne Trennmuster
            butTrennmusterDefinieren.Enabled = Not APPSetting.BarcodeNichtSplitten

            chkMessungMitLokalerProgrammKopie.Checked = APPSetting.MessungMitLokalerProgrammKopie
            TbTempOrdnerFuerMessablauf.Text = APPSetting.ProgrammDefaultPath

            ' The temp-folder text box and its browse button are editable only while measuring
            ' with a local program copy is enabled.
            TbTempOrdnerFuerMessablauf.Enabled = APPSetting.MessungMitLokalerProgrammKopie
            butTempOrdnerFuerMessablauf.Enabled = APPSetting.MessungMitLokalerProgrammKopie

            txtVerzoegerungszeitBeiBCStart.Text = APPSetting.VerzoegerungsZeitBeimBCStart

            chkEinzelllauf.Checked = APPSetting.UebergebenImEinzelllauf
            chkMehrfachlauf.Checked = APPSetting.UebergebenImMehrfachlauf
            ' Both radio buttons follow the multi-run hand-over flag, the same rule
            ' ChkMehrfachlauf_CheckedChanged applies when the user toggles it.
            rbtImmer.Enabled = APPSetting.UebergebenImMehrfachlauf
            rbtNurEinmal.Enabled = APPSetting.UebergebenImMehrfachlauf
            chkPalettenlauf.Checked = APPSetting.UebergebenImPalettenlauf
            ChkLoadDefaultValPallet.Checked = APPSetting.LoadDefaultValuesPallet

            chkNachProgrammStartRemotePanelAktivierenEinfachlauf.Checked = APPSetting.NachProgrammStartRemotePanelAktivierenEinfachlauf
            chkNachProgrammStartRemotePanelAktivierenMehrfachlauf.Checked = APPSetting.NachProgrammStartRemotePanelAktivierenMehrfachlauf
            chkNachProgrammStartRemotePanelAktivierenPalettenlauf.Checked = APPSetting.NachProgrammStartRemotePanelAktivierenPalettenlauf

            chkReadBarcodeFromFile.Checked = APPSetting.ReadBarcodeFromFile
            chkActivateLastStatus.Checked = APPSetting.BarCodeStatus.ActivateLastStatus
            chkActivateLastStatus.Enabled = chkReadBarcodeFromFile.Checked AndAlso Not chkStartBarcodeReadingByHand.Checked 'für das lesen des zuletzt verwendeten BC ist kein Kontakt erforderlich, daher wird das handlesen kein Kontakt ausgeschaltet.
            chkStartBarcodeReadingByHand.Enabled = chkReadBarcodeFromFile.Checked

            TbAplicationFullName.Text = APPSetting.RunExternalApplication.AplicationFullName
            chkAplicationRun.Checked = APPSetting.RunExternalApplication.Run
            butApplikationPfadSetzen.Enabled = APPSetting.RunExternalApplication.Run
            TbAplicationFullName.Enabled = APPSetting.RunExternalApplication.Run

            ' RbRegistry and RbFile are always set as opposites from one flag. The read-only
            ' option, path box and path buttons below are visible only when the settings path is
            ' selectable.
            RbRegistry.Checked = Not APPSetting.APPEinstellungenPfadWaehlbar
            RbFile.Checked = APPSetting.APPEinstellungenPfadWaehlbar
            ChSettingsReadOnly.Checked = APPSetting.SettingsReadOnly
            ChSettingsReadOnly.Visible = APPSetting.APPEinstellungenPfadWaehlbar
            but_APPEinstellungenPfadSetzen.Visible = APPSetting.APPEinstellungenPfadWaehlbar
            BtSaveIni.Visible = APPSetting.APPEinstellungenPfadWaehlbar
            BtDefaultSettingsPath.Visible = APPSetting.APPEinstellungenPfadWaehlbar
            TbEinstellungenpfad.Text = APPSetting.FolderAlleEinstellungen
            TbEinstellungenpfad.Hint = Path.GetDirectoryName(DefaultSettingsFile)
            TbEinstellungenpfad.Visible = APPSetting.APPEinstellungenPfadWaehlbar

            ' The name-pattern panel is usable only when program copies are created.
            PanName.Enabled = APPSetting.ProgrammkopieAnlegen

            chk_ProgrammHauptAuswaehlen.Checked = APPSetting.ProgrammkopiePfadGesetzt
            ' The path button needs both flags. For example, a copy path that is set while copy
            ' creation is off leaves the button disabled.
            If APPSetting.ProgrammkopiePfadGesetzt And APPSetting.ProgrammkopieAnlegen Then
                but_PfadSaetzen.Enabled = True
            Else
                but_PfadSaetzen.Enabled = False
            End If

            ChkProgrammAuswahlSperren.Checked = APPSetting.ProgrammAuswahlSperren


            TbRoutineKopiePath.Hint = Lng.Einstellungen(23)

            ' When no copy path is set, the text box is left empty instead of showing a stale
            ' stored path.
            TbRoutineKopiePath.Text = If(APPSetting.ProgrammkopiePfadGesetzt, APPSetting.ProgrammkopiePfad, Nothing)

            ' cbx_Name_1 gets four localized entries plus a blank fifth one, so APPSetting.Name_1
            ' must be -1 to 4. For example, 4 selects the blank entry, while 5 makes SelectedIndex
            ' throw ArgumentOutOfRangeException and skips the rest of the load.
            cbx_Name_1.Items.Add(Lng.Einstellungen(24))
            cbx_Name_1.Items.Add(Lng.Einstellungen(25))
            cbx_Name_1.Items.Add(Lng.Einstellungen(26))
            cbx_Name_1.Items.Add(Lng.Einstellungen(27))
            cbx_Name_1.Items.Add("")
            cbx_Name_1.SelectedIndex = APPSetting.Name_1

            ' SelectedIndex is validated against each list's current items, and the lists of
            ' cbx_Name_2 to cbx_Name_4 were cleared at the start of this method.
            cbx_Name_2.SelectedIndex = APPSetting.Name_2

            cbx_Name_3.SelectedIndex = APPSetting.Name_3

            cbx_Name_4.SelectedIndex = APPSetting.Name_4

            chk_ParameterEingabemoeglichkeitBeiPalettenlaufSperren.Checked = APPSetting.ParameterEingabemoeglichkeitBeiPalettenlaufSperren

            Chk_ShowClampingNumber.Checked = APPSetting.ShowClampingNumber

            Chk_OriginAfterAbortMulti.Checked = APPSetting.OriginAfterAbortMulti

            Chk_OriginAfterAbortPallet.Checked = APPSetting.OriginAfterAbortPallet

            ChkRestartMulti.Checked = APPSetting.AbortOptionsMulti.Restart
            ChkNextMrMulti.Checked = APPSetting.AbortOptionsMulti.NextMR
            ChkAbortMulti.Checked = APPSetting.AbortOptionsMulti.Abort

            ChkRestartPallet.Checked = APPSetting.AbortOptionsPallet.Restart
            ChkNextMrPallet.Checked = APPSetting.AbortOptionsPallet.NextMR
            ChkAbortPallet.Checked = APPSetting.AbortOptionsPallet.Abort

            ' Each run mode keeps its two start-source radio buttons as exact opposites of one
            ' stored flag.
            rbtListeMehrfachlauf.Checked = APPSetting.StartMitListeMehrfachlauf
            rbtEinstellungenMehrfachlauf.Checked = Not APPSetting.StartMitListeMehrfachlauf

            rbtListePalettenlauf.Checked = APPSetting.StartMitListePalettenlauf
            rbtEinstellungenPalettenlauf.Checked = Not APPSetting.StartMitListePalettenlauf
            chkReadBarcodeFromFile.Checked = APPSetting.ReadBarcodeFromFile

            TbBarcodeStartFile.Text = APPSetting.BarcodeFileForReading
            TbBarcodeStartFile.Enabled = APPSetting.ReadBarcodeFromFile

            ChkMsgMoveWristMulti.Checked = APPSetting.IgnorePcdMsg.MoveWristMulti
            ChkMsgMoveWristPallet.Checked = APPSetting.IgnorePcdMsg.MoveWristPallet

            ' SetAllAddOnsSettings runs before the grids in GrpUseAddOns are formatted, so
            ' DgvFormat is applied to whatever those grids hold once it returns.
            ChbEnableMultiPallet.Checked = APPSetting.MultiplePallet.Enabled
            SetAllAddOnsSettings()

            For Each MyDataGridView As DataGridView In GrpUseAddOns.Controls.OfType(Of DataGridView)
                DgvFormat(MyDataGridView)
            Next MyDataGridView

            '----------------------------------

            With ChkUseDefinedStartOffset
                ' WinForms rejects a second binding to the same property, so clearing first lets
                ' this method run more than once.
                .DataBindings.Clear()
                ' OnPropertyChanged writes each toggle into MultiPallet at once, not only when the
                ' control is validated.
                .DataBindings.Add("Checked", MultiPallet, "UseDefinedOffset", True, DataSourceUpdateMode.OnPropertyChanged)
            End With

            With ChkPresetDefinedStartOffset
                .DataBindings.Clear()
                .DataBindings.Add("Checked", MultiPallet, "PresetDefinedOffset", True, DataSourceUpdateMode.OnPropertyChanged)
            End With

            ' Fills the offset grid from MultiPallet's own list, so edits in the grid land
            ' directly in that BindingList.
            FillDgvStartOffset(MultiPallet.DefinedOffset)

            With ChkUseDefinedStartOffset
                DgvStartOffsets.Enabled = .Checked
                ' A grey label is the only visual cue that presetting offsets depends on using
                ' defined offsets; the checkbox itself stays enabled.
                ChkPresetDefinedStartOffset.ForeColor = If(.Checked, Color.White, Color.Gray)
            End With

            ' usePages is a form-level field, so the parsed list outlives this method.
            usePages = APPSetting.UseOptions.Split(",")

            Dim ChkPages() = {ChUsePageSingle, ChUsePageMulti, ChUsePagePallet, ChUsePageAddOns}
            HideTabPageHeaders(tabsEinstellungen)
            For Each chk In ChkPages
                ' A checkbox's page key is its name without the "ChUsePage" prefix. For example,
                ' ChUsePagePallet is checked when UseOptions is "Single,Pallet". Contains compares
                ' whole elements, so " Pallet" with a leading space would not match.
                chk.Checked = usePages.Contains(chk.Name.Replace("ChUsePage", ""))

                ' The handler is attached only after Checked has been set, so loading the stored
                ' state does not trigger ChUsePage_CheckedChanged.
                AddHandler chk.CheckedChanged, AddressOf ChUsePage_CheckedChanged
            Next

            ' Only the stack trace is logged, not the exception message.
            ShowUsedOptions(TlpSettings, usePages, TlpSettings.GetRow(LblSingle))

        Catch ex As Exception

            WriteError(ex.StackTrace)

        End Try
    End Sub

    ''' <summary>
    ''' Rebinds DgvStartOffsets to the given offset list, resets its fonts, widens the first column
    ''' and enables the grid only when MultiPallet.UseDefinedOffset is set.
    ''' </summary>
    Private Sub FillDgvStartOffset(source As BindingList(Of Cls_StartOffset))
        Try
            With DgvStartOffsets
                ' Removing before adding keeps exactly one DataError subscription, however often
                ' the grid is refilled.
                RemoveHandler .DataError, AddressOf Dgv_DataError
                DgvFormat(DgvStartOffsets)

                AddHandler .DataError, AddressOf Dgv_DataError

                ' Detaching the old source first makes the new BindingSource rebuild the columns,
                ' so the font settings apply to the regenerated grid.
                .DataSource = Nothing
                .Font = New Font("Open Sans", 9.75!, FontStyle.Regular)
                .ColumnHeadersDefaultCellStyle.Font = New Font("Open Sans", 10.25!, FontStyle.Bold)
                .DefaultCellStyle.Font = New Font("Open Sans", 9.75!, FontStyle.Regular)
                .RowsDefaultCellStyle.Font = New Font("Open Sans", 9.75!, FontStyle.Regular)
                .RowTemplate.DefaultCellStyle.Font = New Font("Open Sans", 9.75!, FontStyle.Regular)

                .DataSource = New BindingSource(source, Nothing)

                ' Columns(0) assumes the bound type yields at least one column. Otherwise this
                ' throws and the Catch leaves the grid bound but unsized and in its previous
                ' enabled state.
                .Columns(0).MinimumWidth = 150
                .Columns(0).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill

                .Enabled = MultiPallet.UseDefinedOffset
            End With

        Catch ex As Exception

            WriteError(ex.StackTrace)

        End Try
    End Sub

    Private Sub DgvStartOffsets_SelectionChanged(sender As Object, e As EventArgs) Handles DgvStartOffsets.SelectionChanged
        'Darf die Zeile dem Benutzer angezeigt werden, darf Sie auch ausgewählt werden.
        For Each Row As DataGridViewRow In DgvStartOffsets.SelectedRows
            ' The placeholder row for new entries is never left selected. Finding it among the
            ' selected rows clears the whole selection, including any real rows.
            If Row.IsNewRow Then
                Me.DgvStartOffsets.ClearSelection()
                Exit For
            End If
        Next Row
    End Sub

    'Zusammensetzung einzeln eingelesener Strings aus Datgridview in einen String
    Private Function CreateStringWithAllAddOns(ByVal MyDataGridView As DataGridView)
        ' Joins the column-0 values of every row with "|" separators and no trailing separator.
        ' For example, rows A, B and C give "A|B|C". An empty grid returns Nothing, and any
        ' exception returns "Main".
        Try
            With MyDataGridView
                Dim MyString As String = Nothing
                'eintragen jedes Datensatzes der Spalte 0 des Dgv in den einen String
                For i As Integer = 0 To .Rows.Count - 1
                    ' The last row is appended without a separator, which is why the loop checks
                    ' the index instead of trimming afterwards.
                    If i = .Rows.Count - 1 Then
                        MyString &= .Rows(i).Cells(0).Value
                    Else
                        MyString &= .Rows(i).Cells(0).Value & "|"
                    End If
                Next
                Return MyString
            End With

        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try
        Return "Main"
    End Function

    Private Sub But_TempOrdnerFuerMessablauf_Click(sender As Object, e As EventArgs) Handles butTempOrdnerFuerMessablauf.Click
        Try
            ' The dialog opens at the stored default path, not at the folder currently typed in
            ' the text box.
            Dim dialog As New OpenFolderDialog With {.InitialDirectory = APPSetting.ProgrammDefaultPath}

            If dialog.ShowDialog() = DialogResult.OK Then ' opens and checks if ok 
                ' Ensures the path ends with a backslash. For example, "C:\Temp" becomes
                ' "C:\Temp\", while a drive root such as "C:\" is kept unchanged.
                Select Case dialog.SelectedPath.EndsWith("\")
                    Case True
                        TbTempOrdnerFuerMessablauf.Text = dialog.SelectedPath
                    Case Else
                        TbTempOrdnerFuerMessablauf.Text = dialog.SelectedPath & "\"
                End Select

            End If

        Catch ex As Exception

            WriteError(ex.StackTrace)

        End Try
    End Sub

    Private Sub ButProzessliste_Click(sender As Object, e As EventArgs) Handles butProzessliste.Click
        Try
            ' Show is modeless, so this settings form stays usable while the process list is open.
            FrmListeDerProzesseEinrichten.Show()

        Catch ex As Exception

            WriteError(ex.StackTrace)

        End Try
    End Sub

    Private Sub ChkUseSplittPattern_CheckedChanged(sender As Object, e As EventArgs) Handles ChkUseSplittPattern.CheckedChanged
        ' Mirrors the load-time rule that the pattern editor is usable only while splitting is
        ' enabled.
        butTrennmusterDefinieren.Enabled = ChkUseSplittPattern.Checked
    End Sub

    Private Sub ButTrennmusterDefinieren_Click(sender As Object, e As EventArgs) Handles butTrennmusterDefinieren.Click
        Try


            ' Opens the split-pattern editor modelessly, like the process list.
            FrmSplitMuster.Show()

        Catch ex As Exception

            WriteError(ex.StackTrace)

        End Try
    End Sub

    Private Sub Anz_AbgeschlossenEinzell_Click(sender As Object, e As EventArgs) Handles anz_AbgeschlossenEinzell.Click
        Try
            ' The dialog starts from the stored colour, not from the swatch's current BackColor.
            ' Reopening it after an unsaved change therefore shows the old colour.
            Dim Farbe_Dialog As ColorDialog = Color_Dialog(APPSetting.FarbeGemessen_IOEinzell)

            If Farbe_Dialog.ShowDialog() = DialogResult.OK Then
                ' Cancelling leaves the swatch unchanged. Only OK copies the chosen colour.
                anz_AbgeschlossenEinzell.BackColor = Farbe_Dialog.Color
            End If

        Catch ex As Exception

            WriteError(ex.StackTrace)

        End Try
    End Sub

    Private Sub Anz_AbgeschlossenMasseCritEinzel_Click(sender As Object, e As EventArgs) Handles anz_AbgeschlossenMasseCritEinzel.Click
        Try
            ' Same pattern as the other swatch handlers: the stored colour is the dialog's start
            ' value, and only the swatch changes.
            Dim Farbe_Dialog As ColorDialog = Color_Dialog(APPSetting.FarbeGemessen_CritEinzel)

            If Farbe_Dialog.ShowDialog() = DialogResult.OK Then
                anz_AbgeschlossenMasseCritEinzel.BackColor = Farbe_Dialog.Color
            End If

        Catch ex As Exception

            WriteError(ex.StackTrace)

        End Try
    End Sub

    Private Sub Anz_AbgeschlossenMasseOOTEinzell_Click(sender As Object, e As EventArgs) Handles anz_AbgeschlossenMasseOOTEinzell.Click
        Try
            ' The not-OK single-run colour dialog starts from FarbeGemessen_NIOEinzell.
            Dim Farbe_Dialog As ColorDialog = Color_Dialog(APPSetting.FarbeGemessen_NIOEinzell)

            If Farbe_Dialog.ShowDialog() = DialogResult.OK Then
                anz_AbgeschlossenMasseOOTEinzell.BackColor = Farbe_Dialog.Color
            End If

        Catch ex As Exception

            WriteError(ex.StackTrace)

        End Try
    End Sub

    Private Sub ChkMehrfachlauf_CheckedChanged(sender As Object, e As EventArgs) Handles chkMehrfachlauf.CheckedChanged

        Try
            ' Both radio buttons depend on the multi-run hand-over checkbox, as during loading.
            rbtImmer.Enabled = chkMehrfachlauf.Checked
            rbtNurEinmal.Enabled = chkMehrfachlauf.Checked
        Catch ex As Exception

            WriteError(ex.StackTrace)

        End Try

    End Sub

    ''' <summary>
    ''' Handles Click rather than CheckedChanged, so setting Checked from code, as the load and
    ''' ButProgrammSetzenEinfachlauf_Click do, does not run it.
    ''' </summary>
    Private Sub ChkNachEinscannenImmerEinProgrammStarten_Click(sender As Object, e As EventArgs) Handles chkNachEinscannenImmerEinProgrammStartenEinfachlauf.Click
        Try
            lblStartProgrammNameEinfachlauf.Enabled = chkNachEinscannenImmerEinProgrammStartenEinfachlauf.Checked
            butProgrammSetzenEinfachlauf.Enabled = chkNachEinscannenImmerEinProgrammStartenEinfachlauf.Checked

            ' Unlike the colour swatches, this option is written to APPSetting as soon as it is
            ' clicked.
            APPSetting.NachEinscannenImmerEinProgrammStartenEinfachlauf = chkNachEinscannenImmerEinProgrammStartenEinfachlauf.Checked
        Catch ex As Exception

            WriteError(ex.StackTrace)

        End Try
    End Sub

    ''' <summary>
    ''' Also bound to ChbEnableMultiPallet's Click, so toggling multi-pallet re-syncs the pallet
    ''' start-program label, button and setting with the start-program checkbox's current state.
    ''' </summary>
    Private Sub ChkNachEinscannenImmerEinProgrammStartenPalettenlauf_Click(sender As Object, e As EventArgs) Handles chkNachEinscannenImmerEinProgrammStartenPalettenlauf.Click, ChbEnableMultiPallet.Click
        Try
            lblStartProgrammNamePalettenlauf.Enabled = chkNachEinscannenImmerEinProgrammStartenPalettenlauf.Checked
            butProgrammSetzenPalettenlauf.Enabled = chkNachEinscannenImmerEinProgrammStartenPalettenlauf.Checked

            ' Stored immediately, just like the single-run variant.
            APPSetting.NachEinscannenImmerEinProgrammStartenPalettenlauf = chkNachEinscannenImmerEinProgrammStartenPalettenlauf.Checked
        Catch ex As Exception

            WriteError(ex.StackTrace)

        End Try
    End Sub

    Private Sub ButProgrammSetzenPalettenlauf_Click(sender As Object, e As EventArgs) Handles butProgrammSetzenPalettenlauf.Click
        Try
            ' A False result from SetDefaultPartProgram switches the pallet start program fully
            ' off: checkbox, label, button and stored setting.
            If Not SetDefaultPartProgram(lblStartProgrammNamePalettenlauf) Then
                chkNachEinscannenImmerEinProgrammStartenPalettenlauf.Checked = False
                lblStartProgrammNamePalettenlauf.Enabled = False
                butProgrammSetzenPalettenlauf.Enabled = False
                APPSetting.NachEinscannenImmerEinProgrammStartenPalettenlauf = False
            End If

        Catch ex As Exception

            WriteError(ex.StackTrace)

        End Try
    End Sub

    Private Sub ButProgrammSetzenEinfachlauf_Click(sender As Object, e As EventArgs) Handles butProgrammSetzenEinfachlauf.Click
        Try
            ' Same rollback as for pallet runs. Because Checked is set from code, the Click
            ' handler does not fire, so the setting is written here explicitly.
            If Not SetDefaultPartProgram(lblStartProgrammNameEinfachlauf) Then
                chkNachEinscannenImmerEinProgrammStartenEinfachlauf.Checked = False
                lblStartProgrammNameEinfachlauf.Enabled = False
                butProgrammSetzenEinfachlauf.Enabled = False
                APPSetting.NachEinscannenImmerEinProgrammStartenEinfachlauf = False
            End If


        Catch ex As Exception

            WriteError(ex.StackTrace)

        End Try
    End Sub
End Class
