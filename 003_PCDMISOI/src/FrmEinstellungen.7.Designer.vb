Partial Class FrmEinstellungen
    Inherits System.Windows.Forms.Form

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        components = New ComponentModel.Container()
        Dim resources As ComponentModel.ComponentResourceManager = New ComponentModel.ComponentResourceManager(GetType(FrmEinstellungen))
        but_Uebernehmen = New Button()
        but_Abbrechen = New Button()
        ColorDialog = New ColorDialog()
        grb_LaufMehrfach = New GroupBox()
        anz_AbgeschlossenMasseCrit = New PictureBox()
        lbl_PPMessungAbgeschlossenMasseCrit = New Label()
        anz_AbgeschlossenMasseOOT = New PictureBox()
        lbl_PPMessungAbgeschlossenMasseOOT = New Label()
        lbl_PPMessungAbgeschlossen = New Label()
        lbl_MessungLaeuft = New Label()
        anz_Abgeschlossen = New PictureBox()
        anz_Markiert = New PictureBox()
        lbl_Deaktiviert = New Label()
        anz_Demarkiert = New PictureBox()
        lbl_Aktiviert = New Label()
        anz_MessungLaeuft = New PictureBox()
        grb_Anwendung = New GroupBox()
        LblListPath = New Label()
        lblAplicationFullName = New Label()
        butApplikationPfadSetzen = New Button()
        chkAplicationRun = New CheckBox()
        butProzessliste = New Button()
        lbl_Listenpfad = New Label()
        BtChangePath = New Button()
        but_Listenpfad = New Button()
        chkProgrammMitDoppelklickStarten = New CheckBox()
        cbx_KurzberichtAnzeigen = New CheckBox()
        butTempOrdnerFuerMessablauf = New Button()
        lblTempOrdnerFuerMessablauf = New Label()
        chkMessungMitLokalerProgrammKopie = New CheckBox()
        lbl_Einstellungenpfad = New Label()
        but_APPEinstellungenPfadSetzen = New Button()
        chk_APPEinstellungenPfadWaehlbar = New CheckBox()
        TbTempOrdnerFuerMessablauf = New CustControl.CustomTextBox()
        TbListenpfad = New CustControl.CustomTextBox()
        TbEinstellungenpfad = New CustControl.CustomTextBox()
        TbAplicationFullName = New CustControl.CustomTextBox()
        GbSettingsLocation = New GroupBox()
        RbRegistry = New CustControl.CustRadioButton()
        RbFile = New CustControl.CustRadioButton()
        ChSettingsReadOnly = New CheckBox()
        BtDefaultSettingsPath = New Button()
        BtSaveIni = New Button()
        chk_APPMinimieren = New CheckBox()
        chk_APPImmerVorne = New CheckBox()
        ChkProgrammAuswahlSperren = New CheckBox()
        ChUsePageAddOns = New CheckBox()
        ChUsePagePallet = New CheckBox()
        ChUsePageMulti = New CheckBox()
        ChUsePageSingle = New CheckBox()
        chk_AufBarCodeFokusSetzen = New CheckBox()
        chk_BestaetigungBeiPPStartMitBCOhneBestaetigungMehrfachlauf = New CheckBox()
        lbl_S2 = New Label()
        lbl_s = New Label()
        chk_BildBeiBCAnzeigen = New CheckBox()
        txtVerzoegerungszeitBeiBCStart = New TextBox()
        tbx_AnzeigeDauerBeiBarcodestart = New TextBox()
        lblVerzoegerungszeitBeiBCStart = New Label()
        lbl_VerzuegerungszeitStartBarcode = New Label()
        chk_BarCodeImmerWaehlbar = New CheckBox()
        chkMehrfachlauf = New CheckBox()
        chkEinzelllauf = New CheckBox()
        grpBarcode = New GroupBox()
        chkActivateLastStatus = New CheckBox()
        chkStartBarcodeReadingByHand = New CheckBox()
        lblBarcodeStartFile = New Label()
        TbBarcodeStartFile = New CustControl.CustomTextBox()
        butSetFile = New Button()
        chkReadBarcodeFromFile = New CheckBox()
        butTrennmusterDefinieren = New Button()
        ChkUseSplittPattern = New CheckBox()
        tabsEinstellungen = New TabControl()
        tabAllgemein = New TabPage()
        TlpGeneral = New TableLayoutPanel()
        GbUseOptions = New GroupBox()
        TabPcd = New TabPage()
        PanPcd = New Panel()
        grb_PCDMIS = New GroupBox()
        chkZuletztVerwendeteVariablenwertFuerJedesProgrammVorschlagen = New CheckBox()
        chk_PPLogdateiSchreiben = New CheckBox()
        ChbProbeValidation = New CheckBox()
        Tlp1 = New TableLayoutPanel()
        lblWarningLimit = New Label()
        lblShutDownCounter = New Label()
        lblTimes2 = New Label()
        lblWarningLimitUnit = New Label()
        lblTimes = New Label()
        lblWaitTimeOnStartPCDMIS = New Label()
        tbxWarningLimit = New CustControl.CustomTextBox()
        tbxWaitTimeOnStartPCDMIS = New CustControl.CustomTextBox()
        tbxShutDownCounter = New CustControl.CustomTextBox()
        LbCancelTraceField = New Label()
        TbCancelTraceField = New CustControl.CustomTextBox()
        PanName = New Panel()
        TbRoutineKopiePath = New CustControl.CustomTextBox()
        tlpName = New TableLayoutPanel()
        cbx_Name_1 = New CustControl.CustomComboBox()
        cbx_Name_2 = New CustControl.CustomComboBox()
        cbx_Name_3 = New CustControl.CustomComboBox()
        cbx_Name_4 = New CustControl.CustomComboBox()
        lbl_Bs_1 = New Label()
        lbl_Bs_2 = New Label()
        lbl_Bs_3 = New Label()
        chk_ProgrammHauptAuswaehlen = New CheckBox()
        but_PfadSaetzen = New Button()
        chk_ProgrammkopieAnlegen = New CheckBox()
        Chk_PcdAutoStart = New CheckBox()
        chk_Unsichtbar = New CheckBox()
        tabEinzellauf = New TabPage()
        PanSingle = New Panel()
        grpEinzellauf = New GroupBox()
        chkBestaetigungBeiPPStartManuellOhneBestaetigungEinfachlauf = New CheckBox()
        grb_LaufEinzell = New GroupBox()
        anz_AbgeschlossenMasseCritEinzel = New PictureBox()
        lbl_PPMessungAbgeschlossenMasseCritEinzel = New Label()
        anz_AbgeschlossenMasseOOTEinzell = New PictureBox()
        lbl_PPMessungAbgeschlossenMasseOOTEinzell = New Label()
        lbl_PPMessungAbgeschlossenEinzell = New Label()
        anz_AbgeschlossenEinzell = New PictureBox()
        LblConfirmMeasSingle = New Label()
        chkBestaetigungBeiPPStartMitBCOhneBestaetigungEinfachlauf = New CheckBox()
        lblStartProgrammNameEinfachlauf = New Label()
        chkNachEinscannenImmerEinProgrammStartenEinfachlauf = New CheckBox()
        chkNachProgrammStartRemotePanelAktivierenEinfachlauf = New CheckBox()
        butProgrammSetzenEinfachlauf = New Button()
        chkSaveCloseProgramOptionEverytime = New CheckBox()
        tabMehrfachlauf = New TabPage()
        PanMulti = New Panel()
        grpMehrfachlauf = New GroupBox()
        rbtNurEinmal = New CustControl.CustRadioButton()
        rbtImmer = New CustControl.CustRadioButton()
        GrpAvailableClosingOptionsMulti = New GroupBox()
        ChkAbortMulti = New CheckBox()
        ChkNextMrMulti = New CheckBox()
        ChkRestartMulti = New CheckBox()
        LblAttentionMoveWristMulti = New Label()
        ChkMsgMoveWristMulti = New CheckBox()
        chkNachProgrammStartRemotePanelAktivierenMehrfachlauf = New CheckBox()
        grpStartoptionMehrfachlauf = New GroupBox()
        rbtEinstellungenMehrfachlauf = New CustControl.CustRadioButton()
        rbtListeMehrfachlauf = New CustControl.CustRadioButton()
        Chk_OriginAfterAbortMulti = New CheckBox()
        tabPalettenlauf = New TabPage()
        PanPallet = New Panel()
        grpPalettenlauf = New GroupBox()
        ChShowImageAfterLoadRoutine = New CheckBox()
        chkPalettenlauf = New CheckBox()
        GrpStartOffset = New GroupBox()
        DgvStartOffsets = New DataGridView()
        ChkPresetDefinedStartOffset = New CheckBox()
        ChkUseDefinedStartOffset = New CheckBox()
        ChkLoadDefaultValPallet = New CheckBox()
        LblAttentionMoveWristPallet = New Label()
        GrpAvailableClosingOptionsPallet = New GroupBox()
        ChkAbortPallet = New CheckBox()
        ChkNextMrPallet = New CheckBox()
        ChkRestartPallet = New CheckBox()
        ChkMsgMoveWristPallet = New CheckBox()
        chk_BestaetigungBeiPPStartManuellOhneBestaetigungPalettenlauf = New CheckBox()
        LblConfirmMeasPallet = New Label()
        butProgrammSetzenPalettenlauf = New Button()
        lblStartProgrammNamePalettenlauf = New Label()
        ChbEnableMultiPallet = New CheckBox()
        chkNachEinscannenImmerEinProgrammStartenPalettenlauf = New CheckBox()
        chkNachProgrammStartRemotePanelAktivierenPalettenlauf = New CheckBox()
        chkNachLadenVomProgrammZuVorrichtungWechseln = New CheckBox()
        grpStartoptionPalettenlauf = New GroupBox()
        rbtEinstellungenPalettenlauf = New CustControl.CustRadioButton()
        rbtListePalettenlauf = New CustControl.CustRadioButton()
        Chk_OriginAfterAbortPallet = New CheckBox()
        Chk_ShowClampingNumber = New CheckBox()
        chk_ParameterEingabemoeglichkeitBeiPalettenlaufSperren = New CheckBox()
        chk_BestaetigungBeiPPStartMitBCOhneBestaetigungPalettenlauf = New CheckBox()
        TabAddOns = New TabPage()
        PanAddOns = New Panel()
        GrpUseAddOns = New GroupBox()
        ChkUseAddOnAfterClosingOfPictureForm = New CheckBox()
        DgvUseAddOnAfterClosingOfPictureForm = New DataGridView()
        DataGridViewTextBoxColumn9 = New DataGridViewTextBoxColumn()
        chkUseAddOnAfterPartProgramWasOpen = New CheckBox()
        chkUseAddOnStartOfOperatorInterface = New CheckBox()
        chkUseAddOnAfterCreatingFileForSettingsByPalletRun = New CheckBox()
        chkUseAddOnAfterReceivedDataFromBarCodeReaderForTheTextBox = New CheckBox()
        chkUseAddOnAfterReceivedDataFromBarCodeReader = New CheckBox()
        dgvUseAddOnAfterPartProgramWasOpen = New DataGridView()
        DataGridViewTextBoxColumn8 = New DataGridViewTextBoxColumn()
        dgvUseAddOnStartOfOperatorInterface = New DataGridView()
        DataGridViewTextBoxColumn7 = New DataGridViewTextBoxColumn()
        dgvUseAddOnAfterCreatingFileForSettingsByPalletRun = New DataGridView()
        DataGridViewTextBoxColumn6 = New DataGridViewTextBoxColumn()
        chkUseAddOnBeforeProgramStart = New CheckBox()
        dgvUseAddOnAfterReceivedDataFromBarCodeReaderForTheTextBox = New DataGridView()
        DataGridViewTextBoxColumn2 = New DataGridViewTextBoxColumn()
        dgvUseAddOnBeforeProgramStart = New DataGridView()
        DataGridViewTextBoxColumn3 = New DataGridViewTextBoxColumn()
        dgvUseAddOnAfterReceivedDataFromBarCodeReader = New DataGridView()
        DataGridViewTextBoxColumn1 = New DataGridViewTextBoxColumn()
        chkUseAddOnBeforeProgramClose = New CheckBox()
        dgvUseAddOnBeforeProgramClose = New DataGridView()
        DataGridViewTextBoxColumn4 = New DataGridViewTextBoxColumn()
        chkUseAddOnIfProgramClosed = New CheckBox()
        dgvUseAddOnIfProgramClosed = New DataGridView()
        DataGridViewTextBoxColumn5 = New DataGridViewTextBoxColumn()
        taskmenu = New ContextMenuStrip(components)
        SettingsToolTip = New ToolTip(components)
        TlpSettings = New TableLayoutPanel()
        LblGeneral = New Label()
        LblPcDmis = New Label()
        LblSingle = New Label()
        LblMulti = New Label()
        LblPallet = New Label()
        LblAddOns = New Label()
        grb_LaufMehrfach.SuspendLayout()
        CType(anz_AbgeschlossenMasseCrit, ComponentModel.ISupportInitialize).BeginInit()
        CType(anz_AbgeschlossenMasseOOT, ComponentModel.ISupportInitialize).BeginInit()
        CType(anz_Abgeschlossen, ComponentModel.ISupportInitialize).BeginInit()
        CType(anz_Markiert, ComponentModel.ISupportInitialize).BeginInit()
        CType(anz_Demarkiert, ComponentModel.ISupportInitialize).BeginInit()
        CType(anz_MessungLaeuft, ComponentModel.ISupportInitialize).BeginInit()
        grb_Anwendung.SuspendLayout()
        GbSettingsLocation.SuspendLayout()
        grpBarcode.SuspendLayout()
        tabsEinstellungen.SuspendLayout()
        tabAllgemein.SuspendLayout()
        TlpGeneral.SuspendLayout()
        GbUseOptions.SuspendLayout()
        TabPcd.SuspendLayout()
        PanPcd.SuspendLayout()
        grb_PCDMIS.SuspendLayout()
        Tlp1.SuspendLayout()
        PanName.SuspendLayout()
        tlpName.SuspendLayout()
        tabEinzellauf.SuspendLayout()
        PanSingle.SuspendLayout()
        grpEinzellauf.SuspendLayout()
        grb_LaufEinzell.SuspendLayout()
        CType(anz_AbgeschlossenMasseCritEinzel, ComponentModel.ISupportInitialize).BeginInit()
        CType(anz_AbgeschlossenMasseOOTEinzell, ComponentModel.ISupportInitialize).BeginInit()
        CType(anz_AbgeschlossenEinzell, ComponentModel.ISupportInitialize).BeginInit()
        tabMehrfachlauf.SuspendLayout()
        PanMulti.SuspendLayout()
        grpMehrfachlauf.SuspendLayout()
        GrpAvailableClosingOptionsMulti.SuspendLayout()
        grpStartoptionMehrfachlauf.SuspendLayout()
        tabPalettenlauf.SuspendLayout()
        PanPallet.SuspendLayout()
        grpPalettenlauf.SuspendLayout()
        GrpStartOffset.SuspendLayout()
        CType(DgvStartOffsets, ComponentModel.ISupportInitialize).BeginInit()
        GrpAvailableClosingOptionsPallet.SuspendLayout()
        grpStartoptionPalettenlauf.SuspendLayout()
        TabAddOns.SuspendLayout()
        PanAddOns.SuspendLayout()
        GrpUseAddOns.SuspendLayout()
        CType(DgvUseAddOnAfterClosingOfPictureForm, ComponentModel.ISupportInitialize).BeginInit()
        CType(dgvUseAddOnAfterPartProgramWasOpen, ComponentModel.ISupportInitialize).BeginInit()
        CType(dgvUseAddOnStartOfOperatorInterface, ComponentModel.ISupportInitialize).BeginInit()
        CType(dgvUseAddOnAfterCreatingFileForSettingsByPalletRun, ComponentModel.ISupportInitialize).BeginInit()
        CType(dgvUseAddOnAfterReceivedDataFromBarCodeReaderForTheTextBox, ComponentModel.ISupportInitialize).BeginInit()
        CType(dgvUseAddOnBeforeProgramStart, ComponentModel.ISupportInitialize).BeginInit()
        CType(dgvUseAddOnAfterReceivedDataFromBarCodeReader, ComponentModel.ISupportInitialize).BeginInit()
        CType(dgvUseAddOnBeforeProgramClose, ComponentModel.ISupportInitialize).BeginInit()
        CType(dgvUseAddOnIfProgramClosed, ComponentModel.ISupportInitialize).BeginInit()
        TlpSettings.SuspendLayout()
        SuspendLayout()
        ' 
        ' but_Uebernehmen
        ' 
        but_Uebernehmen.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        but_Uebernehmen.DialogResult = DialogResult.OK
        but_Uebernehmen.FlatAppearance.BorderColor = Color.FromArgb(CByte(98), CByte(156), CByte(86))
        but_Uebernehmen.FlatAppearance.BorderSize = 2
        but_Uebernehmen.FlatStyle = FlatStyle.Flat
        but_Uebernehmen.Font = New Font("Open Sans", 9.75F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        but_Uebernehmen.Location = New Point(857, 712)
        but_Uebernehmen.Margin = New Padding(3, 3, 6, 3)
        but_Uebernehmen.Name = "but_Uebernehmen"
        but_Uebernehmen.Size = New Size(156, 42)
        but_Uebernehmen.TabIndex = 60
        but_Uebernehmen.Text = "Übernehmen_"
        but_Uebernehmen.UseVisualStyleBackColor = True
        ' 
        ' but_Abbrechen
        ' 
        but_Abbrechen.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        but_Abbrechen.DialogResult = DialogResult.Cancel
        but_Abbrechen.FlatAppearance.BorderColor = Color.FromArgb(CByte(237), CByte(64), CByte(74))
        but_Abbrechen.FlatAppearance.BorderSize = 2
        but_Abbrechen.FlatStyle = FlatStyle.Flat
        but_Abbrechen.Font = New Font("Open Sans", 9.75F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        but_Abbrechen.Location = New Point(1025, 712)
        but_Abbrechen.Margin = New Padding(6, 3, 3, 3)
        but_Abbrechen.Name = "but_Abbrechen"
        but_Abbrechen.Size = New Size(156, 42)
        but_Abbrechen.TabIndex = 61
        but_Abbrechen.Text = "Abbrechen_"
        but_Abbrechen.UseVisualStyleBackColor = True
        ' 
        ' ColorDialog
        ' 
        ColorDialog.FullOpen = True
        ColorDialog.SolidColorOnly = True
        ColorDialog.Tag = ""
        ' 
        ' grb_LaufMehrfach
        ' 
        grb_LaufMehrfach.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        grb_LaufMehrfach.Controls.Add(anz_AbgeschlossenMasseCrit)
        grb_LaufMehrfach.Controls.Add(lbl_PPMessungAbgeschlossenMasseCrit)
        grb_LaufMehrfach.Controls.Add(anz_AbgeschlossenMasseOOT)
        grb_LaufMehrfach.Controls.Add(lbl_PPMessungAbgeschlossenMasseOOT)
        grb_LaufMehrfach.Controls.Add(lbl_PPMessungAbgeschlossen)
        grb_LaufMehrfach.Controls.Add(lbl_MessungLaeuft)
        grb_LaufMehrfach.Controls.Add(anz_Abgeschlossen)
        grb_LaufMehrfach.Controls.Add(anz_Markiert)
        grb_LaufMehrfach.Controls.Add(lbl_Deaktiviert)
        grb_LaufMehrfach.Controls.Add(anz_Demarkiert)
        grb_LaufMehrfach.Controls.Add(lbl_Aktiviert)
        grb_LaufMehrfach.Controls.Add(anz_MessungLaeuft)
        grb_LaufMehrfach.Font = New Font("Open Sans", 11.25F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        grb_LaufMehrfach.ForeColor = Color.White
        grb_LaufMehrfach.Location = New Point(6, 503)
        grb_LaufMehrfach.Name = "grb_LaufMehrfach"
        grb_LaufMehrfach.Size = New Size(564, 117)
        grb_LaufMehrfach.TabIndex = 3
        grb_LaufMehrfach.TabStop = False
        grb_LaufMehrfach.Text = "Farbe - Mehrfachlauf:"
        ' 
        ' anz_AbgeschlossenMasseCrit
        ' 
        anz_AbgeschlossenMasseCrit.Anchor = AnchorStyles.Top
        anz_AbgeschlossenMasseCrit.Location = New Point(24, 55)
        anz_AbgeschlossenMasseCrit.Margin = New Padding(9, 3, 9, 3)
        anz_AbgeschlossenMasseCrit.Name = "anz_AbgeschlossenMasseCrit"
        anz_AbgeschlossenMasseCrit.Size = New Size(22, 22)
        anz_AbgeschlossenMasseCrit.TabIndex = 16
        anz_AbgeschlossenMasseCrit.TabStop = False
        ' 
        ' lbl_PPMessungAbgeschlossenMasseCrit
        ' 
        lbl_PPMessungAbgeschlossenMasseCrit.Anchor = AnchorStyles.Top
        lbl_PPMessungAbgeschlossenMasseCrit.AutoSize = True
        lbl_PPMessungAbgeschlossenMasseCrit.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        lbl_PPMessungAbgeschlossenMasseCrit.ForeColor = Color.White
        lbl_PPMessungAbgeschlossenMasseCrit.Location = New Point(58, 59)
        lbl_PPMessungAbgeschlossenMasseCrit.Margin = New Padding(3)
        lbl_PPMessungAbgeschlossenMasseCrit.Name = "lbl_PPMessungAbgeschlossenMasseCrit"
        lbl_PPMessungAbgeschlossenMasseCrit.Size = New Size(109, 18)
        lbl_PPMessungAbgeschlossenMasseCrit.TabIndex = 15
        lbl_PPMessungAbgeschlossenMasseCrit.Text = "Messung Kritisch"
        lbl_PPMessungAbgeschlossenMasseCrit.TextAlign = ContentAlignment.MiddleLeft
        ' 
        ' anz_AbgeschlossenMasseOOT
        ' 
        anz_AbgeschlossenMasseOOT.Anchor = AnchorStyles.Top
        anz_AbgeschlossenMasseOOT.Location = New Point(24, 83)
        anz_AbgeschlossenMasseOOT.Margin = New Padding(9, 3, 9, 3)
        anz_AbgeschlossenMasseOOT.Name = "anz_AbgeschlossenMasseOOT"
        anz_AbgeschlossenMasseOOT.Size = New Size(22, 22)
        anz_AbgeschlossenMasseOOT.TabIndex = 14
        anz_AbgeschlossenMasseOOT.TabStop = False
        ' 
        ' lbl_PPMessungAbgeschlossenMasseOOT
        ' 
        lbl_PPMessungAbgeschlossenMasseOOT.Anchor = AnchorStyles.Top
        lbl_PPMessungAbgeschlossenMasseOOT.AutoSize = True
        lbl_PPMessungAbgeschlossenMasseOOT.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        lbl_PPMessungAbgeschlossenMasseOOT.ForeColor = Color.White
        lbl_PPMessungAbgeschlossenMasseOOT.Location = New Point(58, 87)
        lbl_PPMessungAbgeschlossenMasseOOT.Margin = New Padding(3)
        lbl_PPMessungAbgeschlossenMasseOOT.Name = "lbl_PPMessungAbgeschlossenMasseOOT"
        lbl_PPMessungAbgeschlossenMasseOOT.Size = New Size(89, 18)
        lbl_PPMessungAbgeschlossenMasseOOT.TabIndex = 13
        lbl_PPMessungAbgeschlossenMasseOOT.Text = "Messung NIO"
        lbl_PPMessungAbgeschlossenMasseOOT.TextAlign = ContentAlignment.MiddleLeft
        ' 
        ' lbl_PPMessungAbgeschlossen
        ' 
        lbl_PPMessungAbgeschlossen.Anchor = AnchorStyles.Top
        lbl_PPMessungAbgeschlossen.AutoSize = True
        lbl_PPMessungAbgeschlossen.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        lbl_PPMessungAbgeschlossen.ForeColor = Color.White
        lbl_PPMessungAbgeschlossen.Location = New Point(58, 31)
        lbl_PPMessungAbgeschlossen.Margin = New Padding(3)
        lbl_PPMessungAbgeschlossen.Name = "lbl_PPMessungAbgeschlossen"
        lbl_PPMessungAbgeschlossen.Size = New Size(79, 18)
        lbl_PPMessungAbgeschlossen.TabIndex = 11
        lbl_PPMessungAbgeschlossen.Text = "Messung IO"
        lbl_PPMessungAbgeschlossen.TextAlign = ContentAlignment.MiddleLeft
        ' 
        ' lbl_MessungLaeuft
        ' 
        lbl_MessungLaeuft.Anchor = AnchorStyles.Top
        lbl_MessungLaeuft.AutoSize = True
        lbl_MessungLaeuft.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        lbl_MessungLaeuft.ForeColor = Color.White
        lbl_MessungLaeuft.Location = New Point(340, 87)
        lbl_MessungLaeuft.Margin = New Padding(3)
        lbl_MessungLaeuft.Name = "lbl_MessungLaeuft"
        lbl_MessungLaeuft.Size = New Size(99, 18)
        lbl_MessungLaeuft.TabIndex = 12
        lbl_MessungLaeuft.Text = "Messung laeuft"
        lbl_MessungLaeuft.TextAlign = ContentAlignment.MiddleLeft
        ' 
        ' anz_Abgeschlossen
        ' 
        anz_Abgeschlossen.Anchor = AnchorStyles.Top
        anz_Abgeschlossen.Location = New Point(24, 27)
        anz_Abgeschlossen.Margin = New Padding(9, 3, 9, 3)
        anz_Abgeschlossen.Name = "anz_Abgeschlossen"
        anz_Abgeschlossen.Size = New Size(22, 22)
        anz_Abgeschlossen.TabIndex = 7
        anz_Abgeschlossen.TabStop = False
        ' 
        ' anz_Markiert
        ' 
        anz_Markiert.Anchor = AnchorStyles.Top
        anz_Markiert.Location = New Point(306, 27)
        anz_Markiert.Margin = New Padding(9, 9, 9, 3)
        anz_Markiert.Name = "anz_Markiert"
        anz_Markiert.Size = New Size(22, 22)
        anz_Markiert.TabIndex = 3
        anz_Markiert.TabStop = False
        ' 
        ' lbl_Deaktiviert
        ' 
        lbl_Deaktiviert.Anchor = AnchorStyles.Top
        lbl_Deaktiviert.AutoSize = True
        lbl_Deaktiviert.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        lbl_Deaktiviert.ForeColor = Color.White
        lbl_Deaktiviert.Location = New Point(340, 59)
        lbl_Deaktiviert.Margin = New Padding(3)
        lbl_Deaktiviert.Name = "lbl_Deaktiviert"
        lbl_Deaktiviert.Size = New Size(75, 18)
        lbl_Deaktiviert.TabIndex = 10
        lbl_Deaktiviert.Text = "Demarkiert"
        lbl_Deaktiviert.TextAlign = ContentAlignment.MiddleLeft
        ' 
        ' anz_Demarkiert
        ' 
        anz_Demarkiert.Anchor = AnchorStyles.Top
        anz_Demarkiert.Location = New Point(306, 55)
        anz_Demarkiert.Margin = New Padding(9, 3, 9, 3)
        anz_Demarkiert.Name = "anz_Demarkiert"
        anz_Demarkiert.Size = New Size(22, 22)
        anz_Demarkiert.TabIndex = 4
        anz_Demarkiert.TabStop = False
        ' 
        ' lbl_Aktiviert
        ' 
        lbl_Aktiviert.Anchor = AnchorStyles.Top
        lbl_Aktiviert.AutoSize = True
        lbl_Aktiviert.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        lbl_Aktiviert.ForeColor = Color.White
        lbl_Aktiviert.Location = New Point(340, 31)
        lbl_Aktiviert.Margin = New Padding(3)
        lbl_Aktiviert.Name = "lbl_Aktiviert"
        lbl_Aktiviert.Size = New Size(59, 18)
        lbl_Aktiviert.TabIndex = 9
        lbl_Aktiviert.Text = "Markiert"
        lbl_Aktiviert.TextAlign = ContentAlignment.MiddleLeft
        ' 
        ' anz_MessungLaeuft
        ' 
        anz_MessungLaeuft.Anchor = AnchorStyles.Top
        anz_MessungLaeuft.Location = New Point(306, 83)
        anz_MessungLaeuft.Margin = New Padding(9, 3, 9, 3)
        anz_MessungLaeuft.Name = "anz_MessungLaeuft"
        anz_MessungLaeuft.Size = New Size(22, 22)
        anz_MessungLaeuft.TabIndex = 8
        anz_MessungLaeuft.TabStop = False
        ' 
        ' grb_Anwendung
        ' 
        grb_Anwendung.Controls.Add(LblListPath)
        grb_Anwendung.Controls.Add(TbAplicationFullName)
        grb_Anwendung.Controls.Add(butApplikationPfadSetzen)
        grb_Anwendung.Controls.Add(chkAplicationRun)
        grb_Anwendung.Controls.Add(butProzessliste)
        grb_Anwendung.Controls.Add(TbListenpfad)
        grb_Anwendung.Controls.Add(BtChangePath)
        grb_Anwendung.Controls.Add(but_Listenpfad)
        grb_Anwendung.Controls.Add(chkProgrammMitDoppelklickStarten)
        grb_Anwendung.Controls.Add(cbx_KurzberichtAnzeigen)
        grb_Anwendung.Controls.Add(butTempOrdnerFuerMessablauf)
        grb_Anwendung.Controls.Add(TbTempOrdnerFuerMessablauf)
        grb_Anwendung.Controls.Add(chkMessungMitLokalerProgrammKopie)
        grb_Anwendung.Controls.Add(TbEinstellungenpfad)
        grb_Anwendung.Controls.Add(but_APPEinstellungenPfadSetzen)
        grb_Anwendung.Controls.Add(GbSettingsLocation)
        grb_Anwendung.Controls.Add(chk_APPMinimieren)
        grb_Anwendung.Controls.Add(chk_APPImmerVorne)
        grb_Anwendung.Controls.Add(ChkProgrammAuswahlSperren)
        grb_Anwendung.Dock = DockStyle.Fill
        grb_Anwendung.Font = New Font("Open Sans", 11.25F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        grb_Anwendung.ForeColor = Color.White
        grb_Anwendung.Location = New Point(3, 3)
        grb_Anwendung.Name = "grb_Anwendung"
        TlpGeneral.SetRowSpan(grb_Anwendung, 2)
        grb_Anwendung.Size = New Size(579, 626)
        grb_Anwendung.TabIndex = 4
        grb_Anwendung.TabStop = False
        grb_Anwendung.Text = "Anwendung:"
        ' 
        ' LblListPath
        ' 
        LblListPath.AutoSize = True
        LblListPath.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        LblListPath.Location = New Point(6, 431)
        LblListPath.Name = "LblListPath"
        LblListPath.Size = New Size(71, 18)
        LblListPath.TabIndex = 29
        LblListPath.Text = "Listenpfad"
        ' 
        ' lblAplicationFullName
        ' 
        lblAplicationFullName.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        lblAplicationFullName.BackColor = Color.FromArgb(CByte(31), CByte(56), CByte(63))
        lblAplicationFullName.Font = New Font("Open Sans", 9F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        lblAplicationFullName.ForeColor = Color.Silver
        lblAplicationFullName.Location = New Point(33, 370)
        lblAplicationFullName.Margin = New Padding(21, 3, 3, 3)
        lblAplicationFullName.Name = "lblAplicationFullName"
        lblAplicationFullName.Size = New Size(540, 40)
        lblAplicationFullName.TabIndex = 24
        lblAplicationFullName.Text = """*"""
        ' 
        ' butApplikationPfadSetzen
        ' 
        butApplikationPfadSetzen.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        butApplikationPfadSetzen.FlatAppearance.BorderColor = Color.FromArgb(CByte(98), CByte(156), CByte(86))
        butApplikationPfadSetzen.FlatStyle = FlatStyle.Flat
        butApplikationPfadSetzen.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        butApplikationPfadSetzen.ForeColor = Color.White
        butApplikationPfadSetzen.Location = New Point(430, 333)
        butApplikationPfadSetzen.Name = "butApplikationPfadSetzen"
        butApplikationPfadSetzen.Size = New Size(143, 31)
        butApplikationPfadSetzen.TabIndex = 23
        butApplikationPfadSetzen.Text = "Applikation setzen_"
        butApplikationPfadSetzen.UseVisualStyleBackColor = True
        ' 
        ' chkAplicationRun
        ' 
        chkAplicationRun.AutoSize = True
        chkAplicationRun.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        chkAplicationRun.ForeColor = Color.White
        chkAplicationRun.Location = New Point(9, 337)
        chkAplicationRun.Margin = New Padding(6, 3, 3, 3)
        chkAplicationRun.Name = "chkAplicationRun"
        chkAplicationRun.Size = New Size(205, 22)
        chkAplicationRun.TabIndex = 22
        chkAplicationRun.Text = "Starte Applikation beim Start_"
        chkAplicationRun.UseVisualStyleBackColor = True
        ' 
        ' butProzessliste
        ' 
        butProzessliste.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        butProzessliste.FlatAppearance.BorderColor = Color.FromArgb(CByte(98), CByte(156), CByte(86))
        butProzessliste.FlatStyle = FlatStyle.Flat
        butProzessliste.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        butProzessliste.ForeColor = Color.White
        butProzessliste.Location = New Point(6, 589)
        butProzessliste.Name = "butProzessliste"
        butProzessliste.Size = New Size(227, 31)
        butProzessliste.TabIndex = 28
        butProzessliste.Text = "Prozessliste_"
        butProzessliste.UseVisualStyleBackColor = True
        ' 
        ' lbl_Listenpfad
        ' 
        lbl_Listenpfad.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        lbl_Listenpfad.BackColor = Color.FromArgb(CByte(31), CByte(56), CByte(63))
        lbl_Listenpfad.Font = New Font("Open Sans", 9F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        lbl_Listenpfad.ForeColor = Color.Silver
        lbl_Listenpfad.Location = New Point(36, 462)
        lbl_Listenpfad.Margin = New Padding(15, 3, 3, 3)
        lbl_Listenpfad.Name = "lbl_Listenpfad"
        lbl_Listenpfad.Size = New Size(537, 40)
        lbl_Listenpfad.TabIndex = 27
        lbl_Listenpfad.Text = "listenpfad"
        ' 
        ' BtChangePath
        ' 
        BtChangePath.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        BtChangePath.FlatAppearance.BorderColor = Color.FromArgb(CByte(98), CByte(156), CByte(86))
        BtChangePath.FlatStyle = FlatStyle.Flat
        BtChangePath.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        BtChangePath.ForeColor = Color.White
        BtChangePath.Location = New Point(6, 544)
        BtChangePath.Name = "BtChangePath"
        BtChangePath.Size = New Size(227, 31)
        BtChangePath.TabIndex = 25
        BtChangePath.Text = "Change routines path"
        BtChangePath.UseVisualStyleBackColor = True
        ' 
        ' but_Listenpfad
        ' 
        but_Listenpfad.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        but_Listenpfad.FlatAppearance.BorderColor = Color.FromArgb(CByte(98), CByte(156), CByte(86))
        but_Listenpfad.FlatStyle = FlatStyle.Flat
        but_Listenpfad.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        but_Listenpfad.ForeColor = Color.White
        but_Listenpfad.Location = New Point(430, 425)
        but_Listenpfad.Margin = New Padding(3, 12, 3, 3)
        but_Listenpfad.Name = "but_Listenpfad"
        but_Listenpfad.Size = New Size(143, 31)
        but_Listenpfad.TabIndex = 25
        but_Listenpfad.Text = "Listenpfad setzen_"
        but_Listenpfad.UseVisualStyleBackColor = True
        ' 
        ' chkProgrammMitDoppelklickStarten
        ' 
        chkProgrammMitDoppelklickStarten.AutoSize = True
        chkProgrammMitDoppelklickStarten.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        chkProgrammMitDoppelklickStarten.ForeColor = Color.White
        chkProgrammMitDoppelklickStarten.Location = New Point(9, 111)
        chkProgrammMitDoppelklickStarten.Margin = New Padding(6, 3, 3, 3)
        chkProgrammMitDoppelklickStarten.Name = "chkProgrammMitDoppelklickStarten"
        chkProgrammMitDoppelklickStarten.Size = New Size(224, 22)
        chkProgrammMitDoppelklickStarten.TabIndex = 3
        chkProgrammMitDoppelklickStarten.Text = "ProgrammMitDoppelklickStarten"
        chkProgrammMitDoppelklickStarten.UseVisualStyleBackColor = True
        ' 
        ' cbx_KurzberichtAnzeigen
        ' 
        cbx_KurzberichtAnzeigen.AutoSize = True
        cbx_KurzberichtAnzeigen.Checked = True
        cbx_KurzberichtAnzeigen.CheckState = CheckState.Checked
        cbx_KurzberichtAnzeigen.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        cbx_KurzberichtAnzeigen.ForeColor = Color.White
        cbx_KurzberichtAnzeigen.Location = New Point(9, 83)
        cbx_KurzberichtAnzeigen.Margin = New Padding(6, 3, 3, 3)
        cbx_KurzberichtAnzeigen.Name = "cbx_KurzberichtAnzeigen"
        cbx_KurzberichtAnzeigen.Size = New Size(153, 22)
        cbx_KurzberichtAnzeigen.TabIndex = 2
        cbx_KurzberichtAnzeigen.Text = "Kurzbericht Anzeigen"
        cbx_KurzberichtAnzeigen.UseVisualStyleBackColor = True
        ' 
        ' butTempOrdnerFuerMessablauf
        ' 
        butTempOrdnerFuerMessablauf.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        butTempOrdnerFuerMessablauf.FlatAppearance.BorderColor = Color.FromArgb(CByte(98), CByte(156), CByte(86))
        butTempOrdnerFuerMessablauf.FlatStyle = FlatStyle.Flat
        butTempOrdnerFuerMessablauf.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        butTempOrdnerFuerMessablauf.ForeColor = Color.White
        butTempOrdnerFuerMessablauf.Location = New Point(430, 135)
        butTempOrdnerFuerMessablauf.Name = "butTempOrdnerFuerMessablauf"
        butTempOrdnerFuerMessablauf.Size = New Size(143, 31)
        butTempOrdnerFuerMessablauf.TabIndex = 5
        butTempOrdnerFuerMessablauf.Text = "Speicherpfad setzen_"
        butTempOrdnerFuerMessablauf.UseVisualStyleBackColor = True
        ' 
        ' lblTempOrdnerFuerMessablauf
        ' 
        lblTempOrdnerFuerMessablauf.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        lblTempOrdnerFuerMessablauf.BackColor = Color.FromArgb(CByte(31), CByte(56), CByte(63))
        lblTempOrdnerFuerMessablauf.Font = New Font("Open Sans", 9F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        lblTempOrdnerFuerMessablauf.ForeColor = Color.Silver
        lblTempOrdnerFuerMessablauf.Location = New Point(33, 172)
        lblTempOrdnerFuerMessablauf.Margin = New Padding(21, 3, 3, 3)
        lblTempOrdnerFuerMessablauf.Name = "lblTempOrdnerFuerMessablauf"
        lblTempOrdnerFuerMessablauf.Size = New Size(540, 40)
        lblTempOrdnerFuerMessablauf.TabIndex = 6
        lblTempOrdnerFuerMessablauf.Text = """*"""
        ' 
        ' chkMessungMitLokalerProgrammKopie
        ' 
        chkMessungMitLokalerProgrammKopie.AutoSize = True
        chkMessungMitLokalerProgrammKopie.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        chkMessungMitLokalerProgrammKopie.ForeColor = Color.White
        chkMessungMitLokalerProgrammKopie.Location = New Point(9, 139)
        chkMessungMitLokalerProgrammKopie.Margin = New Padding(6, 3, 3, 3)
        chkMessungMitLokalerProgrammKopie.Name = "chkMessungMitLokalerProgrammKopie"
        chkMessungMitLokalerProgrammKopie.Size = New Size(247, 22)
        chkMessungMitLokalerProgrammKopie.TabIndex = 4
        chkMessungMitLokalerProgrammKopie.Text = "Messung mit lokaler Programmkopie"
        chkMessungMitLokalerProgrammKopie.UseVisualStyleBackColor = True
        ' 
        ' lbl_Einstellungenpfad
        ' 
        lbl_Einstellungenpfad.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        lbl_Einstellungenpfad.BackColor = Color.FromArgb(CByte(31), CByte(56), CByte(63))
        lbl_Einstellungenpfad.Font = New Font("Open Sans", 9F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        lbl_Einstellungenpfad.ForeColor = Color.Silver
        lbl_Einstellungenpfad.Location = New Point(33, 263)
        lbl_Einstellungenpfad.Margin = New Padding(21, 3, 3, 3)
        lbl_Einstellungenpfad.Name = "lbl_Einstellungenpfad"
        lbl_Einstellungenpfad.Size = New Size(540, 40)
        lbl_Einstellungenpfad.TabIndex = 9
        lbl_Einstellungenpfad.Text = """*"""
        ' 
        ' but_APPEinstellungenPfadSetzen
        ' 
        but_APPEinstellungenPfadSetzen.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        but_APPEinstellungenPfadSetzen.FlatAppearance.BorderColor = Color.FromArgb(CByte(98), CByte(156), CByte(86))
        but_APPEinstellungenPfadSetzen.FlatStyle = FlatStyle.Flat
        but_APPEinstellungenPfadSetzen.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        but_APPEinstellungenPfadSetzen.ForeColor = Color.White
        but_APPEinstellungenPfadSetzen.Location = New Point(430, 218)
        but_APPEinstellungenPfadSetzen.Name = "but_APPEinstellungenPfadSetzen"
        but_APPEinstellungenPfadSetzen.Size = New Size(143, 31)
        but_APPEinstellungenPfadSetzen.TabIndex = 8
        but_APPEinstellungenPfadSetzen.Text = "Einstellungen Pfad setzen_"
        but_APPEinstellungenPfadSetzen.UseVisualStyleBackColor = True
        ' 
        ' chk_APPEinstellungenPfadWaehlbar
        ' 
        chk_APPEinstellungenPfadWaehlbar.AutoSize = True
        chk_APPEinstellungenPfadWaehlbar.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        chk_APPEinstellungenPfadWaehlbar.ForeColor = Color.White
        chk_APPEinstellungenPfadWaehlbar.Location = New Point(9, 222)
        chk_APPEinstellungenPfadWaehlbar.Margin = New Padding(6, 3, 3, 3)
        chk_APPEinstellungenPfadWaehlbar.Name = "chk_APPEinstellungenPfadWaehlbar"
        chk_APPEinstellungenPfadWaehlbar.Size = New Size(215, 22)
        chk_APPEinstellungenPfadWaehlbar.TabIndex = 7
        chk_APPEinstellungenPfadWaehlbar.Text = "APPEinstellungenPfadWaehlbar"
        chk_APPEinstellungenPfadWaehlbar.UseVisualStyleBackColor = True
        ' 
        ' TbTempOrdnerFuerMessablauf
        ' 
        TbTempOrdnerFuerMessablauf.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        TbTempOrdnerFuerMessablauf.BackColor = Color.FromArgb(CByte(27), CByte(60), CByte(68))
        TbTempOrdnerFuerMessablauf.BorderColor = Color.FromArgb(CByte(0), CByte(151), CByte(186))
        TbTempOrdnerFuerMessablauf.BorderDisabledColor = Color.FromArgb(CByte(63), CByte(83), CByte(90))
        TbTempOrdnerFuerMessablauf.BorderSize = 1
        TbTempOrdnerFuerMessablauf.BorderStyle = BorderStyle.FixedSingle
        TbTempOrdnerFuerMessablauf.Font = New Font("Open Sans", 9F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        TbTempOrdnerFuerMessablauf.ForeColor = Color.White
        TbTempOrdnerFuerMessablauf.Hint = Nothing
        TbTempOrdnerFuerMessablauf.Location = New Point(33, 172)
        TbTempOrdnerFuerMessablauf.Margin = New Padding(21, 3, 3, 3)
        TbTempOrdnerFuerMessablauf.Name = "TbTempOrdnerFuerMessablauf"
        TbTempOrdnerFuerMessablauf.Size = New Size(540, 24)
        TbTempOrdnerFuerMessablauf.TabIndex = 6
        ' 
        ' TbEinstellungenpfad
        ' 
        TbEinstellungenpfad.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        TbEinstellungenpfad.BackColor = Color.FromArgb(CByte(27), CByte(60), CByte(68))
        TbEinstellungenpfad.BorderColor = Color.FromArgb(CByte(0), CByte(151), CByte(186))
        TbEinstellungenpfad.BorderDisabledColor = Color.FromArgb(CByte(63), CByte(83), CByte(90))
        TbEinstellungenpfad.BorderSize = 1
        TbEinstellungenpfad.BorderStyle = BorderStyle.FixedSingle
        TbEinstellungenpfad.Font = New Font("Open Sans", 9F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        TbEinstellungenpfad.ForeColor = Color.White
        TbEinstellungenpfad.Hint = Nothing
        TbEinstellungenpfad.Location = New Point(33, 263)
        TbEinstellungenpfad.Margin = New Padding(21, 3, 3, 3)
        TbEinstellungenpfad.Name = "TbEinstellungenpfad"
        TbEinstellungenpfad.Size = New Size(540, 24)
        TbEinstellungenpfad.TabIndex = 9
        ' 
        ' TbAplicationFullName
        ' 
        TbAplicationFullName.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        TbAplicationFullName.BackColor = Color.FromArgb(CByte(27), CByte(60), CByte(68))
        TbAplicationFullName.BorderColor = Color.FromArgb(CByte(0), CByte(151), CByte(186))
        TbAplicationFullName.BorderDisabledColor = Color.FromArgb(CByte(63), CByte(83), CByte(90))
        TbAplicationFullName.BorderSize = 1
        TbAplicationFullName.BorderStyle = BorderStyle.FixedSingle
        TbAplicationFullName.Font = New Font("Open Sans", 9F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        TbAplicationFullName.ForeColor = Color.White
        TbAplicationFullName.Hint = Nothing
        TbAplicationFullName.Location = New Point(33, 370)
        TbAplicationFullName.Margin = New Padding(21, 3, 3, 3)
        TbAplicationFullName.Name = "TbAplicationFullName"
        TbAplicationFullName.Size = New Size(540, 24)
        TbAplicationFullName.TabIndex = 24
        ' 
        ' TbListenpfad
        ' 
        TbListenpfad.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        TbListenpfad.BackColor = Color.FromArgb(CByte(27), CByte(60), CByte(68))
        TbListenpfad.BorderColor = Color.FromArgb(CByte(0), CByte(151), CByte(186))
        TbListenpfad.BorderDisabledColor = Color.FromArgb(CByte(63), CByte(83), CByte(90))
        TbListenpfad.BorderSize = 1
        TbListenpfad.BorderStyle = BorderStyle.FixedSingle
        TbListenpfad.Font = New Font("Open Sans", 9F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        TbListenpfad.ForeColor = Color.White
        TbListenpfad.Hint = Nothing
        TbListenpfad.Location = New Point(33, 462)
        TbListenpfad.Margin = New Padding(21, 3, 3, 3)
        TbListenpfad.Name = "TbListenpfad"
        TbListenpfad.Size = New Size(540, 24)
        TbListenpfad.TabIndex = 27
        ' 
        ' GbSettingsLocation
        ' 
        GbSettingsLocation.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        GbSettingsLocation.Controls.Add(RbRegistry)
        GbSettingsLocation.Controls.Add(RbFile)
        GbSettingsLocation.Controls.Add(ChSettingsReadOnly)
        GbSettingsLocation.Controls.Add(BtDefaultSettingsPath)
        GbSettingsLocation.Controls.Add(BtSaveIni)
        GbSettingsLocation.Font = New Font("Open Sans", 11.25F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        GbSettingsLocation.ForeColor = Color.White
        GbSettingsLocation.Location = New Point(240, 505)
        GbSettingsLocation.Name = "GbSettingsLocation"
        GbSettingsLocation.Size = New Size(333, 115)
        GbSettingsLocation.TabIndex = 30
        GbSettingsLocation.TabStop = False
        GbSettingsLocation.Text = "Settings location"
        ' 
        ' RbRegistry
        ' 
        RbRegistry.AutoSize = True
        RbRegistry.Checked = True
        RbRegistry.CheckedColor = Color.FromArgb(CByte(0), CByte(151), CByte(186))
        RbRegistry.DisabledBackColor = Color.FromArgb(CByte(26), CByte(63), CByte(74))
        RbRegistry.DisabledCheckedBackColor = Color.FromArgb(CByte(14), CByte(105), CByte(127))
        RbRegistry.DisabledForeColor = Color.FromArgb(CByte(100), CByte(119), CByte(123))
        RbRegistry.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        RbRegistry.Location = New Point(9, 24)
        RbRegistry.Margin = New Padding(6, 1, 3, 3)
        RbRegistry.MinimumSize = New Size(0, 21)
        RbRegistry.Name = "RbRegistry"
        RbRegistry.Padding = New Padding(10, 0, 0, 0)
        RbRegistry.Size = New Size(100, 22)
        RbRegistry.TabIndex = 0
        RbRegistry.TabStop = True
        RbRegistry.Text = "Registry"
        RbRegistry.UnCheckedColor = Color.FromArgb(CByte(32), CByte(81), CByte(95))
        RbRegistry.UseVisualStyleBackColor = True
        ' 
        ' RbFile
        ' 
        RbFile.AutoSize = True
        RbFile.CheckedColor = Color.FromArgb(CByte(0), CByte(151), CByte(186))
        RbFile.DisabledBackColor = Color.FromArgb(CByte(26), CByte(63), CByte(74))
        RbFile.DisabledCheckedBackColor = Color.FromArgb(CByte(14), CByte(105), CByte(127))
        RbFile.DisabledForeColor = Color.FromArgb(CByte(100), CByte(119), CByte(123))
        RbFile.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        RbFile.Location = New Point(150, 24)
        RbFile.Margin = New Padding(6, 1, 3, 3)
        RbFile.MinimumSize = New Size(0, 21)
        RbFile.Name = "RbFile"
        RbFile.Padding = New Padding(10, 0, 0, 0)
        RbFile.Size = New Size(100, 22)
        RbFile.TabIndex = 1
        RbFile.Text = "File"
        RbFile.UnCheckedColor = Color.FromArgb(CByte(32), CByte(81), CByte(95))
        RbFile.UseVisualStyleBackColor = True
        ' 
        ' ChSettingsReadOnly
        ' 
        ChSettingsReadOnly.AutoSize = True
        ChSettingsReadOnly.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        ChSettingsReadOnly.ForeColor = Color.White
        ChSettingsReadOnly.Location = New Point(9, 52)
        ChSettingsReadOnly.Margin = New Padding(6, 3, 3, 3)
        ChSettingsReadOnly.Name = "ChSettingsReadOnly"
        ChSettingsReadOnly.Size = New Size(95, 22)
        ChSettingsReadOnly.TabIndex = 2
        ChSettingsReadOnly.Text = "Read only"
        ChSettingsReadOnly.UseVisualStyleBackColor = True
        ' 
        ' BtDefaultSettingsPath
        ' 
        BtDefaultSettingsPath.FlatAppearance.BorderColor = Color.FromArgb(CByte(98), CByte(156), CByte(86))
        BtDefaultSettingsPath.FlatStyle = FlatStyle.Flat
        BtDefaultSettingsPath.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        BtDefaultSettingsPath.ForeColor = Color.White
        BtDefaultSettingsPath.Location = New Point(9, 78)
        BtDefaultSettingsPath.Name = "BtDefaultSettingsPath"
        BtDefaultSettingsPath.Size = New Size(150, 31)
        BtDefaultSettingsPath.TabIndex = 3
        BtDefaultSettingsPath.Text = "Default path"
        BtDefaultSettingsPath.UseVisualStyleBackColor = True
        ' 
        ' BtSaveIni
        ' 
        BtSaveIni.FlatAppearance.BorderColor = Color.FromArgb(CByte(98), CByte(156), CByte(86))
        BtSaveIni.FlatStyle = FlatStyle.Flat
        BtSaveIni.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        BtSaveIni.ForeColor = Color.White
        BtSaveIni.Location = New Point(170, 78)
        BtSaveIni.Name = "BtSaveIni"
        BtSaveIni.Size = New Size(150, 31)
        BtSaveIni.TabIndex = 4
        BtSaveIni.Text = "Save ini"
        BtSaveIni.UseVisualStyleBackColor = True
        ' 
        ' chk_APPMinimieren
        ' 
        chk_APPMinimieren.AutoSize = True
        chk_APPMinimieren.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        chk_APPMinimieren.ForeColor = Color.White
        chk_APPMinimieren.Location = New Point(9, 55)
        chk_APPMinimieren.Margin = New Padding(6, 3, 3, 3)
        chk_APPMinimieren.Name = "chk_APPMinimieren"
        chk_APPMinimieren.Size = New Size(203, 22)
        chk_APPMinimieren.TabIndex = 1
        chk_APPMinimieren.Text = "APP beim PP Lauf minimieren"
        chk_APPMinimieren.UseVisualStyleBackColor = True
        ' 
        ' chk_APPImmerVorne
        ' 
        chk_APPImmerVorne.AutoSize = True
        chk_APPImmerVorne.FlatAppearance.CheckedBackColor = Color.Black
        chk_APPImmerVorne.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        chk_APPImmerVorne.ForeColor = Color.White
        chk_APPImmerVorne.Location = New Point(9, 27)
        chk_APPImmerVorne.Margin = New Padding(6, 3, 3, 3)
        chk_APPImmerVorne.Name = "chk_APPImmerVorne"
        chk_APPImmerVorne.Size = New Size(165, 22)
        chk_APPImmerVorne.TabIndex = 0
        chk_APPImmerVorne.Text = "Immer im Vordergrund"
        chk_APPImmerVorne.UseVisualStyleBackColor = True
        ' 
        ' ChkProgrammAuswahlSperren
        ' 
        ChkProgrammAuswahlSperren.AutoSize = True
        ChkProgrammAuswahlSperren.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        ChkProgrammAuswahlSperren.ForeColor = Color.White
        ChkProgrammAuswahlSperren.Location = New Point(9, 309)
        ChkProgrammAuswahlSperren.Margin = New Padding(6, 3, 3, 3)
        ChkProgrammAuswahlSperren.Name = "ChkProgrammAuswahlSperren"
        ChkProgrammAuswahlSperren.Size = New Size(227, 22)
        ChkProgrammAuswahlSperren.TabIndex = 11
        ChkProgrammAuswahlSperren.Text = "Manuelle Programmauswahl sper"
        ChkProgrammAuswahlSperren.UseVisualStyleBackColor = True
        ' 
        ' ChUsePageAddOns
        ' 
        ChUsePageAddOns.AutoSize = True
        ChUsePageAddOns.Checked = True
        ChUsePageAddOns.CheckState = CheckState.Checked
        ChUsePageAddOns.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        ChUsePageAddOns.ForeColor = Color.White
        ChUsePageAddOns.Location = New Point(9, 111)
        ChUsePageAddOns.Margin = New Padding(6, 3, 3, 3)
        ChUsePageAddOns.Name = "ChUsePageAddOns"
        ChUsePageAddOns.Size = New Size(75, 22)
        ChUsePageAddOns.TabIndex = 1
        ChUsePageAddOns.Tag = ""
        ChUsePageAddOns.Text = "AddOns"
        ChUsePageAddOns.UseVisualStyleBackColor = True
        ' 
        ' ChUsePagePallet
        ' 
        ChUsePagePallet.AutoSize = True
        ChUsePagePallet.Checked = True
        ChUsePagePallet.CheckState = CheckState.Checked
        ChUsePagePallet.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        ChUsePagePallet.ForeColor = Color.White
        ChUsePagePallet.Location = New Point(9, 83)
        ChUsePagePallet.Margin = New Padding(6, 3, 3, 3)
        ChUsePagePallet.Name = "ChUsePagePallet"
        ChUsePagePallet.Size = New Size(84, 22)
        ChUsePagePallet.TabIndex = 1
        ChUsePagePallet.Tag = ""
        ChUsePagePallet.Text = "Pallet run"
        ChUsePagePallet.UseVisualStyleBackColor = True
        ' 
        ' ChUsePageMulti
        ' 
        ChUsePageMulti.AutoSize = True
        ChUsePageMulti.Checked = True
        ChUsePageMulti.CheckState = CheckState.Checked
        ChUsePageMulti.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        ChUsePageMulti.ForeColor = Color.White
        ChUsePageMulti.Location = New Point(9, 55)
        ChUsePageMulti.Margin = New Padding(6, 3, 3, 3)
        ChUsePageMulti.Name = "ChUsePageMulti"
        ChUsePageMulti.Size = New Size(100, 22)
        ChUsePageMulti.TabIndex = 1
        ChUsePageMulti.Tag = ""
        ChUsePageMulti.Text = "Multiple run"
        ChUsePageMulti.UseVisualStyleBackColor = True
        ' 
        ' ChUsePageSingle
        ' 
        ChUsePageSingle.AutoSize = True
        ChUsePageSingle.Checked = True
        ChUsePageSingle.CheckState = CheckState.Checked
        ChUsePageSingle.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        ChUsePageSingle.ForeColor = Color.White
        ChUsePageSingle.Location = New Point(9, 27)
        ChUsePageSingle.Margin = New Padding(6, 3, 3, 3)
        ChUsePageSingle.Name = "ChUsePageSingle"
        ChUsePageSingle.Size = New Size(86, 22)
        ChUsePageSingle.TabIndex = 1
        ChUsePageSingle.Tag = ""
        ChUsePageSingle.Text = "Single run"
        ChUsePageSingle.UseVisualStyleBackColor = True
        ' 
        ' chk_AufBarCodeFokusSetzen
        ' 
        chk_AufBarCodeFokusSetzen.AutoSize = True
        chk_AufBarCodeFokusSetzen.Checked = True
        chk_AufBarCodeFokusSetzen.CheckState = CheckState.Checked
        chk_AufBarCodeFokusSetzen.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        chk_AufBarCodeFokusSetzen.ForeColor = Color.White
        chk_AufBarCodeFokusSetzen.Location = New Point(9, 27)
        chk_AufBarCodeFokusSetzen.Margin = New Padding(6, 3, 3, 3)
        chk_AufBarCodeFokusSetzen.Name = "chk_AufBarCodeFokusSetzen"
        chk_AufBarCodeFokusSetzen.Size = New Size(327, 22)
        chk_AufBarCodeFokusSetzen.TabIndex = 30
        chk_AufBarCodeFokusSetzen.Text = "Fokus immer nach jedem Lauf auf Bar Code setzen"
        chk_AufBarCodeFokusSetzen.UseVisualStyleBackColor = True
        ' 
        ' chk_BestaetigungBeiPPStartMitBCOhneBestaetigungMehrfachlauf
        ' 
        chk_BestaetigungBeiPPStartMitBCOhneBestaetigungMehrfachlauf.AutoSize = True
        chk_BestaetigungBeiPPStartMitBCOhneBestaetigungMehrfachlauf.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        chk_BestaetigungBeiPPStartMitBCOhneBestaetigungMehrfachlauf.ForeColor = Color.White
        chk_BestaetigungBeiPPStartMitBCOhneBestaetigungMehrfachlauf.Location = New Point(9, 108)
        chk_BestaetigungBeiPPStartMitBCOhneBestaetigungMehrfachlauf.Name = "chk_BestaetigungBeiPPStartMitBCOhneBestaetigungMehrfachlauf"
        chk_BestaetigungBeiPPStartMitBCOhneBestaetigungMehrfachlauf.Size = New Size(338, 22)
        chk_BestaetigungBeiPPStartMitBCOhneBestaetigungMehrfachlauf.TabIndex = 17
        chk_BestaetigungBeiPPStartMitBCOhneBestaetigungMehrfachlauf.Text = "Programmstart mit Bar Code leser ohne Bestätigung"
        chk_BestaetigungBeiPPStartMitBCOhneBestaetigungMehrfachlauf.UseVisualStyleBackColor = True
        ' 
        ' lbl_S2
        ' 
        lbl_S2.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        lbl_S2.AutoSize = True
        lbl_S2.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        lbl_S2.ForeColor = Color.White
        lbl_S2.Location = New Point(551, 57)
        lbl_S2.Name = "lbl_S2"
        lbl_S2.Size = New Size(22, 18)
        lbl_S2.TabIndex = 33
        lbl_S2.Text = "(s)"
        ' 
        ' lbl_s
        ' 
        lbl_s.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        lbl_s.AutoSize = True
        lbl_s.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        lbl_s.ForeColor = Color.White
        lbl_s.Location = New Point(551, 142)
        lbl_s.Name = "lbl_s"
        lbl_s.Size = New Size(22, 18)
        lbl_s.TabIndex = 38
        lbl_s.Text = "(s)"
        ' 
        ' chk_BildBeiBCAnzeigen
        ' 
        chk_BildBeiBCAnzeigen.AutoSize = True
        chk_BildBeiBCAnzeigen.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        chk_BildBeiBCAnzeigen.ForeColor = Color.White
        chk_BildBeiBCAnzeigen.Location = New Point(9, 111)
        chk_BildBeiBCAnzeigen.Margin = New Padding(6, 3, 3, 3)
        chk_BildBeiBCAnzeigen.Name = "chk_BildBeiBCAnzeigen"
        chk_BildBeiBCAnzeigen.Size = New Size(274, 22)
        chk_BildBeiBCAnzeigen.TabIndex = 35
        chk_BildBeiBCAnzeigen.Text = "Bild beim Start mit Barcodeleser Anzeigen"
        chk_BildBeiBCAnzeigen.UseVisualStyleBackColor = True
        ' 
        ' txtVerzoegerungszeitBeiBCStart
        ' 
        txtVerzoegerungszeitBeiBCStart.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        txtVerzoegerungszeitBeiBCStart.BackColor = Color.FromArgb(CByte(63), CByte(83), CByte(90))
        txtVerzoegerungszeitBeiBCStart.BorderStyle = BorderStyle.None
        txtVerzoegerungszeitBeiBCStart.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        txtVerzoegerungszeitBeiBCStart.ForeColor = Color.White
        txtVerzoegerungszeitBeiBCStart.Location = New Point(499, 57)
        txtVerzoegerungszeitBeiBCStart.Name = "txtVerzoegerungszeitBeiBCStart"
        txtVerzoegerungszeitBeiBCStart.Size = New Size(46, 18)
        txtVerzoegerungszeitBeiBCStart.TabIndex = 32
        txtVerzoegerungszeitBeiBCStart.TextAlign = HorizontalAlignment.Right
        ' 
        ' tbx_AnzeigeDauerBeiBarcodestart
        ' 
        tbx_AnzeigeDauerBeiBarcodestart.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        tbx_AnzeigeDauerBeiBarcodestart.BackColor = Color.FromArgb(CByte(63), CByte(83), CByte(90))
        tbx_AnzeigeDauerBeiBarcodestart.BorderStyle = BorderStyle.None
        tbx_AnzeigeDauerBeiBarcodestart.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        tbx_AnzeigeDauerBeiBarcodestart.ForeColor = Color.White
        tbx_AnzeigeDauerBeiBarcodestart.Location = New Point(499, 141)
        tbx_AnzeigeDauerBeiBarcodestart.Name = "tbx_AnzeigeDauerBeiBarcodestart"
        tbx_AnzeigeDauerBeiBarcodestart.Size = New Size(46, 18)
        tbx_AnzeigeDauerBeiBarcodestart.TabIndex = 37
        tbx_AnzeigeDauerBeiBarcodestart.TextAlign = HorizontalAlignment.Right
        ' 
        ' lblVerzoegerungszeitBeiBCStart
        ' 
        lblVerzoegerungszeitBeiBCStart.AutoSize = True
        lblVerzoegerungszeitBeiBCStart.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        lblVerzoegerungszeitBeiBCStart.ForeColor = Color.White
        lblVerzoegerungszeitBeiBCStart.Location = New Point(6, 55)
        lblVerzoegerungszeitBeiBCStart.Margin = New Padding(3)
        lblVerzoegerungszeitBeiBCStart.Name = "lblVerzoegerungszeitBeiBCStart"
        lblVerzoegerungszeitBeiBCStart.Size = New Size(372, 18)
        lblVerzoegerungszeitBeiBCStart.TabIndex = 31
        lblVerzoegerungszeitBeiBCStart.Text = "Verzoegerungszeit beim Programmstart mit Barcode Scanner"
        lblVerzoegerungszeitBeiBCStart.TextAlign = ContentAlignment.MiddleLeft
        ' 
        ' lbl_VerzuegerungszeitStartBarcode
        ' 
        lbl_VerzuegerungszeitStartBarcode.AutoSize = True
        lbl_VerzuegerungszeitStartBarcode.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        lbl_VerzuegerungszeitStartBarcode.ForeColor = Color.White
        lbl_VerzuegerungszeitStartBarcode.Location = New Point(24, 139)
        lbl_VerzuegerungszeitStartBarcode.Margin = New Padding(21, 3, 3, 3)
        lbl_VerzuegerungszeitStartBarcode.Name = "lbl_VerzuegerungszeitStartBarcode"
        lbl_VerzuegerungszeitStartBarcode.Size = New Size(308, 18)
        lbl_VerzuegerungszeitStartBarcode.TabIndex = 36
        lbl_VerzuegerungszeitStartBarcode.Text = "Dauer der Bildanzeige nach Start mit BarcodeLeser"
        lbl_VerzuegerungszeitStartBarcode.TextAlign = ContentAlignment.MiddleLeft
        ' 
        ' chk_BarCodeImmerWaehlbar
        ' 
        chk_BarCodeImmerWaehlbar.AutoSize = True
        chk_BarCodeImmerWaehlbar.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        chk_BarCodeImmerWaehlbar.ForeColor = Color.White
        chk_BarCodeImmerWaehlbar.Location = New Point(9, 83)
        chk_BarCodeImmerWaehlbar.Margin = New Padding(6, 3, 3, 3)
        chk_BarCodeImmerWaehlbar.Name = "chk_BarCodeImmerWaehlbar"
        chk_BarCodeImmerWaehlbar.Size = New Size(176, 22)
        chk_BarCodeImmerWaehlbar.TabIndex = 34
        chk_BarCodeImmerWaehlbar.Text = "Bar Code immer Wählbar"
        chk_BarCodeImmerWaehlbar.UseVisualStyleBackColor = True
        ' 
        ' chkMehrfachlauf
        ' 
        chkMehrfachlauf.AutoSize = True
        chkMehrfachlauf.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        chkMehrfachlauf.ForeColor = Color.White
        chkMehrfachlauf.Location = New Point(9, 28)
        chkMehrfachlauf.Name = "chkMehrfachlauf"
        chkMehrfachlauf.Size = New Size(106, 22)
        chkMehrfachlauf.TabIndex = 1
        chkMehrfachlauf.Text = "Mehrfachlauf"
        chkMehrfachlauf.UseVisualStyleBackColor = True
        ' 
        ' chkEinzelllauf
        ' 
        chkEinzelllauf.AutoSize = True
        chkEinzelllauf.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        chkEinzelllauf.ForeColor = Color.White
        chkEinzelllauf.Location = New Point(9, 28)
        chkEinzelllauf.Name = "chkEinzelllauf"
        chkEinzelllauf.Size = New Size(86, 22)
        chkEinzelllauf.TabIndex = 0
        chkEinzelllauf.Text = "Einzelllauf"
        chkEinzelllauf.UseVisualStyleBackColor = True
        ' 
        ' grpBarcode
        ' 
        grpBarcode.Controls.Add(chkActivateLastStatus)
        grpBarcode.Controls.Add(chkStartBarcodeReadingByHand)
        grpBarcode.Controls.Add(TbBarcodeStartFile)
        grpBarcode.Controls.Add(butSetFile)
        grpBarcode.Controls.Add(chkReadBarcodeFromFile)
        grpBarcode.Controls.Add(butTrennmusterDefinieren)
        grpBarcode.Controls.Add(lblVerzoegerungszeitBeiBCStart)
        grpBarcode.Controls.Add(ChkUseSplittPattern)
        grpBarcode.Controls.Add(chk_BarCodeImmerWaehlbar)
        grpBarcode.Controls.Add(lbl_VerzuegerungszeitStartBarcode)
        grpBarcode.Controls.Add(tbx_AnzeigeDauerBeiBarcodestart)
        grpBarcode.Controls.Add(txtVerzoegerungszeitBeiBCStart)
        grpBarcode.Controls.Add(chk_BildBeiBCAnzeigen)
        grpBarcode.Controls.Add(chk_AufBarCodeFokusSetzen)
        grpBarcode.Controls.Add(lbl_s)
        grpBarcode.Controls.Add(lbl_S2)
        grpBarcode.Dock = DockStyle.Fill
        grpBarcode.Font = New Font("Open Sans", 11.25F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        grpBarcode.ForeColor = Color.White
        grpBarcode.Location = New Point(588, 3)
        grpBarcode.Name = "grpBarcode"
        grpBarcode.Size = New Size(579, 436)
        grpBarcode.TabIndex = 29
        grpBarcode.TabStop = False
        grpBarcode.Text = "Barcode"
        ' 
        ' chkActivateLastStatus
        ' 
        chkActivateLastStatus.AutoSize = True
        chkActivateLastStatus.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        chkActivateLastStatus.ForeColor = Color.White
        chkActivateLastStatus.Location = New Point(24, 309)
        chkActivateLastStatus.Margin = New Padding(21, 3, 3, 3)
        chkActivateLastStatus.Name = "chkActivateLastStatus"
        chkActivateLastStatus.Size = New Size(265, 22)
        chkActivateLastStatus.TabIndex = 45
        chkActivateLastStatus.Text = "Aktiviere letztes BC Status automatisch_"
        chkActivateLastStatus.UseVisualStyleBackColor = True
        ' 
        ' chkStartBarcodeReadingByHand
        ' 
        chkStartBarcodeReadingByHand.AutoSize = True
        chkStartBarcodeReadingByHand.Enabled = False
        chkStartBarcodeReadingByHand.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        chkStartBarcodeReadingByHand.ForeColor = Color.White
        chkStartBarcodeReadingByHand.Location = New Point(24, 337)
        chkStartBarcodeReadingByHand.Margin = New Padding(21, 3, 3, 3)
        chkStartBarcodeReadingByHand.Name = "chkStartBarcodeReadingByHand"
        chkStartBarcodeReadingByHand.Size = New Size(222, 22)
        chkStartBarcodeReadingByHand.TabIndex = 46
        chkStartBarcodeReadingByHand.Text = "Start Bar Code Reading by hand_"
        chkStartBarcodeReadingByHand.UseVisualStyleBackColor = True
        ' 
        ' lblBarcodeStartFile
        ' 
        lblBarcodeStartFile.BackColor = Color.FromArgb(CByte(31), CByte(56), CByte(63))
        lblBarcodeStartFile.Enabled = False
        lblBarcodeStartFile.Font = New Font("Open Sans", 9F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        lblBarcodeStartFile.ForeColor = Color.Silver
        lblBarcodeStartFile.Location = New Point(24, 263)
        lblBarcodeStartFile.Margin = New Padding(21, 3, 3, 3)
        lblBarcodeStartFile.Name = "lblBarcodeStartFile"
        lblBarcodeStartFile.Size = New Size(539, 40)
        lblBarcodeStartFile.TabIndex = 44
        lblBarcodeStartFile.Text = "..."
        ' 
        ' TbBarcodeStartFile
        ' 
        TbBarcodeStartFile.Enabled = False
        TbBarcodeStartFile.BackColor = Color.FromArgb(CByte(27), CByte(60), CByte(68))
        TbBarcodeStartFile.BorderColor = Color.FromArgb(CByte(0), CByte(151), CByte(186))
        TbBarcodeStartFile.BorderDisabledColor = Color.FromArgb(CByte(63), CByte(83), CByte(90))
        TbBarcodeStartFile.BorderSize = 1
        TbBarcodeStartFile.BorderStyle = BorderStyle.FixedSingle
        TbBarcodeStartFile.Font = New Font("Open Sans", 9F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        TbBarcodeStartFile.ForeColor = Color.White
        TbBarcodeStartFile.Hint = Nothing
        TbBarcodeStartFile.Location = New Point(24, 263)
        TbBarcodeStartFile.Margin = New Padding(21, 3, 3, 3)
        TbBarcodeStartFile.Name = "TbBarcodeStartFile"
        TbBarcodeStartFile.Size = New Size(540, 24)
        TbBarcodeStartFile.TabIndex = 44
        ' 
        ' butSetFile
        ' 
        butSetFile.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        butSetFile.Enabled = False
        butSetFile.FlatAppearance.BorderColor = Color.FromArgb(CByte(98), CByte(156), CByte(86))
        butSetFile.FlatStyle = FlatStyle.Flat
        butSetFile.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        butSetFile.ForeColor = Color.White
        butSetFile.Location = New Point(429, 226)
        butSetFile.Name = "butSetFile"
        butSetFile.Size = New Size(143, 31)
        butSetFile.TabIndex = 43
        butSetFile.Text = "Set File_"
        butSetFile.UseVisualStyleBackColor = True
        ' 
        ' chkReadBarcodeFromFile
        ' 
        chkReadBarcodeFromFile.AutoSize = True
        chkReadBarcodeFromFile.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        chkReadBarcodeFromFile.ForeColor = Color.White
        chkReadBarcodeFromFile.Location = New Point(9, 230)
        chkReadBarcodeFromFile.Margin = New Padding(6, 3, 3, 3)
        chkReadBarcodeFromFile.Name = "chkReadBarcodeFromFile"
        chkReadBarcodeFromFile.Size = New Size(164, 22)
        chkReadBarcodeFromFile.TabIndex = 42
        chkReadBarcodeFromFile.Text = "ReadBarcodeFromFile_"
        chkReadBarcodeFromFile.UseVisualStyleBackColor = True
        ' 
        ' butTrennmusterDefinieren
        ' 
        butTrennmusterDefinieren.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        butTrennmusterDefinieren.FlatAppearance.BorderColor = Color.FromArgb(CByte(98), CByte(156), CByte(86))
        butTrennmusterDefinieren.FlatStyle = FlatStyle.Flat
        butTrennmusterDefinieren.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        butTrennmusterDefinieren.ForeColor = Color.White
        butTrennmusterDefinieren.Location = New Point(429, 189)
        butTrennmusterDefinieren.Name = "butTrennmusterDefinieren"
        butTrennmusterDefinieren.Size = New Size(143, 31)
        butTrennmusterDefinieren.TabIndex = 41
        butTrennmusterDefinieren.Text = "MusterDefinieren_"
        butTrennmusterDefinieren.UseVisualStyleBackColor = True
        ' 
        ' ChkUseSplittPattern
        ' 
        ChkUseSplittPattern.AutoSize = True
        ChkUseSplittPattern.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        ChkUseSplittPattern.ForeColor = Color.White
        ChkUseSplittPattern.Location = New Point(9, 190)
        ChkUseSplittPattern.Margin = New Padding(6, 3, 3, 3)
        ChkUseSplittPattern.Name = "ChkUseSplittPattern"
        ChkUseSplittPattern.Size = New Size(175, 22)
        ChkUseSplittPattern.TabIndex = 34
        ChkUseSplittPattern.Text = "Trennmuster verwenden"
        ChkUseSplittPattern.UseVisualStyleBackColor = True
        ' 
        ' tabsEinstellungen
        ' 
        TlpSettings.SetColumnSpan(tabsEinstellungen, 6)
        tabsEinstellungen.Controls.Add(tabAllgemein)
        tabsEinstellungen.Controls.Add(TabPcd)
        tabsEinstellungen.Controls.Add(tabEinzellauf)
        tabsEinstellungen.Controls.Add(tabMehrfachlauf)
        tabsEinstellungen.Controls.Add(tabPalettenlauf)
        tabsEinstellungen.Controls.Add(TabAddOns)
        tabsEinstellungen.Dock = DockStyle.Fill
        tabsEinstellungen.DrawMode = TabDrawMode.OwnerDrawFixed
        tabsEinstellungen.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        tabsEinstellungen.ImeMode = ImeMode.NoControl
        tabsEinstellungen.ItemSize = New Size(180, 25)
        tabsEinstellungen.Location = New Point(0, 35)
        tabsEinstellungen.Margin = New Padding(0)
        tabsEinstellungen.Name = "tabsEinstellungen"
        tabsEinstellungen.Padding = New Point(0, 0)
        tabsEinstellungen.SelectedIndex = 0
        tabsEinstellungen.Size = New Size(1184, 671)
        tabsEinstellungen.SizeMode = TabSizeMode.Fixed
        tabsEinstellungen.TabIndex = 26
        ' 
        ' tabAllgemein
        ' 
        tabAllgemein.BackColor = Color.FromArgb(CByte(19), CByte(46), CByte(53))
        tabAllgemein.Controls.Add(TlpGeneral)
        tabAllgemein.Font = New Font("Open Sans", 12F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        tabAllgemein.ForeColor = Color.White
        tabAllgemein.Location = New Point(4, 29)
        tabAllgemein.Name = "tabAllgemein"
        tabAllgemein.Padding = New Padding(3)
        tabAllgemein.Size = New Size(1176, 638)
        tabAllgemein.TabIndex = 0
        tabAllgemein.Text = "Allgemein"
        ' 
        ' TlpGeneral
        ' 
        TlpGeneral.ColumnCount = 2
        TlpGeneral.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 50F))
        TlpGeneral.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 50F))
        TlpGeneral.Controls.Add(grb_Anwendung, 0, 0)
        TlpGeneral.Controls.Add(grpBarcode, 1, 0)
        TlpGeneral.Controls.Add(GbUseOptions, 1, 1)
        TlpGeneral.Dock = DockStyle.Fill
        TlpGeneral.Location = New Point(3, 3)
        TlpGeneral.Name = "TlpGeneral"
        TlpGeneral.RowCount = 2
        TlpGeneral.RowStyles.Add(New RowStyle(SizeType.Percent, 70F))
        TlpGeneral.RowStyles.Add(New RowStyle(SizeType.Percent, 30F))
        TlpGeneral.Size = New Size(1170, 632)
        TlpGeneral.TabIndex = 48
        ' 
        ' GbUseOptions
        ' 
        GbUseOptions.Controls.Add(ChUsePageAddOns)
        GbUseOptions.Controls.Add(ChUsePageSingle)
        GbUseOptions.Controls.Add(ChUsePagePallet)
        GbUseOptions.Controls.Add(ChUsePageMulti)
        GbUseOptions.Dock = DockStyle.Fill
        GbUseOptions.Font = New Font("Open Sans", 11.25F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        GbUseOptions.ForeColor = Color.White
        GbUseOptions.Location = New Point(588, 445)
        GbUseOptions.Name = "GbUseOptions"
        GbUseOptions.Size = New Size(579, 184)
        GbUseOptions.TabIndex = 30
        GbUseOptions.TabStop = False
        GbUseOptions.Text = "Eneble/disable options"
        ' 
        ' TabPcd
        ' 
        TabPcd.BackColor = Color.FromArgb(CByte(19), CByte(46), CByte(53))
        TabPcd.Controls.Add(PanPcd)
        TabPcd.Font = New Font("Open Sans", 12F)
        TabPcd.Location = New Point(4, 29)
        TabPcd.Name = "TabPcd"
        TabPcd.Padding = New Padding(3)
        TabPcd.Size = New Size(1176, 638)
        TabPcd.TabIndex = 5
        TabPcd.Text = "PC-DMIS"
        ' 
        ' PanPcd
        ' 
        PanPcd.Controls.Add(grb_PCDMIS)
        PanPcd.Dock = DockStyle.Fill
        PanPcd.Location = New Point(3, 3)
        PanPcd.Name = "PanPcd"
        PanPcd.Padding = New Padding(3)
        PanPcd.Size = New Size(1170, 632)
        PanPcd.TabIndex = 0
        ' 
        ' grb_PCDMIS
        ' 
        grb_PCDMIS.Controls.Add(chkZuletztVerwendeteVariablenwertFuerJedesProgrammVorschlagen)
        grb_PCDMIS.Controls.Add(ChbProbeValidation)
        grb_PCDMIS.Controls.Add(chk_PPLogdateiSchreiben)
        grb_PCDMIS.Controls.Add(Tlp1)
        grb_PCDMIS.Controls.Add(PanName)
        grb_PCDMIS.Controls.Add(chk_ProgrammkopieAnlegen)
        grb_PCDMIS.Controls.Add(Chk_PcdAutoStart)
        grb_PCDMIS.Controls.Add(chk_Unsichtbar)
        grb_PCDMIS.Dock = DockStyle.Fill
        grb_PCDMIS.Font = New Font("Open Sans", 11.25F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        grb_PCDMIS.ForeColor = Color.White
        grb_PCDMIS.Location = New Point(3, 3)
        grb_PCDMIS.Name = "grb_PCDMIS"
        grb_PCDMIS.Size = New Size(1164, 626)
        grb_PCDMIS.TabIndex = 48
        grb_PCDMIS.TabStop = False
        grb_PCDMIS.Text = "PC-DMIS"
        ' 
        ' chkZuletztVerwendeteVariablenwertFuerJedesProgrammVorschlagen
        ' 
        chkZuletztVerwendeteVariablenwertFuerJedesProgrammVorschlagen.AutoSize = True
        chkZuletztVerwendeteVariablenwertFuerJedesProgrammVorschlagen.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        chkZuletztVerwendeteVariablenwertFuerJedesProgrammVorschlagen.ForeColor = Color.White
        chkZuletztVerwendeteVariablenwertFuerJedesProgrammVorschlagen.Location = New Point(9, 111)
        chkZuletztVerwendeteVariablenwertFuerJedesProgrammVorschlagen.Margin = New Padding(6, 3, 3, 3)
        chkZuletztVerwendeteVariablenwertFuerJedesProgrammVorschlagen.Name = "chkZuletztVerwendeteVariablenwertFuerJedesProgrammVorschlagen"
        chkZuletztVerwendeteVariablenwertFuerJedesProgrammVorschlagen.Size = New Size(436, 22)
        chkZuletztVerwendeteVariablenwertFuerJedesProgrammVorschlagen.TabIndex = 72
        chkZuletztVerwendeteVariablenwertFuerJedesProgrammVorschlagen.Text = "Zuletzt Verwendete Variablenwert Fuer Jedes Programm Vorschlagen"
        chkZuletztVerwendeteVariablenwertFuerJedesProgrammVorschlagen.UseVisualStyleBackColor = True
        ' 
        ' ChbProbeValidation
        ' 
        ChbProbeValidation.AutoSize = True
        ChbProbeValidation.Checked = True
        ChbProbeValidation.CheckState = CheckState.Checked
        ChbProbeValidation.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        ChbProbeValidation.ForeColor = Color.White
        ChbProbeValidation.Location = New Point(180, 83)
        ChbProbeValidation.Margin = New Padding(6, 3, 3, 3)
        ChbProbeValidation.Name = "ChbProbeValidation"
        ChbProbeValidation.Size = New Size(146, 22)
        ChbProbeValidation.TabIndex = 73
        ChbProbeValidation.Text = "Tasterüberwachung"
        ChbProbeValidation.UseVisualStyleBackColor = True
        ' 
        ' chk_PPLogdateiSchreiben
        ' 
        chk_PPLogdateiSchreiben.AutoSize = True
        chk_PPLogdateiSchreiben.Checked = True
        chk_PPLogdateiSchreiben.CheckState = CheckState.Checked
        chk_PPLogdateiSchreiben.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        chk_PPLogdateiSchreiben.ForeColor = Color.White
        chk_PPLogdateiSchreiben.Location = New Point(9, 83)
        chk_PPLogdateiSchreiben.Margin = New Padding(6, 3, 3, 3)
        chk_PPLogdateiSchreiben.Name = "chk_PPLogdateiSchreiben"
        chk_PPLogdateiSchreiben.Size = New Size(118, 22)
        chk_PPLogdateiSchreiben.TabIndex = 71
        chk_PPLogdateiSchreiben.Text = "Logdatei für pp"
        chk_PPLogdateiSchreiben.UseVisualStyleBackColor = True
        ' 
        ' Tlp1
        ' 
        Tlp1.ColumnCount = 3
        Tlp1.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100F))
        Tlp1.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 80F))
        Tlp1.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 165F))
        Tlp1.Controls.Add(lblWarningLimit, 0, 0)
        Tlp1.Controls.Add(lblShutDownCounter, 0, 1)
        Tlp1.Controls.Add(lblTimes2, 2, 2)
        Tlp1.Controls.Add(lblWarningLimitUnit, 2, 0)
        Tlp1.Controls.Add(lblTimes, 2, 1)
        Tlp1.Controls.Add(lblWaitTimeOnStartPCDMIS, 0, 2)
        Tlp1.Controls.Add(tbxWarningLimit, 1, 0)
        Tlp1.Controls.Add(tbxWaitTimeOnStartPCDMIS, 1, 2)
        Tlp1.Controls.Add(tbxShutDownCounter, 1, 1)
        Tlp1.Controls.Add(LbCancelTraceField, 0, 3)
        Tlp1.Controls.Add(TbCancelTraceField, 1, 3)
        Tlp1.Location = New Point(6, 139)
        Tlp1.Name = "Tlp1"
        Tlp1.RowCount = 4
        Tlp1.RowStyles.Add(New RowStyle(SizeType.Absolute, 30F))
        Tlp1.RowStyles.Add(New RowStyle(SizeType.Absolute, 30F))
        Tlp1.RowStyles.Add(New RowStyle(SizeType.Absolute, 30F))
        Tlp1.RowStyles.Add(New RowStyle(SizeType.Absolute, 30F))
        Tlp1.Size = New Size(673, 120)
        Tlp1.TabIndex = 70
        ' 
        ' lblWarningLimit
        ' 
        lblWarningLimit.AutoSize = True
        lblWarningLimit.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        lblWarningLimit.ForeColor = Color.White
        lblWarningLimit.Location = New Point(3, 3)
        lblWarningLimit.Margin = New Padding(3)
        lblWarningLimit.Name = "lblWarningLimit"
        lblWarningLimit.Size = New Size(93, 18)
        lblWarningLimit.TabIndex = 60
        lblWarningLimit.Text = "Warning limit_"
        ' 
        ' lblShutDownCounter
        ' 
        lblShutDownCounter.AutoSize = True
        lblShutDownCounter.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        lblShutDownCounter.ForeColor = Color.White
        lblShutDownCounter.Location = New Point(3, 33)
        lblShutDownCounter.Margin = New Padding(3)
        lblShutDownCounter.Name = "lblShutDownCounter"
        lblShutDownCounter.Size = New Size(132, 18)
        lblShutDownCounter.TabIndex = 63
        lblShutDownCounter.Text = "Shut Down Counter_"
        ' 
        ' lblTimes2
        ' 
        lblTimes2.AutoSize = True
        lblTimes2.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        lblTimes2.ForeColor = Color.White
        lblTimes2.Location = New Point(511, 63)
        lblTimes2.Margin = New Padding(3)
        lblTimes2.Name = "lblTimes2"
        lblTimes2.Size = New Size(22, 18)
        lblTimes2.TabIndex = 68
        lblTimes2.Text = "X_"
        ' 
        ' lblWarningLimitUnit
        ' 
        lblWarningLimitUnit.AutoSize = True
        lblWarningLimitUnit.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        lblWarningLimitUnit.ForeColor = Color.White
        lblWarningLimitUnit.Location = New Point(511, 3)
        lblWarningLimitUnit.Margin = New Padding(3)
        lblWarningLimitUnit.Name = "lblWarningLimitUnit"
        lblWarningLimitUnit.Size = New Size(19, 18)
        lblWarningLimitUnit.TabIndex = 62
        lblWarningLimitUnit.Text = "%"
        ' 
        ' lblTimes
        ' 
        lblTimes.AutoSize = True
        lblTimes.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        lblTimes.ForeColor = Color.White
        lblTimes.Location = New Point(511, 33)
        lblTimes.Margin = New Padding(3)
        lblTimes.Name = "lblTimes"
        lblTimes.Size = New Size(22, 18)
        lblTimes.TabIndex = 65
        lblTimes.Text = "X_"
        ' 
        ' lblWaitTimeOnStartPCDMIS
        ' 
        lblWaitTimeOnStartPCDMIS.AutoSize = True
        lblWaitTimeOnStartPCDMIS.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        lblWaitTimeOnStartPCDMIS.ForeColor = Color.White
        lblWaitTimeOnStartPCDMIS.Location = New Point(3, 63)
        lblWaitTimeOnStartPCDMIS.Margin = New Padding(3)
        lblWaitTimeOnStartPCDMIS.Name = "lblWaitTimeOnStartPCDMIS"
        lblWaitTimeOnStartPCDMIS.Size = New Size(165, 18)
        lblWaitTimeOnStartPCDMIS.TabIndex = 66
        lblWaitTimeOnStartPCDMIS.Text = "WaitTimeOnStartPCDMIS_"
        ' 
        ' tbxWarningLimit
        ' 
        tbxWarningLimit.BackColor = Color.FromArgb(CByte(63), CByte(83), CByte(90))
        tbxWarningLimit.BorderColor = Color.FromArgb(CByte(0), CByte(151), CByte(186))
        tbxWarningLimit.BorderDisabledColor = Color.FromArgb(CByte(27), CByte(60), CByte(68))
        tbxWarningLimit.BorderSize = 1
        tbxWarningLimit.BorderStyle = BorderStyle.None
        tbxWarningLimit.Font = New Font("Open Sans", 11.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        tbxWarningLimit.ForeColor = Color.White
        tbxWarningLimit.Hint = "100"
        tbxWarningLimit.Location = New Point(431, 3)
        tbxWarningLimit.Name = "tbxWarningLimit"
        tbxWarningLimit.Size = New Size(74, 21)
        tbxWarningLimit.TabIndex = 61
        tbxWarningLimit.TextAlign = HorizontalAlignment.Right
        ' 
        ' tbxWaitTimeOnStartPCDMIS
        ' 
        tbxWaitTimeOnStartPCDMIS.BackColor = Color.FromArgb(CByte(63), CByte(83), CByte(90))
        tbxWaitTimeOnStartPCDMIS.BorderColor = Color.FromArgb(CByte(0), CByte(151), CByte(186))
        tbxWaitTimeOnStartPCDMIS.BorderDisabledColor = Color.FromArgb(CByte(27), CByte(60), CByte(68))
        tbxWaitTimeOnStartPCDMIS.BorderSize = 1
        tbxWaitTimeOnStartPCDMIS.BorderStyle = BorderStyle.None
        tbxWaitTimeOnStartPCDMIS.Font = New Font("Open Sans", 11.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        tbxWaitTimeOnStartPCDMIS.ForeColor = Color.White
        tbxWaitTimeOnStartPCDMIS.Hint = Nothing
        tbxWaitTimeOnStartPCDMIS.Location = New Point(431, 63)
        tbxWaitTimeOnStartPCDMIS.Name = "tbxWaitTimeOnStartPCDMIS"
        tbxWaitTimeOnStartPCDMIS.Size = New Size(74, 21)
        tbxWaitTimeOnStartPCDMIS.TabIndex = 67
        tbxWaitTimeOnStartPCDMIS.TextAlign = HorizontalAlignment.Right
        ' 
        ' tbxShutDownCounter
        ' 
        tbxShutDownCounter.BackColor = Color.FromArgb(CByte(63), CByte(83), CByte(90))
        tbxShutDownCounter.BorderColor = Color.FromArgb(CByte(0), CByte(151), CByte(186))
        tbxShutDownCounter.BorderDisabledColor = Color.FromArgb(CByte(27), CByte(60), CByte(68))
        tbxShutDownCounter.BorderSize = 1
        tbxShutDownCounter.BorderStyle = BorderStyle.None
        tbxShutDownCounter.Font = New Font("Open Sans", 11.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        tbxShutDownCounter.ForeColor = Color.White
        tbxShutDownCounter.Hint = Nothing
        tbxShutDownCounter.Location = New Point(431, 33)
        tbxShutDownCounter.Name = "tbxShutDownCounter"
        tbxShutDownCounter.Size = New Size(74, 21)
        tbxShutDownCounter.TabIndex = 64
        tbxShutDownCounter.TextAlign = HorizontalAlignment.Right
        ' 
        ' LbCancelTraceField
        ' 
        LbCancelTraceField.AutoSize = True
        LbCancelTraceField.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        LbCancelTraceField.ForeColor = Color.White
        LbCancelTraceField.Location = New Point(3, 93)
        LbCancelTraceField.Margin = New Padding(3)
        LbCancelTraceField.Name = "LbCancelTraceField"
        LbCancelTraceField.Size = New Size(265, 18)
        LbCancelTraceField.TabIndex = 66
        LbCancelTraceField.Text = "Tracefield name for cancel of measurement"
        ' 
        ' TbCancelTraceField
        ' 
        TbCancelTraceField.BackColor = Color.FromArgb(CByte(63), CByte(83), CByte(90))
        TbCancelTraceField.BorderColor = Color.FromArgb(CByte(0), CByte(151), CByte(186))
        TbCancelTraceField.BorderDisabledColor = Color.FromArgb(CByte(27), CByte(60), CByte(68))
        TbCancelTraceField.BorderSize = 1
        TbCancelTraceField.BorderStyle = BorderStyle.None
        Tlp1.SetColumnSpan(TbCancelTraceField, 2)
        TbCancelTraceField.Dock = DockStyle.Fill
        TbCancelTraceField.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        TbCancelTraceField.ForeColor = Color.White
        TbCancelTraceField.Hint = Nothing
        TbCancelTraceField.Location = New Point(431, 93)
        TbCancelTraceField.Name = "TbCancelTraceField"
        TbCancelTraceField.Size = New Size(239, 18)
        TbCancelTraceField.TabIndex = 67
        ' 
        ' PanName
        ' 
        PanName.Controls.Add(TbRoutineKopiePath)
        PanName.Controls.Add(tlpName)
        PanName.Controls.Add(chk_ProgrammHauptAuswaehlen)
        PanName.Controls.Add(but_PfadSaetzen)
        PanName.Location = New Point(21, 293)
        PanName.Margin = New Padding(18, 3, 3, 3)
        PanName.Name = "PanName"
        PanName.Size = New Size(658, 122)
        PanName.TabIndex = 69
        ' 
        ' TbRoutineKopiePath
        ' 
        TbRoutineKopiePath.BackColor = Color.FromArgb(CByte(19), CByte(46), CByte(53))
        TbRoutineKopiePath.BorderColor = Color.FromArgb(CByte(0), CByte(151), CByte(186))
        TbRoutineKopiePath.BorderDisabledColor = Color.FromArgb(CByte(27), CByte(60), CByte(68))
        TbRoutineKopiePath.BorderSize = 1
        TbRoutineKopiePath.BorderStyle = BorderStyle.FixedSingle
        TbRoutineKopiePath.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        TbRoutineKopiePath.ForeColor = Color.White
        TbRoutineKopiePath.Hint = "Routine path"
        TbRoutineKopiePath.Location = New Point(21, 46)
        TbRoutineKopiePath.Margin = New Padding(21, 9, 3, 3)
        TbRoutineKopiePath.Name = "TbRoutineKopiePath"
        TbRoutineKopiePath.ReadOnly = True
        TbRoutineKopiePath.Size = New Size(634, 25)
        TbRoutineKopiePath.TabIndex = 73
        ' 
        ' tlpName
        ' 
        tlpName.ColumnCount = 7
        tlpName.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 25F))
        tlpName.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 15F))
        tlpName.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 25F))
        tlpName.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 15F))
        tlpName.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 25F))
        tlpName.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 15F))
        tlpName.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 25F))
        tlpName.Controls.Add(cbx_Name_1, 0, 0)
        tlpName.Controls.Add(cbx_Name_2, 2, 0)
        tlpName.Controls.Add(cbx_Name_3, 4, 0)
        tlpName.Controls.Add(cbx_Name_4, 6, 0)
        tlpName.Controls.Add(lbl_Bs_1, 1, 0)
        tlpName.Controls.Add(lbl_Bs_2, 3, 0)
        tlpName.Controls.Add(lbl_Bs_3, 5, 0)
        tlpName.Location = New Point(3, 83)
        tlpName.Margin = New Padding(3, 15, 3, 3)
        tlpName.Name = "tlpName"
        tlpName.RowCount = 1
        tlpName.RowStyles.Add(New RowStyle(SizeType.Percent, 100F))
        tlpName.Size = New Size(652, 33)
        tlpName.TabIndex = 70
        ' 
        ' cbx_Name_1
        ' 
        cbx_Name_1.ArrowColor = Color.White
        cbx_Name_1.BackColor = Color.FromArgb(CByte(19), CByte(46), CByte(53))
        cbx_Name_1.BorderColor = Color.FromArgb(CByte(0), CByte(151), CByte(186))
        cbx_Name_1.BorderFocusColor = Color.FromArgb(CByte(27), CByte(60), CByte(68))
        cbx_Name_1.Dock = DockStyle.Fill
        cbx_Name_1.DropDownStyle = ComboBoxStyle.DropDownList
        cbx_Name_1.EnableMouseScroll = True
        cbx_Name_1.FlatStyle = FlatStyle.Flat
        cbx_Name_1.Font = New Font("Open Sans", 9F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        cbx_Name_1.ForeColor = Color.White
        cbx_Name_1.FormattingEnabled = True
        cbx_Name_1.ImeMode = ImeMode.NoControl
        cbx_Name_1.Location = New Point(3, 3)
        cbx_Name_1.Name = "cbx_Name_1"
        cbx_Name_1.Size = New Size(145, 25)
        cbx_Name_1.TabIndex = 53
        ' 
        ' cbx_Name_2
        ' 
        cbx_Name_2.ArrowColor = Color.White
        cbx_Name_2.BackColor = Color.FromArgb(CByte(19), CByte(46), CByte(53))
        cbx_Name_2.BorderColor = Color.FromArgb(CByte(0), CByte(151), CByte(186))
        cbx_Name_2.BorderFocusColor = Color.FromArgb(CByte(27), CByte(60), CByte(68))
        cbx_Name_2.Dock = DockStyle.Fill
        cbx_Name_2.DropDownStyle = ComboBoxStyle.DropDownList
        cbx_Name_2.EnableMouseScroll = True
        cbx_Name_2.FlatStyle = FlatStyle.Flat
        cbx_Name_2.Font = New Font("Open Sans", 9F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        cbx_Name_2.ForeColor = Color.White
        cbx_Name_2.FormattingEnabled = True
        cbx_Name_2.ImeMode = ImeMode.NoControl
        cbx_Name_2.Location = New Point(169, 3)
        cbx_Name_2.Name = "cbx_Name_2"
        cbx_Name_2.Size = New Size(145, 25)
        cbx_Name_2.TabIndex = 55
        ' 
        ' cbx_Name_3
        ' 
        cbx_Name_3.ArrowColor = Color.White
        cbx_Name_3.BackColor = Color.FromArgb(CByte(19), CByte(46), CByte(53))
        cbx_Name_3.BorderColor = Color.FromArgb(CByte(0), CByte(151), CByte(186))
        cbx_Name_3.BorderFocusColor = Color.FromArgb(CByte(27), CByte(60), CByte(68))
        cbx_Name_3.Dock = DockStyle.Fill
        cbx_Name_3.DropDownStyle = ComboBoxStyle.DropDownList
        cbx_Name_3.EnableMouseScroll = True
        cbx_Name_3.FlatStyle = FlatStyle.Flat
        cbx_Name_3.Font = New Font("Open Sans", 9F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        cbx_Name_3.ForeColor = Color.White
        cbx_Name_3.FormattingEnabled = True
        cbx_Name_3.ImeMode = ImeMode.NoControl
        cbx_Name_3.Location = New Point(335, 3)
        cbx_Name_3.Name = "cbx_Name_3"
        cbx_Name_3.Size = New Size(145, 25)
        cbx_Name_3.TabIndex = 57
        ' 
        ' cbx_Name_4
        ' 
        cbx_Name_4.ArrowColor = Color.White
        cbx_Name_4.BackColor = Color.FromArgb(CByte(19), CByte(46), CByte(53))
        cbx_Name_4.BorderColor = Color.FromArgb(CByte(0), CByte(151), CByte(186))
        cbx_Name_4.BorderFocusColor = Color.FromArgb(CByte(27), CByte(60), CByte(68))
        cbx_Name_4.Dock = DockStyle.Fill
        cbx_Name_4.DropDownStyle = ComboBoxStyle.DropDownList
        cbx_Name_4.EnableMouseScroll = True
        cbx_Name_4.FlatStyle = FlatStyle.Flat
        cbx_Name_4.Font = New Font("Open Sans", 9F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        cbx_Name_4.ForeColor = Color.White
        cbx_Name_4.FormattingEnabled = True
        cbx_Name_4.ImeMode = ImeMode.NoControl
        cbx_Name_4.Location = New Point(501, 3)
        cbx_Name_4.Name = "cbx_Name_4"
        cbx_Name_4.Size = New Size(148, 25)
        cbx_Name_4.TabIndex = 59
        ' 
        ' lbl_Bs_1
        ' 
        lbl_Bs_1.Font = New Font("Open Sans", 9F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        lbl_Bs_1.Location = New Point(154, 3)
        lbl_Bs_1.Margin = New Padding(3)
        lbl_Bs_1.Name = "lbl_Bs_1"
        lbl_Bs_1.Size = New Size(9, 25)
        lbl_Bs_1.TabIndex = 54
        lbl_Bs_1.Text = "\"
        lbl_Bs_1.TextAlign = ContentAlignment.MiddleCenter
        ' 
        ' lbl_Bs_2
        ' 
        lbl_Bs_2.Font = New Font("Open Sans", 9F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        lbl_Bs_2.Location = New Point(320, 3)
        lbl_Bs_2.Margin = New Padding(3)
        lbl_Bs_2.Name = "lbl_Bs_2"
        lbl_Bs_2.Size = New Size(9, 25)
        lbl_Bs_2.TabIndex = 56
        lbl_Bs_2.Text = "\"
        lbl_Bs_2.TextAlign = ContentAlignment.MiddleCenter
        ' 
        ' lbl_Bs_3
        ' 
        lbl_Bs_3.Font = New Font("Open Sans", 9F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        lbl_Bs_3.Location = New Point(486, 3)
        lbl_Bs_3.Margin = New Padding(3)
        lbl_Bs_3.Name = "lbl_Bs_3"
        lbl_Bs_3.Size = New Size(9, 25)
        lbl_Bs_3.TabIndex = 58
        lbl_Bs_3.Text = "\"
        lbl_Bs_3.TextAlign = ContentAlignment.MiddleCenter
        ' 
        ' chk_ProgrammHauptAuswaehlen
        ' 
        chk_ProgrammHauptAuswaehlen.AutoSize = True
        chk_ProgrammHauptAuswaehlen.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        chk_ProgrammHauptAuswaehlen.ForeColor = Color.White
        chk_ProgrammHauptAuswaehlen.Location = New Point(3, 3)
        chk_ProgrammHauptAuswaehlen.Name = "chk_ProgrammHauptAuswaehlen"
        chk_ProgrammHauptAuswaehlen.Size = New Size(142, 22)
        chk_ProgrammHauptAuswaehlen.TabIndex = 50
        chk_ProgrammHauptAuswaehlen.Text = "Hauptpfad variabel"
        chk_ProgrammHauptAuswaehlen.UseVisualStyleBackColor = True
        ' 
        ' but_PfadSaetzen
        ' 
        but_PfadSaetzen.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        but_PfadSaetzen.FlatAppearance.BorderColor = Color.FromArgb(CByte(98), CByte(156), CByte(86))
        but_PfadSaetzen.FlatStyle = FlatStyle.Flat
        but_PfadSaetzen.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        but_PfadSaetzen.ForeColor = Color.White
        but_PfadSaetzen.Location = New Point(492, 3)
        but_PfadSaetzen.Name = "but_PfadSaetzen"
        but_PfadSaetzen.Size = New Size(163, 31)
        but_PfadSaetzen.TabIndex = 51
        but_PfadSaetzen.Text = "Speicherpfad setzen_"
        but_PfadSaetzen.UseVisualStyleBackColor = True
        ' 
        ' chk_ProgrammkopieAnlegen
        ' 
        chk_ProgrammkopieAnlegen.AutoSize = True
        chk_ProgrammkopieAnlegen.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        chk_ProgrammkopieAnlegen.ForeColor = Color.White
        chk_ProgrammkopieAnlegen.Location = New Point(9, 265)
        chk_ProgrammkopieAnlegen.Margin = New Padding(6, 3, 3, 3)
        chk_ProgrammkopieAnlegen.Name = "chk_ProgrammkopieAnlegen"
        chk_ProgrammkopieAnlegen.Size = New Size(275, 22)
        chk_ProgrammkopieAnlegen.TabIndex = 49
        chk_ProgrammkopieAnlegen.Text = "Programmkopie nach jedem Lauf anlegen"
        chk_ProgrammkopieAnlegen.UseVisualStyleBackColor = True
        ' 
        ' Chk_PcdAutoStart
        ' 
        Chk_PcdAutoStart.AutoSize = True
        Chk_PcdAutoStart.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Chk_PcdAutoStart.ForeColor = Color.White
        Chk_PcdAutoStart.Location = New Point(9, 27)
        Chk_PcdAutoStart.Margin = New Padding(6, 3, 3, 3)
        Chk_PcdAutoStart.Name = "Chk_PcdAutoStart"
        Chk_PcdAutoStart.Size = New Size(149, 22)
        Chk_PcdAutoStart.TabIndex = 48
        Chk_PcdAutoStart.Text = "Automatisch starten"
        Chk_PcdAutoStart.UseVisualStyleBackColor = True
        ' 
        ' chk_Unsichtbar
        ' 
        chk_Unsichtbar.AutoSize = True
        chk_Unsichtbar.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        chk_Unsichtbar.ForeColor = Color.White
        chk_Unsichtbar.Location = New Point(9, 55)
        chk_Unsichtbar.Margin = New Padding(6, 3, 3, 3)
        chk_Unsichtbar.Name = "chk_Unsichtbar"
        chk_Unsichtbar.Size = New Size(92, 22)
        chk_Unsichtbar.TabIndex = 48
        chk_Unsichtbar.Text = "Unsichtbar"
        chk_Unsichtbar.UseVisualStyleBackColor = True
        ' 
        ' tabEinzellauf
        ' 
        tabEinzellauf.BackColor = Color.FromArgb(CByte(19), CByte(46), CByte(53))
        tabEinzellauf.Controls.Add(PanSingle)
        tabEinzellauf.Font = New Font("Open Sans", 12F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        tabEinzellauf.ForeColor = Color.White
        tabEinzellauf.Location = New Point(4, 29)
        tabEinzellauf.Name = "tabEinzellauf"
        tabEinzellauf.Padding = New Padding(3)
        tabEinzellauf.Size = New Size(1176, 638)
        tabEinzellauf.TabIndex = 1
        tabEinzellauf.Text = "Einzellauf"
        ' 
        ' PanSingle
        ' 
        PanSingle.Controls.Add(grpEinzellauf)
        PanSingle.Dock = DockStyle.Fill
        PanSingle.Location = New Point(3, 3)
        PanSingle.Name = "PanSingle"
        PanSingle.Padding = New Padding(3)
        PanSingle.Size = New Size(1170, 632)
        PanSingle.TabIndex = 20
        ' 
        ' grpEinzellauf
        ' 
        grpEinzellauf.Controls.Add(chkBestaetigungBeiPPStartManuellOhneBestaetigungEinfachlauf)
        grpEinzellauf.Controls.Add(grb_LaufEinzell)
        grpEinzellauf.Controls.Add(chkEinzelllauf)
        grpEinzellauf.Controls.Add(LblConfirmMeasSingle)
        grpEinzellauf.Controls.Add(chkBestaetigungBeiPPStartMitBCOhneBestaetigungEinfachlauf)
        grpEinzellauf.Controls.Add(lblStartProgrammNameEinfachlauf)
        grpEinzellauf.Controls.Add(chkNachEinscannenImmerEinProgrammStartenEinfachlauf)
        grpEinzellauf.Controls.Add(chkNachProgrammStartRemotePanelAktivierenEinfachlauf)
        grpEinzellauf.Controls.Add(butProgrammSetzenEinfachlauf)
        grpEinzellauf.Controls.Add(chkSaveCloseProgramOptionEverytime)
        grpEinzellauf.Dock = DockStyle.Fill
        grpEinzellauf.Location = New Point(3, 3)
        grpEinzellauf.Name = "grpEinzellauf"
        grpEinzellauf.Size = New Size(1164, 626)
        grpEinzellauf.TabIndex = 19
        grpEinzellauf.TabStop = False
        ' 
        ' chkBestaetigungBeiPPStartManuellOhneBestaetigungEinfachlauf
        ' 
        chkBestaetigungBeiPPStartManuellOhneBestaetigungEinfachlauf.AutoSize = True
        chkBestaetigungBeiPPStartManuellOhneBestaetigungEinfachlauf.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        chkBestaetigungBeiPPStartManuellOhneBestaetigungEinfachlauf.ForeColor = Color.White
        chkBestaetigungBeiPPStartManuellOhneBestaetigungEinfachlauf.Location = New Point(24, 108)
        chkBestaetigungBeiPPStartManuellOhneBestaetigungEinfachlauf.Margin = New Padding(21, 3, 3, 3)
        chkBestaetigungBeiPPStartManuellOhneBestaetigungEinfachlauf.Name = "chkBestaetigungBeiPPStartManuellOhneBestaetigungEinfachlauf"
        chkBestaetigungBeiPPStartManuellOhneBestaetigungEinfachlauf.Size = New Size(125, 22)
        chkBestaetigungBeiPPStartManuellOhneBestaetigungEinfachlauf.TabIndex = 31
        chkBestaetigungBeiPPStartManuellOhneBestaetigungEinfachlauf.Text = "geladen manuell"
        chkBestaetigungBeiPPStartManuellOhneBestaetigungEinfachlauf.UseVisualStyleBackColor = True
        ' 
        ' grb_LaufEinzell
        ' 
        grb_LaufEinzell.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        grb_LaufEinzell.Controls.Add(anz_AbgeschlossenMasseCritEinzel)
        grb_LaufEinzell.Controls.Add(lbl_PPMessungAbgeschlossenMasseCritEinzel)
        grb_LaufEinzell.Controls.Add(anz_AbgeschlossenMasseOOTEinzell)
        grb_LaufEinzell.Controls.Add(lbl_PPMessungAbgeschlossenMasseOOTEinzell)
        grb_LaufEinzell.Controls.Add(lbl_PPMessungAbgeschlossenEinzell)
        grb_LaufEinzell.Controls.Add(anz_AbgeschlossenEinzell)
        grb_LaufEinzell.Font = New Font("Open Sans", 11.25F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        grb_LaufEinzell.ForeColor = Color.White
        grb_LaufEinzell.Location = New Point(6, 503)
        grb_LaufEinzell.Name = "grb_LaufEinzell"
        grb_LaufEinzell.Size = New Size(564, 117)
        grb_LaufEinzell.TabIndex = 4
        grb_LaufEinzell.TabStop = False
        grb_LaufEinzell.Text = "Farbe - Einzellauf:"
        ' 
        ' anz_AbgeschlossenMasseCritEinzel
        ' 
        anz_AbgeschlossenMasseCritEinzel.Anchor = AnchorStyles.Top
        anz_AbgeschlossenMasseCritEinzel.Location = New Point(24, 55)
        anz_AbgeschlossenMasseCritEinzel.Margin = New Padding(9, 3, 9, 3)
        anz_AbgeschlossenMasseCritEinzel.Name = "anz_AbgeschlossenMasseCritEinzel"
        anz_AbgeschlossenMasseCritEinzel.Size = New Size(22, 22)
        anz_AbgeschlossenMasseCritEinzel.TabIndex = 16
        anz_AbgeschlossenMasseCritEinzel.TabStop = False
        ' 
        ' lbl_PPMessungAbgeschlossenMasseCritEinzel
        ' 
        lbl_PPMessungAbgeschlossenMasseCritEinzel.Anchor = AnchorStyles.Top
        lbl_PPMessungAbgeschlossenMasseCritEinzel.AutoSize = True
        lbl_PPMessungAbgeschlossenMasseCritEinzel.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        lbl_PPMessungAbgeschlossenMasseCritEinzel.ForeColor = Color.White
        lbl_PPMessungAbgeschlossenMasseCritEinzel.Location = New Point(58, 59)
        lbl_PPMessungAbgeschlossenMasseCritEinzel.Name = "lbl_PPMessungAbgeschlossenMasseCritEinzel"
        lbl_PPMessungAbgeschlossenMasseCritEinzel.Size = New Size(109, 18)
        lbl_PPMessungAbgeschlossenMasseCritEinzel.TabIndex = 15
        lbl_PPMessungAbgeschlossenMasseCritEinzel.Text = "Messung Kritisch"
        lbl_PPMessungAbgeschlossenMasseCritEinzel.TextAlign = ContentAlignment.MiddleLeft
        ' 
        ' anz_AbgeschlossenMasseOOTEinzell
        ' 
        anz_AbgeschlossenMasseOOTEinzell.Anchor = AnchorStyles.Top
        anz_AbgeschlossenMasseOOTEinzell.Location = New Point(24, 83)
        anz_AbgeschlossenMasseOOTEinzell.Margin = New Padding(9, 3, 9, 3)
        anz_AbgeschlossenMasseOOTEinzell.Name = "anz_AbgeschlossenMasseOOTEinzell"
        anz_AbgeschlossenMasseOOTEinzell.Size = New Size(22, 22)
        anz_AbgeschlossenMasseOOTEinzell.TabIndex = 14
        anz_AbgeschlossenMasseOOTEinzell.TabStop = False
        ' 
        ' lbl_PPMessungAbgeschlossenMasseOOTEinzell
        ' 
        lbl_PPMessungAbgeschlossenMasseOOTEinzell.Anchor = AnchorStyles.Top
        lbl_PPMessungAbgeschlossenMasseOOTEinzell.AutoSize = True
        lbl_PPMessungAbgeschlossenMasseOOTEinzell.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        lbl_PPMessungAbgeschlossenMasseOOTEinzell.ForeColor = Color.White
        lbl_PPMessungAbgeschlossenMasseOOTEinzell.Location = New Point(58, 87)
        lbl_PPMessungAbgeschlossenMasseOOTEinzell.Name = "lbl_PPMessungAbgeschlossenMasseOOTEinzell"
        lbl_PPMessungAbgeschlossenMasseOOTEinzell.Size = New Size(89, 18)
        lbl_PPMessungAbgeschlossenMasseOOTEinzell.TabIndex = 13
        lbl_PPMessungAbgeschlossenMasseOOTEinzell.Text = "Messung NIO"
        lbl_PPMessungAbgeschlossenMasseOOTEinzell.TextAlign = ContentAlignment.MiddleLeft
        ' 
        ' lbl_PPMessungAbgeschlossenEinzell
        ' 
        lbl_PPMessungAbgeschlossenEinzell.Anchor = AnchorStyles.Top
        lbl_PPMessungAbgeschlossenEinzell.AutoSize = True
        lbl_PPMessungAbgeschlossenEinzell.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        lbl_PPMessungAbgeschlossenEinzell.ForeColor = Color.White
        lbl_PPMessungAbgeschlossenEinzell.Location = New Point(58, 31)
        lbl_PPMessungAbgeschlossenEinzell.Name = "lbl_PPMessungAbgeschlossenEinzell"
        lbl_PPMessungAbgeschlossenEinzell.Size = New Size(79, 18)
        lbl_PPMessungAbgeschlossenEinzell.TabIndex = 11
        lbl_PPMessungAbgeschlossenEinzell.Text = "Messung IO"
        lbl_PPMessungAbgeschlossenEinzell.TextAlign = ContentAlignment.MiddleLeft
        ' 
        ' anz_AbgeschlossenEinzell
        ' 
        anz_AbgeschlossenEinzell.Anchor = AnchorStyles.Top
        anz_AbgeschlossenEinzell.Location = New Point(24, 27)
        anz_AbgeschlossenEinzell.Margin = New Padding(9, 3, 9, 3)
        anz_AbgeschlossenEinzell.Name = "anz_AbgeschlossenEinzell"
        anz_AbgeschlossenEinzell.Size = New Size(22, 22)
        anz_AbgeschlossenEinzell.TabIndex = 7
        anz_AbgeschlossenEinzell.TabStop = False
        ' 
        ' LblConfirmMeasSingle
        ' 
        LblConfirmMeasSingle.AutoSize = True
        LblConfirmMeasSingle.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        LblConfirmMeasSingle.Location = New Point(6, 56)
        LblConfirmMeasSingle.Margin = New Padding(3)
        LblConfirmMeasSingle.Name = "LblConfirmMeasSingle"
        LblConfirmMeasSingle.Size = New Size(148, 18)
        LblConfirmMeasSingle.TabIndex = 30
        LblConfirmMeasSingle.Text = "Messauftrag bestätigen"
        ' 
        ' chkBestaetigungBeiPPStartMitBCOhneBestaetigungEinfachlauf
        ' 
        chkBestaetigungBeiPPStartMitBCOhneBestaetigungEinfachlauf.AutoSize = True
        chkBestaetigungBeiPPStartMitBCOhneBestaetigungEinfachlauf.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        chkBestaetigungBeiPPStartMitBCOhneBestaetigungEinfachlauf.ForeColor = Color.White
        chkBestaetigungBeiPPStartMitBCOhneBestaetigungEinfachlauf.Location = New Point(24, 80)
        chkBestaetigungBeiPPStartMitBCOhneBestaetigungEinfachlauf.Margin = New Padding(21, 3, 3, 3)
        chkBestaetigungBeiPPStartMitBCOhneBestaetigungEinfachlauf.Name = "chkBestaetigungBeiPPStartMitBCOhneBestaetigungEinfachlauf"
        chkBestaetigungBeiPPStartMitBCOhneBestaetigungEinfachlauf.Size = New Size(200, 22)
        chkBestaetigungBeiPPStartMitBCOhneBestaetigungEinfachlauf.TabIndex = 18
        chkBestaetigungBeiPPStartMitBCOhneBestaetigungEinfachlauf.Text = "geladen mit Barcode Scanner"
        chkBestaetigungBeiPPStartMitBCOhneBestaetigungEinfachlauf.UseVisualStyleBackColor = True
        ' 
        ' lblStartProgrammNameEinfachlauf
        ' 
        lblStartProgrammNameEinfachlauf.AutoSize = True
        lblStartProgrammNameEinfachlauf.BackColor = Color.FromArgb(CByte(19), CByte(46), CByte(53))
        lblStartProgrammNameEinfachlauf.Font = New Font("Open Sans", 9F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        lblStartProgrammNameEinfachlauf.ForeColor = Color.Silver
        lblStartProgrammNameEinfachlauf.Location = New Point(69, 226)
        lblStartProgrammNameEinfachlauf.Margin = New Padding(3)
        lblStartProgrammNameEinfachlauf.Name = "lblStartProgrammNameEinfachlauf"
        lblStartProgrammNameEinfachlauf.Size = New Size(17, 17)
        lblStartProgrammNameEinfachlauf.TabIndex = 25
        lblStartProgrammNameEinfachlauf.Text = "..."
        lblStartProgrammNameEinfachlauf.TextAlign = ContentAlignment.MiddleLeft
        ' 
        ' chkNachEinscannenImmerEinProgrammStartenEinfachlauf
        ' 
        chkNachEinscannenImmerEinProgrammStartenEinfachlauf.AutoSize = True
        chkNachEinscannenImmerEinProgrammStartenEinfachlauf.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        chkNachEinscannenImmerEinProgrammStartenEinfachlauf.ForeColor = Color.White
        chkNachEinscannenImmerEinProgrammStartenEinfachlauf.Location = New Point(9, 192)
        chkNachEinscannenImmerEinProgrammStartenEinfachlauf.Name = "chkNachEinscannenImmerEinProgrammStartenEinfachlauf"
        chkNachEinscannenImmerEinProgrammStartenEinfachlauf.Size = New Size(298, 22)
        chkNachEinscannenImmerEinProgrammStartenEinfachlauf.TabIndex = 24
        chkNachEinscannenImmerEinProgrammStartenEinfachlauf.Text = "NachEinscannenImmerEinProgrammStarten_"
        chkNachEinscannenImmerEinProgrammStartenEinfachlauf.UseVisualStyleBackColor = True
        ' 
        ' chkNachProgrammStartRemotePanelAktivierenEinfachlauf
        ' 
        chkNachProgrammStartRemotePanelAktivierenEinfachlauf.AutoSize = True
        chkNachProgrammStartRemotePanelAktivierenEinfachlauf.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        chkNachProgrammStartRemotePanelAktivierenEinfachlauf.ForeColor = Color.White
        chkNachProgrammStartRemotePanelAktivierenEinfachlauf.Location = New Point(9, 136)
        chkNachProgrammStartRemotePanelAktivierenEinfachlauf.Name = "chkNachProgrammStartRemotePanelAktivierenEinfachlauf"
        chkNachProgrammStartRemotePanelAktivierenEinfachlauf.Size = New Size(356, 22)
        chkNachProgrammStartRemotePanelAktivierenEinfachlauf.TabIndex = 15
        chkNachProgrammStartRemotePanelAktivierenEinfachlauf.Text = "NachProgrammStartRemotePanelAktivierenEinfachlauf"
        chkNachProgrammStartRemotePanelAktivierenEinfachlauf.UseVisualStyleBackColor = True
        ' 
        ' butProgrammSetzenEinfachlauf
        ' 
        butProgrammSetzenEinfachlauf.AutoSize = True
        butProgrammSetzenEinfachlauf.FlatAppearance.BorderColor = Color.FromArgb(CByte(98), CByte(156), CByte(86))
        butProgrammSetzenEinfachlauf.FlatStyle = FlatStyle.Flat
        butProgrammSetzenEinfachlauf.Font = New Font("Open Sans", 9F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        butProgrammSetzenEinfachlauf.ForeColor = Color.White
        butProgrammSetzenEinfachlauf.Location = New Point(21, 220)
        butProgrammSetzenEinfachlauf.Margin = New Padding(21, 3, 3, 3)
        butProgrammSetzenEinfachlauf.Name = "butProgrammSetzenEinfachlauf"
        butProgrammSetzenEinfachlauf.Size = New Size(42, 29)
        butProgrammSetzenEinfachlauf.TabIndex = 26
        butProgrammSetzenEinfachlauf.Text = "..."
        butProgrammSetzenEinfachlauf.UseVisualStyleBackColor = True
        ' 
        ' chkSaveCloseProgramOptionEverytime
        ' 
        chkSaveCloseProgramOptionEverytime.AutoSize = True
        chkSaveCloseProgramOptionEverytime.Checked = True
        chkSaveCloseProgramOptionEverytime.CheckState = CheckState.Checked
        chkSaveCloseProgramOptionEverytime.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        chkSaveCloseProgramOptionEverytime.ForeColor = Color.White
        chkSaveCloseProgramOptionEverytime.Location = New Point(9, 164)
        chkSaveCloseProgramOptionEverytime.Name = "chkSaveCloseProgramOptionEverytime"
        chkSaveCloseProgramOptionEverytime.Size = New Size(259, 22)
        chkSaveCloseProgramOptionEverytime.TabIndex = 23
        chkSaveCloseProgramOptionEverytime.Text = "Close Program Option Save Everytime_"
        chkSaveCloseProgramOptionEverytime.UseVisualStyleBackColor = False
        ' 
        ' tabMehrfachlauf
        ' 
        tabMehrfachlauf.BackColor = Color.FromArgb(CByte(19), CByte(46), CByte(53))
        tabMehrfachlauf.Controls.Add(PanMulti)
        tabMehrfachlauf.Font = New Font("Open Sans", 12F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        tabMehrfachlauf.ForeColor = Color.White
        tabMehrfachlauf.Location = New Point(4, 29)
        tabMehrfachlauf.Name = "tabMehrfachlauf"
        tabMehrfachlauf.Padding = New Padding(3)
        tabMehrfachlauf.Size = New Size(1176, 638)
        tabMehrfachlauf.TabIndex = 2
        tabMehrfachlauf.Text = "Mehrfachlauf"
        ' 
        ' PanMulti
        ' 
        PanMulti.Controls.Add(grpMehrfachlauf)
        PanMulti.Dock = DockStyle.Fill
        PanMulti.Location = New Point(3, 3)
        PanMulti.Name = "PanMulti"
        PanMulti.Padding = New Padding(3)
        PanMulti.Size = New Size(1170, 632)
        PanMulti.TabIndex = 20
        ' 
        ' grpMehrfachlauf
        ' 
        grpMehrfachlauf.Controls.Add(rbtNurEinmal)
        grpMehrfachlauf.Controls.Add(rbtImmer)
        grpMehrfachlauf.Controls.Add(GrpAvailableClosingOptionsMulti)
        grpMehrfachlauf.Controls.Add(LblAttentionMoveWristMulti)
        grpMehrfachlauf.Controls.Add(chkMehrfachlauf)
        grpMehrfachlauf.Controls.Add(ChkMsgMoveWristMulti)
        grpMehrfachlauf.Controls.Add(chkNachProgrammStartRemotePanelAktivierenMehrfachlauf)
        grpMehrfachlauf.Controls.Add(grb_LaufMehrfach)
        grpMehrfachlauf.Controls.Add(grpStartoptionMehrfachlauf)
        grpMehrfachlauf.Controls.Add(chk_BestaetigungBeiPPStartMitBCOhneBestaetigungMehrfachlauf)
        grpMehrfachlauf.Dock = DockStyle.Fill
        grpMehrfachlauf.Location = New Point(3, 3)
        grpMehrfachlauf.Name = "grpMehrfachlauf"
        grpMehrfachlauf.Size = New Size(1164, 626)
        grpMehrfachlauf.TabIndex = 19
        grpMehrfachlauf.TabStop = False
        ' 
        ' rbtNurEinmal
        ' 
        rbtNurEinmal.AutoSize = True
        rbtNurEinmal.CheckedColor = Color.FromArgb(CByte(0), CByte(151), CByte(186))
        rbtNurEinmal.DisabledBackColor = Color.FromArgb(CByte(26), CByte(63), CByte(74))
        rbtNurEinmal.DisabledCheckedBackColor = Color.FromArgb(CByte(14), CByte(105), CByte(127))
        rbtNurEinmal.DisabledForeColor = Color.FromArgb(CByte(100), CByte(119), CByte(123))
        rbtNurEinmal.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        rbtNurEinmal.Location = New Point(24, 80)
        rbtNurEinmal.Margin = New Padding(21, 1, 3, 3)
        rbtNurEinmal.MinimumSize = New Size(0, 21)
        rbtNurEinmal.Name = "rbtNurEinmal"
        rbtNurEinmal.Padding = New Padding(10, 0, 0, 0)
        rbtNurEinmal.Size = New Size(100, 22)
        rbtNurEinmal.TabIndex = 48
        rbtNurEinmal.Text = "nur einmal"
        rbtNurEinmal.UnCheckedColor = Color.FromArgb(CByte(32), CByte(81), CByte(95))
        rbtNurEinmal.UseVisualStyleBackColor = True
        ' 
        ' rbtImmer
        ' 
        rbtImmer.AutoSize = True
        rbtImmer.Checked = True
        rbtImmer.CheckedColor = Color.FromArgb(CByte(0), CByte(151), CByte(186))
        rbtImmer.DisabledBackColor = Color.FromArgb(CByte(26), CByte(63), CByte(74))
        rbtImmer.DisabledCheckedBackColor = Color.FromArgb(CByte(14), CByte(105), CByte(127))
        rbtImmer.DisabledForeColor = Color.FromArgb(CByte(100), CByte(119), CByte(123))
        rbtImmer.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        rbtImmer.Location = New Point(24, 54)
        rbtImmer.Margin = New Padding(21, 1, 3, 3)
        rbtImmer.MinimumSize = New Size(0, 21)
        rbtImmer.Name = "rbtImmer"
        rbtImmer.Padding = New Padding(10, 0, 0, 0)
        rbtImmer.Size = New Size(76, 22)
        rbtImmer.TabIndex = 48
        rbtImmer.TabStop = True
        rbtImmer.Text = "Immer"
        rbtImmer.UnCheckedColor = Color.FromArgb(CByte(32), CByte(81), CByte(95))
        rbtImmer.UseVisualStyleBackColor = True
        ' 
        ' GrpAvailableClosingOptionsMulti
        ' 
        GrpAvailableClosingOptionsMulti.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        GrpAvailableClosingOptionsMulti.Controls.Add(ChkAbortMulti)
        GrpAvailableClosingOptionsMulti.Controls.Add(ChkNextMrMulti)
        GrpAvailableClosingOptionsMulti.Controls.Add(ChkRestartMulti)
        GrpAvailableClosingOptionsMulti.Font = New Font("Open Sans", 11.25F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        GrpAvailableClosingOptionsMulti.ForeColor = Color.White
        GrpAvailableClosingOptionsMulti.Location = New Point(576, 164)
        GrpAvailableClosingOptionsMulti.Name = "GrpAvailableClosingOptionsMulti"
        GrpAvailableClosingOptionsMulti.Size = New Size(582, 117)
        GrpAvailableClosingOptionsMulti.TabIndex = 37
        GrpAvailableClosingOptionsMulti.TabStop = False
        GrpAvailableClosingOptionsMulti.Text = "Verfügbare Schließvarianten bei Abbruch der Messung"
        ' 
        ' ChkAbortMulti
        ' 
        ChkAbortMulti.AutoSize = True
        ChkAbortMulti.Checked = True
        ChkAbortMulti.CheckState = CheckState.Checked
        ChkAbortMulti.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        ChkAbortMulti.ForeColor = Color.White
        ChkAbortMulti.Location = New Point(12, 83)
        ChkAbortMulti.Margin = New Padding(12, 3, 3, 3)
        ChkAbortMulti.Name = "ChkAbortMulti"
        ChkAbortMulti.Size = New Size(149, 22)
        ChkAbortMulti.TabIndex = 31
        ChkAbortMulti.Text = "Messung Abbrechen"
        ChkAbortMulti.UseVisualStyleBackColor = True
        ' 
        ' ChkNextMrMulti
        ' 
        ChkNextMrMulti.AutoSize = True
        ChkNextMrMulti.Checked = True
        ChkNextMrMulti.CheckState = CheckState.Checked
        ChkNextMrMulti.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        ChkNextMrMulti.ForeColor = Color.White
        ChkNextMrMulti.Location = New Point(12, 55)
        ChkNextMrMulti.Margin = New Padding(12, 3, 3, 3)
        ChkNextMrMulti.Name = "ChkNextMrMulti"
        ChkNextMrMulti.Size = New Size(269, 22)
        ChkNextMrMulti.TabIndex = 31
        ChkNextMrMulti.Text = "Mit dem nächsten Programm vortfahren"
        ChkNextMrMulti.UseVisualStyleBackColor = True
        ' 
        ' ChkRestartMulti
        ' 
        ChkRestartMulti.AutoSize = True
        ChkRestartMulti.Checked = True
        ChkRestartMulti.CheckState = CheckState.Checked
        ChkRestartMulti.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        ChkRestartMulti.ForeColor = Color.White
        ChkRestartMulti.Location = New Point(12, 27)
        ChkRestartMulti.Margin = New Padding(12, 3, 3, 3)
        ChkRestartMulti.Name = "ChkRestartMulti"
        ChkRestartMulti.Size = New Size(185, 22)
        ChkRestartMulti.TabIndex = 31
        ChkRestartMulti.Text = "Programmlauf neu starten"
        ChkRestartMulti.UseVisualStyleBackColor = True
        ' 
        ' LblAttentionMoveWristMulti
        ' 
        LblAttentionMoveWristMulti.AutoSize = True
        LblAttentionMoveWristMulti.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        LblAttentionMoveWristMulti.ForeColor = Color.Yellow
        LblAttentionMoveWristMulti.Location = New Point(329, 166)
        LblAttentionMoveWristMulti.Margin = New Padding(3)
        LblAttentionMoveWristMulti.Name = "LblAttentionMoveWristMulti"
        LblAttentionMoveWristMulti.Size = New Size(158, 18)
        LblAttentionMoveWristMulti.TabIndex = 36
        LblAttentionMoveWristMulti.Text = "Achtung! Kollisionsgefahr"
        ' 
        ' ChkMsgMoveWristMulti
        ' 
        ChkMsgMoveWristMulti.AutoSize = True
        ChkMsgMoveWristMulti.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        ChkMsgMoveWristMulti.ForeColor = Color.White
        ChkMsgMoveWristMulti.Location = New Point(9, 164)
        ChkMsgMoveWristMulti.Name = "ChkMsgMoveWristMulti"
        ChkMsgMoveWristMulti.Size = New Size(320, 22)
        ChkMsgMoveWristMulti.TabIndex = 35
        ChkMsgMoveWristMulti.Text = "PC-DMIS Meldung ""Taster drehen"" nicht anzeigen"
        ChkMsgMoveWristMulti.UseVisualStyleBackColor = True
        ' 
        ' chkNachProgrammStartRemotePanelAktivierenMehrfachlauf
        ' 
        chkNachProgrammStartRemotePanelAktivierenMehrfachlauf.AutoSize = True
        chkNachProgrammStartRemotePanelAktivierenMehrfachlauf.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        chkNachProgrammStartRemotePanelAktivierenMehrfachlauf.ForeColor = Color.White
        chkNachProgrammStartRemotePanelAktivierenMehrfachlauf.Location = New Point(9, 136)
        chkNachProgrammStartRemotePanelAktivierenMehrfachlauf.Name = "chkNachProgrammStartRemotePanelAktivierenMehrfachlauf"
        chkNachProgrammStartRemotePanelAktivierenMehrfachlauf.Size = New Size(370, 22)
        chkNachProgrammStartRemotePanelAktivierenMehrfachlauf.TabIndex = 19
        chkNachProgrammStartRemotePanelAktivierenMehrfachlauf.Text = "NachProgrammStartRemotePanelAktivierenMehrfachlauf"
        chkNachProgrammStartRemotePanelAktivierenMehrfachlauf.UseVisualStyleBackColor = True
        ' 
        ' grpStartoptionMehrfachlauf
        ' 
        grpStartoptionMehrfachlauf.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        grpStartoptionMehrfachlauf.Controls.Add(rbtEinstellungenMehrfachlauf)
        grpStartoptionMehrfachlauf.Controls.Add(rbtListeMehrfachlauf)
        grpStartoptionMehrfachlauf.Controls.Add(Chk_OriginAfterAbortMulti)
        grpStartoptionMehrfachlauf.Font = New Font("Open Sans", 11.25F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        grpStartoptionMehrfachlauf.ForeColor = Color.White
        grpStartoptionMehrfachlauf.Location = New Point(576, 28)
        grpStartoptionMehrfachlauf.Name = "grpStartoptionMehrfachlauf"
        grpStartoptionMehrfachlauf.Size = New Size(582, 115)
        grpStartoptionMehrfachlauf.TabIndex = 18
        grpStartoptionMehrfachlauf.TabStop = False
        grpStartoptionMehrfachlauf.Text = "StartoptionMehrfachlauf"
        ' 
        ' rbtEinstellungenMehrfachlauf
        ' 
        rbtEinstellungenMehrfachlauf.AutoSize = True
        rbtEinstellungenMehrfachlauf.CheckedColor = Color.FromArgb(CByte(0), CByte(151), CByte(186))
        rbtEinstellungenMehrfachlauf.DisabledBackColor = Color.FromArgb(CByte(26), CByte(63), CByte(74))
        rbtEinstellungenMehrfachlauf.DisabledCheckedBackColor = Color.FromArgb(CByte(14), CByte(105), CByte(127))
        rbtEinstellungenMehrfachlauf.DisabledForeColor = Color.FromArgb(CByte(100), CByte(119), CByte(123))
        rbtEinstellungenMehrfachlauf.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        rbtEinstellungenMehrfachlauf.Location = New Point(12, 52)
        rbtEinstellungenMehrfachlauf.Margin = New Padding(9, 1, 3, 3)
        rbtEinstellungenMehrfachlauf.MinimumSize = New Size(0, 21)
        rbtEinstellungenMehrfachlauf.Name = "rbtEinstellungenMehrfachlauf"
        rbtEinstellungenMehrfachlauf.Padding = New Padding(10, 0, 0, 0)
        rbtEinstellungenMehrfachlauf.Size = New Size(198, 22)
        rbtEinstellungenMehrfachlauf.TabIndex = 48
        rbtEinstellungenMehrfachlauf.Text = "Einstellungen Mehrfachlauf"
        rbtEinstellungenMehrfachlauf.UnCheckedColor = Color.FromArgb(CByte(32), CByte(81), CByte(95))
        rbtEinstellungenMehrfachlauf.UseVisualStyleBackColor = True
        ' 
        ' rbtListeMehrfachlauf
        ' 
        rbtListeMehrfachlauf.AutoSize = True
        rbtListeMehrfachlauf.Checked = True
        rbtListeMehrfachlauf.CheckedColor = Color.FromArgb(CByte(0), CByte(151), CByte(186))
        rbtListeMehrfachlauf.DisabledBackColor = Color.FromArgb(CByte(26), CByte(63), CByte(74))
        rbtListeMehrfachlauf.DisabledCheckedBackColor = Color.FromArgb(CByte(14), CByte(105), CByte(127))
        rbtListeMehrfachlauf.DisabledForeColor = Color.FromArgb(CByte(100), CByte(119), CByte(123))
        rbtListeMehrfachlauf.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        rbtListeMehrfachlauf.Location = New Point(12, 26)
        rbtListeMehrfachlauf.Margin = New Padding(9, 1, 3, 3)
        rbtListeMehrfachlauf.MinimumSize = New Size(0, 21)
        rbtListeMehrfachlauf.Name = "rbtListeMehrfachlauf"
        rbtListeMehrfachlauf.Padding = New Padding(10, 0, 0, 0)
        rbtListeMehrfachlauf.Size = New Size(146, 22)
        rbtListeMehrfachlauf.TabIndex = 48
        rbtListeMehrfachlauf.TabStop = True
        rbtListeMehrfachlauf.Text = "Liste Mehrfachlauf"
        rbtListeMehrfachlauf.UnCheckedColor = Color.FromArgb(CByte(32), CByte(81), CByte(95))
        rbtListeMehrfachlauf.UseVisualStyleBackColor = True
        ' 
        ' Chk_OriginAfterAbortMulti
        ' 
        Chk_OriginAfterAbortMulti.AutoSize = True
        Chk_OriginAfterAbortMulti.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Chk_OriginAfterAbortMulti.ForeColor = Color.White
        Chk_OriginAfterAbortMulti.Location = New Point(12, 80)
        Chk_OriginAfterAbortMulti.Margin = New Padding(12, 3, 3, 3)
        Chk_OriginAfterAbortMulti.Name = "Chk_OriginAfterAbortMulti"
        Chk_OriginAfterAbortMulti.Size = New Size(380, 22)
        Chk_OriginAfterAbortMulti.TabIndex = 28
        Chk_OriginAfterAbortMulti.Text = "Nach Abbruch der Messung zur Ursprungsansicht wechseln"
        Chk_OriginAfterAbortMulti.UseVisualStyleBackColor = True
        ' 
        ' tabPalettenlauf
        ' 
        tabPalettenlauf.BackColor = Color.FromArgb(CByte(19), CByte(46), CByte(53))
        tabPalettenlauf.Controls.Add(PanPallet)
        tabPalettenlauf.Font = New Font("Open Sans", 12F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        tabPalettenlauf.Location = New Point(4, 29)
        tabPalettenlauf.Name = "tabPalettenlauf"
        tabPalettenlauf.Padding = New Padding(3)
        tabPalettenlauf.Size = New Size(1176, 638)
        tabPalettenlauf.TabIndex = 3
        tabPalettenlauf.Text = "Palettenlauf"
        ' 
        ' PanPallet
        ' 
        PanPallet.Controls.Add(grpPalettenlauf)
        PanPallet.Dock = DockStyle.Fill
        PanPallet.Location = New Point(3, 3)
        PanPallet.Name = "PanPallet"
        PanPallet.Padding = New Padding(3)
        PanPallet.Size = New Size(1170, 632)
        PanPallet.TabIndex = 30
        ' 
        ' grpPalettenlauf
        ' 
        grpPalettenlauf.BackColor = Color.FromArgb(CByte(19), CByte(46), CByte(53))
        grpPalettenlauf.Controls.Add(ChShowImageAfterLoadRoutine)
        grpPalettenlauf.Controls.Add(chkPalettenlauf)
        grpPalettenlauf.Controls.Add(GrpStartOffset)
        grpPalettenlauf.Controls.Add(ChkLoadDefaultValPallet)
        grpPalettenlauf.Controls.Add(LblAttentionMoveWristPallet)
        grpPalettenlauf.Controls.Add(GrpAvailableClosingOptionsPallet)
        grpPalettenlauf.Controls.Add(ChkMsgMoveWristPallet)
        grpPalettenlauf.Controls.Add(chk_BestaetigungBeiPPStartManuellOhneBestaetigungPalettenlauf)
        grpPalettenlauf.Controls.Add(LblConfirmMeasPallet)
        grpPalettenlauf.Controls.Add(butProgrammSetzenPalettenlauf)
        grpPalettenlauf.Controls.Add(lblStartProgrammNamePalettenlauf)
        grpPalettenlauf.Controls.Add(ChbEnableMultiPallet)
        grpPalettenlauf.Controls.Add(chkNachEinscannenImmerEinProgrammStartenPalettenlauf)
        grpPalettenlauf.Controls.Add(chkNachProgrammStartRemotePanelAktivierenPalettenlauf)
        grpPalettenlauf.Controls.Add(chkNachLadenVomProgrammZuVorrichtungWechseln)
        grpPalettenlauf.Controls.Add(grpStartoptionPalettenlauf)
        grpPalettenlauf.Controls.Add(Chk_ShowClampingNumber)
        grpPalettenlauf.Controls.Add(chk_ParameterEingabemoeglichkeitBeiPalettenlaufSperren)
        grpPalettenlauf.Controls.Add(chk_BestaetigungBeiPPStartMitBCOhneBestaetigungPalettenlauf)
        grpPalettenlauf.Dock = DockStyle.Fill
        grpPalettenlauf.ForeColor = Color.White
        grpPalettenlauf.Location = New Point(3, 3)
        grpPalettenlauf.Margin = New Padding(6)
        grpPalettenlauf.Name = "grpPalettenlauf"
        grpPalettenlauf.Size = New Size(1164, 626)
        grpPalettenlauf.TabIndex = 29
        grpPalettenlauf.TabStop = False
        ' 
        ' ChShowImageAfterLoadRoutine
        ' 
        ChShowImageAfterLoadRoutine.AutoSize = True
        ChShowImageAfterLoadRoutine.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        ChShowImageAfterLoadRoutine.ForeColor = Color.White
        ChShowImageAfterLoadRoutine.Location = New Point(44, 164)
        ChShowImageAfterLoadRoutine.Name = "ChShowImageAfterLoadRoutine"
        ChShowImageAfterLoadRoutine.Size = New Size(285, 22)
        ChShowImageAfterLoadRoutine.TabIndex = 38
        ChShowImageAfterLoadRoutine.Text = "Nach Programm Laden sofort Bild anzeigen"
        ChShowImageAfterLoadRoutine.UseVisualStyleBackColor = True
        ' 
        ' chkPalettenlauf
        ' 
        chkPalettenlauf.AutoSize = True
        chkPalettenlauf.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        chkPalettenlauf.ForeColor = Color.White
        chkPalettenlauf.Location = New Point(9, 28)
        chkPalettenlauf.Name = "chkPalettenlauf"
        chkPalettenlauf.Size = New Size(99, 22)
        chkPalettenlauf.TabIndex = 37
        chkPalettenlauf.Text = "Palettenlauf"
        chkPalettenlauf.UseVisualStyleBackColor = True
        ' 
        ' GrpStartOffset
        ' 
        GrpStartOffset.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        GrpStartOffset.Controls.Add(DgvStartOffsets)
        GrpStartOffset.Controls.Add(ChkPresetDefinedStartOffset)
        GrpStartOffset.Controls.Add(ChkUseDefinedStartOffset)
        GrpStartOffset.Font = New Font("Open Sans", 11.25F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        GrpStartOffset.ForeColor = Color.White
        GrpStartOffset.Location = New Point(576, 287)
        GrpStartOffset.Name = "GrpStartOffset"
        GrpStartOffset.Size = New Size(582, 333)
        GrpStartOffset.TabIndex = 36
        GrpStartOffset.TabStop = False
        GrpStartOffset.Text = "Start offset"
        ' 
        ' DgvStartOffsets
        ' 
        DgvStartOffsets.AllowUserToResizeRows = False
        DgvStartOffsets.BackgroundColor = Color.FromArgb(CByte(19), CByte(46), CByte(53))
        DgvStartOffsets.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DgvStartOffsets.Location = New Point(6, 83)
        DgvStartOffsets.Name = "DgvStartOffsets"
        DgvStartOffsets.Size = New Size(570, 244)
        DgvStartOffsets.TabIndex = 0
        ' 
        ' ChkPresetDefinedStartOffset
        ' 
        ChkPresetDefinedStartOffset.AutoSize = True
        ChkPresetDefinedStartOffset.Checked = True
        ChkPresetDefinedStartOffset.CheckState = CheckState.Checked
        ChkPresetDefinedStartOffset.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        ChkPresetDefinedStartOffset.ForeColor = Color.White
        ChkPresetDefinedStartOffset.Location = New Point(30, 55)
        ChkPresetDefinedStartOffset.Margin = New Padding(27, 3, 3, 3)
        ChkPresetDefinedStartOffset.Name = "ChkPresetDefinedStartOffset"
        ChkPresetDefinedStartOffset.Size = New Size(241, 22)
        ChkPresetDefinedStartOffset.TabIndex = 31
        ChkPresetDefinedStartOffset.Text = "Automatically preselect start offsets"
        ChkPresetDefinedStartOffset.UseVisualStyleBackColor = True
        ' 
        ' ChkUseDefinedStartOffset
        ' 
        ChkUseDefinedStartOffset.AutoSize = True
        ChkUseDefinedStartOffset.Checked = True
        ChkUseDefinedStartOffset.CheckState = CheckState.Checked
        ChkUseDefinedStartOffset.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        ChkUseDefinedStartOffset.ForeColor = Color.White
        ChkUseDefinedStartOffset.Location = New Point(12, 27)
        ChkUseDefinedStartOffset.Margin = New Padding(12, 3, 3, 3)
        ChkUseDefinedStartOffset.Name = "ChkUseDefinedStartOffset"
        ChkUseDefinedStartOffset.Size = New Size(173, 22)
        ChkUseDefinedStartOffset.TabIndex = 31
        ChkUseDefinedStartOffset.Text = "Use defined start offsets"
        ChkUseDefinedStartOffset.UseVisualStyleBackColor = True
        ' 
        ' ChkLoadDefaultValPallet
        ' 
        ChkLoadDefaultValPallet.AutoSize = True
        ChkLoadDefaultValPallet.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        ChkLoadDefaultValPallet.ForeColor = Color.White
        ChkLoadDefaultValPallet.Location = New Point(24, 56)
        ChkLoadDefaultValPallet.Margin = New Padding(21, 3, 3, 3)
        ChkLoadDefaultValPallet.Name = "ChkLoadDefaultValPallet"
        ChkLoadDefaultValPallet.Size = New Size(143, 22)
        ChkLoadDefaultValPallet.TabIndex = 35
        ChkLoadDefaultValPallet.Text = "Load default values"
        ChkLoadDefaultValPallet.UseVisualStyleBackColor = True
        ' 
        ' LblAttentionMoveWristPallet
        ' 
        LblAttentionMoveWristPallet.AutoSize = True
        LblAttentionMoveWristPallet.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        LblAttentionMoveWristPallet.ForeColor = Color.Yellow
        LblAttentionMoveWristPallet.Location = New Point(332, 369)
        LblAttentionMoveWristPallet.Margin = New Padding(3)
        LblAttentionMoveWristPallet.Name = "LblAttentionMoveWristPallet"
        LblAttentionMoveWristPallet.Size = New Size(158, 18)
        LblAttentionMoveWristPallet.TabIndex = 34
        LblAttentionMoveWristPallet.Text = "Achtung! Kollisionsgefahr"
        ' 
        ' GrpAvailableClosingOptionsPallet
        ' 
        GrpAvailableClosingOptionsPallet.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        GrpAvailableClosingOptionsPallet.Controls.Add(ChkAbortPallet)
        GrpAvailableClosingOptionsPallet.Controls.Add(ChkNextMrPallet)
        GrpAvailableClosingOptionsPallet.Controls.Add(ChkRestartPallet)
        GrpAvailableClosingOptionsPallet.Font = New Font("Open Sans", 11.25F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        GrpAvailableClosingOptionsPallet.ForeColor = Color.White
        GrpAvailableClosingOptionsPallet.Location = New Point(576, 164)
        GrpAvailableClosingOptionsPallet.Name = "GrpAvailableClosingOptionsPallet"
        GrpAvailableClosingOptionsPallet.Size = New Size(582, 117)
        GrpAvailableClosingOptionsPallet.TabIndex = 33
        GrpAvailableClosingOptionsPallet.TabStop = False
        GrpAvailableClosingOptionsPallet.Text = "Verfügbare Schließvarianten bei Abbruch der Messung"
        ' 
        ' ChkAbortPallet
        ' 
        ChkAbortPallet.AutoSize = True
        ChkAbortPallet.Checked = True
        ChkAbortPallet.CheckState = CheckState.Checked
        ChkAbortPallet.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        ChkAbortPallet.ForeColor = Color.White
        ChkAbortPallet.Location = New Point(12, 83)
        ChkAbortPallet.Margin = New Padding(12, 3, 3, 3)
        ChkAbortPallet.Name = "ChkAbortPallet"
        ChkAbortPallet.Size = New Size(149, 22)
        ChkAbortPallet.TabIndex = 31
        ChkAbortPallet.Text = "Messung Abbrechen"
        ChkAbortPallet.UseVisualStyleBackColor = True
        ' 
        ' ChkNextMrPallet
        ' 
        ChkNextMrPallet.AutoSize = True
        ChkNextMrPallet.Checked = True
        ChkNextMrPallet.CheckState = CheckState.Checked
        ChkNextMrPallet.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        ChkNextMrPallet.ForeColor = Color.White
        ChkNextMrPallet.Location = New Point(12, 55)
        ChkNextMrPallet.Margin = New Padding(12, 3, 3, 3)
        ChkNextMrPallet.Name = "ChkNextMrPallet"
        ChkNextMrPallet.Size = New Size(269, 22)
        ChkNextMrPallet.TabIndex = 31
        ChkNextMrPallet.Text = "Mit dem nächsten Programm vortfahren"
        ChkNextMrPallet.UseVisualStyleBackColor = True
        ' 
        ' ChkRestartPallet
        ' 
        ChkRestartPallet.AutoSize = True
        ChkRestartPallet.Checked = True
        ChkRestartPallet.CheckState = CheckState.Checked
        ChkRestartPallet.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        ChkRestartPallet.ForeColor = Color.White
        ChkRestartPallet.Location = New Point(12, 27)
        ChkRestartPallet.Margin = New Padding(12, 3, 3, 3)
        ChkRestartPallet.Name = "ChkRestartPallet"
        ChkRestartPallet.Size = New Size(185, 22)
        ChkRestartPallet.TabIndex = 31
        ChkRestartPallet.Text = "Programmlauf neu starten"
        ChkRestartPallet.UseVisualStyleBackColor = True
        ' 
        ' ChkMsgMoveWristPallet
        ' 
        ChkMsgMoveWristPallet.AutoSize = True
        ChkMsgMoveWristPallet.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        ChkMsgMoveWristPallet.ForeColor = Color.White
        ChkMsgMoveWristPallet.Location = New Point(9, 367)
        ChkMsgMoveWristPallet.Name = "ChkMsgMoveWristPallet"
        ChkMsgMoveWristPallet.Size = New Size(320, 22)
        ChkMsgMoveWristPallet.TabIndex = 32
        ChkMsgMoveWristPallet.Text = "PC-DMIS Meldung ""Taster drehen"" nicht anzeigen"
        ChkMsgMoveWristPallet.UseVisualStyleBackColor = True
        ' 
        ' chk_BestaetigungBeiPPStartManuellOhneBestaetigungPalettenlauf
        ' 
        chk_BestaetigungBeiPPStartManuellOhneBestaetigungPalettenlauf.AutoSize = True
        chk_BestaetigungBeiPPStartManuellOhneBestaetigungPalettenlauf.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        chk_BestaetigungBeiPPStartManuellOhneBestaetigungPalettenlauf.ForeColor = Color.White
        chk_BestaetigungBeiPPStartManuellOhneBestaetigungPalettenlauf.Location = New Point(24, 136)
        chk_BestaetigungBeiPPStartManuellOhneBestaetigungPalettenlauf.Margin = New Padding(21, 3, 3, 3)
        chk_BestaetigungBeiPPStartManuellOhneBestaetigungPalettenlauf.Name = "chk_BestaetigungBeiPPStartManuellOhneBestaetigungPalettenlauf"
        chk_BestaetigungBeiPPStartManuellOhneBestaetigungPalettenlauf.Size = New Size(125, 22)
        chk_BestaetigungBeiPPStartManuellOhneBestaetigungPalettenlauf.TabIndex = 30
        chk_BestaetigungBeiPPStartManuellOhneBestaetigungPalettenlauf.Text = "geladen manuell"
        chk_BestaetigungBeiPPStartManuellOhneBestaetigungPalettenlauf.UseVisualStyleBackColor = True
        ' 
        ' LblConfirmMeasPallet
        ' 
        LblConfirmMeasPallet.AutoSize = True
        LblConfirmMeasPallet.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        LblConfirmMeasPallet.Location = New Point(6, 84)
        LblConfirmMeasPallet.Margin = New Padding(3)
        LblConfirmMeasPallet.Name = "LblConfirmMeasPallet"
        LblConfirmMeasPallet.Size = New Size(148, 18)
        LblConfirmMeasPallet.TabIndex = 29
        LblConfirmMeasPallet.Text = "Messauftrag bestätigen"
        ' 
        ' butProgrammSetzenPalettenlauf
        ' 
        butProgrammSetzenPalettenlauf.AutoSize = True
        butProgrammSetzenPalettenlauf.FlatAppearance.BorderColor = Color.FromArgb(CByte(98), CByte(156), CByte(86))
        butProgrammSetzenPalettenlauf.FlatStyle = FlatStyle.Flat
        butProgrammSetzenPalettenlauf.Font = New Font("Open Sans", 9F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        butProgrammSetzenPalettenlauf.ForeColor = Color.White
        butProgrammSetzenPalettenlauf.Location = New Point(24, 332)
        butProgrammSetzenPalettenlauf.Margin = New Padding(21, 3, 3, 3)
        butProgrammSetzenPalettenlauf.Name = "butProgrammSetzenPalettenlauf"
        butProgrammSetzenPalettenlauf.Size = New Size(42, 29)
        butProgrammSetzenPalettenlauf.TabIndex = 10
        butProgrammSetzenPalettenlauf.Text = "..."
        butProgrammSetzenPalettenlauf.UseVisualStyleBackColor = True
        ' 
        ' lblStartProgrammNamePalettenlauf
        ' 
        lblStartProgrammNamePalettenlauf.AutoSize = True
        lblStartProgrammNamePalettenlauf.BackColor = Color.FromArgb(CByte(19), CByte(46), CByte(53))
        lblStartProgrammNamePalettenlauf.Font = New Font("Open Sans", 9F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        lblStartProgrammNamePalettenlauf.ForeColor = Color.Silver
        lblStartProgrammNamePalettenlauf.Location = New Point(72, 338)
        lblStartProgrammNamePalettenlauf.Margin = New Padding(3)
        lblStartProgrammNamePalettenlauf.Name = "lblStartProgrammNamePalettenlauf"
        lblStartProgrammNamePalettenlauf.Size = New Size(17, 17)
        lblStartProgrammNamePalettenlauf.TabIndex = 11
        lblStartProgrammNamePalettenlauf.Text = "..."
        lblStartProgrammNamePalettenlauf.TextAlign = ContentAlignment.MiddleLeft
        ' 
        ' ChbEnableMultiPallet
        ' 
        ChbEnableMultiPallet.AutoSize = True
        ChbEnableMultiPallet.Checked = True
        ChbEnableMultiPallet.CheckState = CheckState.Checked
        ChbEnableMultiPallet.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        ChbEnableMultiPallet.ForeColor = Color.White
        ChbEnableMultiPallet.Location = New Point(9, 395)
        ChbEnableMultiPallet.Name = "ChbEnableMultiPallet"
        ChbEnableMultiPallet.Size = New Size(198, 22)
        ChbEnableMultiPallet.TabIndex = 9
        ChbEnableMultiPallet.Text = "Enable multiple pallet option"
        ChbEnableMultiPallet.UseVisualStyleBackColor = True
        ' 
        ' chkNachEinscannenImmerEinProgrammStartenPalettenlauf
        ' 
        chkNachEinscannenImmerEinProgrammStartenPalettenlauf.AutoSize = True
        chkNachEinscannenImmerEinProgrammStartenPalettenlauf.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        chkNachEinscannenImmerEinProgrammStartenPalettenlauf.ForeColor = Color.White
        chkNachEinscannenImmerEinProgrammStartenPalettenlauf.Location = New Point(9, 304)
        chkNachEinscannenImmerEinProgrammStartenPalettenlauf.Name = "chkNachEinscannenImmerEinProgrammStartenPalettenlauf"
        chkNachEinscannenImmerEinProgrammStartenPalettenlauf.Size = New Size(298, 22)
        chkNachEinscannenImmerEinProgrammStartenPalettenlauf.TabIndex = 9
        chkNachEinscannenImmerEinProgrammStartenPalettenlauf.Text = "NachEinscannenImmerEinProgrammStarten_"
        chkNachEinscannenImmerEinProgrammStartenPalettenlauf.UseVisualStyleBackColor = True
        ' 
        ' chkNachProgrammStartRemotePanelAktivierenPalettenlauf
        ' 
        chkNachProgrammStartRemotePanelAktivierenPalettenlauf.AutoSize = True
        chkNachProgrammStartRemotePanelAktivierenPalettenlauf.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        chkNachProgrammStartRemotePanelAktivierenPalettenlauf.ForeColor = Color.White
        chkNachProgrammStartRemotePanelAktivierenPalettenlauf.Location = New Point(9, 192)
        chkNachProgrammStartRemotePanelAktivierenPalettenlauf.Name = "chkNachProgrammStartRemotePanelAktivierenPalettenlauf"
        chkNachProgrammStartRemotePanelAktivierenPalettenlauf.Size = New Size(363, 22)
        chkNachProgrammStartRemotePanelAktivierenPalettenlauf.TabIndex = 4
        chkNachProgrammStartRemotePanelAktivierenPalettenlauf.Text = "NachProgrammStartRemotePanelAktivierenPalettenlauf"
        chkNachProgrammStartRemotePanelAktivierenPalettenlauf.UseVisualStyleBackColor = True
        ' 
        ' chkNachLadenVomProgrammZuVorrichtungWechseln
        ' 
        chkNachLadenVomProgrammZuVorrichtungWechseln.AutoSize = True
        chkNachLadenVomProgrammZuVorrichtungWechseln.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        chkNachLadenVomProgrammZuVorrichtungWechseln.ForeColor = Color.White
        chkNachLadenVomProgrammZuVorrichtungWechseln.Location = New Point(9, 219)
        chkNachLadenVomProgrammZuVorrichtungWechseln.Name = "chkNachLadenVomProgrammZuVorrichtungWechseln"
        chkNachLadenVomProgrammZuVorrichtungWechseln.Size = New Size(314, 22)
        chkNachLadenVomProgrammZuVorrichtungWechseln.TabIndex = 5
        chkNachLadenVomProgrammZuVorrichtungWechseln.Text = "Nach Programm Laden zu Vorrichtung wechseln"
        chkNachLadenVomProgrammZuVorrichtungWechseln.UseVisualStyleBackColor = True
        ' 
        ' grpStartoptionPalettenlauf
        ' 
        grpStartoptionPalettenlauf.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        grpStartoptionPalettenlauf.Controls.Add(rbtEinstellungenPalettenlauf)
        grpStartoptionPalettenlauf.Controls.Add(rbtListePalettenlauf)
        grpStartoptionPalettenlauf.Controls.Add(Chk_OriginAfterAbortPallet)
        grpStartoptionPalettenlauf.Font = New Font("Open Sans", 11.25F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        grpStartoptionPalettenlauf.ForeColor = Color.White
        grpStartoptionPalettenlauf.Location = New Point(576, 28)
        grpStartoptionPalettenlauf.Name = "grpStartoptionPalettenlauf"
        grpStartoptionPalettenlauf.Size = New Size(582, 115)
        grpStartoptionPalettenlauf.TabIndex = 28
        grpStartoptionPalettenlauf.TabStop = False
        grpStartoptionPalettenlauf.Text = "StartoptionPalettenlauf"
        ' 
        ' rbtEinstellungenPalettenlauf
        ' 
        rbtEinstellungenPalettenlauf.AutoSize = True
        rbtEinstellungenPalettenlauf.CheckedColor = Color.FromArgb(CByte(0), CByte(151), CByte(186))
        rbtEinstellungenPalettenlauf.DisabledBackColor = Color.FromArgb(CByte(26), CByte(63), CByte(74))
        rbtEinstellungenPalettenlauf.DisabledCheckedBackColor = Color.FromArgb(CByte(14), CByte(105), CByte(127))
        rbtEinstellungenPalettenlauf.DisabledForeColor = Color.FromArgb(CByte(100), CByte(119), CByte(123))
        rbtEinstellungenPalettenlauf.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        rbtEinstellungenPalettenlauf.Location = New Point(12, 52)
        rbtEinstellungenPalettenlauf.Margin = New Padding(9, 1, 3, 3)
        rbtEinstellungenPalettenlauf.MinimumSize = New Size(0, 21)
        rbtEinstellungenPalettenlauf.Name = "rbtEinstellungenPalettenlauf"
        rbtEinstellungenPalettenlauf.Padding = New Padding(10, 0, 0, 0)
        rbtEinstellungenPalettenlauf.Size = New Size(191, 22)
        rbtEinstellungenPalettenlauf.TabIndex = 49
        rbtEinstellungenPalettenlauf.Text = "Einstellungen Palettenlauf"
        rbtEinstellungenPalettenlauf.UnCheckedColor = Color.FromArgb(CByte(32), CByte(81), CByte(95))
        rbtEinstellungenPalettenlauf.UseVisualStyleBackColor = True
        ' 
        ' rbtListePalettenlauf
        ' 
        rbtListePalettenlauf.AutoSize = True
        rbtListePalettenlauf.Checked = True
        rbtListePalettenlauf.CheckedColor = Color.FromArgb(CByte(0), CByte(151), CByte(186))
        rbtListePalettenlauf.DisabledBackColor = Color.FromArgb(CByte(26), CByte(63), CByte(74))
        rbtListePalettenlauf.DisabledCheckedBackColor = Color.FromArgb(CByte(14), CByte(105), CByte(127))
        rbtListePalettenlauf.DisabledForeColor = Color.FromArgb(CByte(100), CByte(119), CByte(123))
        rbtListePalettenlauf.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        rbtListePalettenlauf.Location = New Point(12, 26)
        rbtListePalettenlauf.Margin = New Padding(9, 1, 3, 3)
        rbtListePalettenlauf.MinimumSize = New Size(0, 21)
        rbtListePalettenlauf.Name = "rbtListePalettenlauf"
        rbtListePalettenlauf.Padding = New Padding(10, 0, 0, 0)
        rbtListePalettenlauf.Size = New Size(139, 22)
        rbtListePalettenlauf.TabIndex = 50
        rbtListePalettenlauf.TabStop = True
        rbtListePalettenlauf.Text = "Liste Palettenlauf"
        rbtListePalettenlauf.UnCheckedColor = Color.FromArgb(CByte(32), CByte(81), CByte(95))
        rbtListePalettenlauf.UseVisualStyleBackColor = True
        ' 
        ' Chk_OriginAfterAbortPallet
        ' 
        Chk_OriginAfterAbortPallet.AutoSize = True
        Chk_OriginAfterAbortPallet.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Chk_OriginAfterAbortPallet.ForeColor = Color.White
        Chk_OriginAfterAbortPallet.Location = New Point(12, 80)
        Chk_OriginAfterAbortPallet.Margin = New Padding(12, 3, 3, 3)
        Chk_OriginAfterAbortPallet.Name = "Chk_OriginAfterAbortPallet"
        Chk_OriginAfterAbortPallet.Size = New Size(380, 22)
        Chk_OriginAfterAbortPallet.TabIndex = 6
        Chk_OriginAfterAbortPallet.Text = "Nach Abbruch der Messung zur Ursprungsansicht wechseln"
        Chk_OriginAfterAbortPallet.UseVisualStyleBackColor = True
        ' 
        ' Chk_ShowClampingNumber
        ' 
        Chk_ShowClampingNumber.AutoSize = True
        Chk_ShowClampingNumber.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Chk_ShowClampingNumber.ForeColor = Color.White
        Chk_ShowClampingNumber.Location = New Point(9, 276)
        Chk_ShowClampingNumber.Name = "Chk_ShowClampingNumber"
        Chk_ShowClampingNumber.Size = New Size(172, 22)
        Chk_ShowClampingNumber.TabIndex = 8
        Chk_ShowClampingNumber.Text = "Show Clamping Number"
        Chk_ShowClampingNumber.UseVisualStyleBackColor = True
        ' 
        ' chk_ParameterEingabemoeglichkeitBeiPalettenlaufSperren
        ' 
        chk_ParameterEingabemoeglichkeitBeiPalettenlaufSperren.AutoSize = True
        chk_ParameterEingabemoeglichkeitBeiPalettenlaufSperren.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        chk_ParameterEingabemoeglichkeitBeiPalettenlaufSperren.ForeColor = Color.White
        chk_ParameterEingabemoeglichkeitBeiPalettenlaufSperren.Location = New Point(9, 248)
        chk_ParameterEingabemoeglichkeitBeiPalettenlaufSperren.Name = "chk_ParameterEingabemoeglichkeitBeiPalettenlaufSperren"
        chk_ParameterEingabemoeglichkeitBeiPalettenlaufSperren.Size = New Size(287, 22)
        chk_ParameterEingabemoeglichkeitBeiPalettenlaufSperren.TabIndex = 7
        chk_ParameterEingabemoeglichkeitBeiPalettenlaufSperren.Text = "EingabemoeglichkeitBeiPalettenlaufSperren"
        chk_ParameterEingabemoeglichkeitBeiPalettenlaufSperren.UseVisualStyleBackColor = True
        ' 
        ' chk_BestaetigungBeiPPStartMitBCOhneBestaetigungPalettenlauf
        ' 
        chk_BestaetigungBeiPPStartMitBCOhneBestaetigungPalettenlauf.AutoSize = True
        chk_BestaetigungBeiPPStartMitBCOhneBestaetigungPalettenlauf.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        chk_BestaetigungBeiPPStartMitBCOhneBestaetigungPalettenlauf.ForeColor = Color.White
        chk_BestaetigungBeiPPStartMitBCOhneBestaetigungPalettenlauf.Location = New Point(24, 108)
        chk_BestaetigungBeiPPStartMitBCOhneBestaetigungPalettenlauf.Margin = New Padding(21, 3, 3, 3)
        chk_BestaetigungBeiPPStartMitBCOhneBestaetigungPalettenlauf.Name = "chk_BestaetigungBeiPPStartMitBCOhneBestaetigungPalettenlauf"
        chk_BestaetigungBeiPPStartMitBCOhneBestaetigungPalettenlauf.Size = New Size(200, 22)
        chk_BestaetigungBeiPPStartMitBCOhneBestaetigungPalettenlauf.TabIndex = 3
        chk_BestaetigungBeiPPStartMitBCOhneBestaetigungPalettenlauf.Text = "geladen mit Barcode Scanner"
        chk_BestaetigungBeiPPStartMitBCOhneBestaetigungPalettenlauf.UseVisualStyleBackColor = True
        ' 
        ' TabAddOns
        ' 
        TabAddOns.BackColor = Color.FromArgb(CByte(19), CByte(46), CByte(53))
        TabAddOns.Controls.Add(PanAddOns)
        TabAddOns.Font = New Font("Open Sans", 12F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        TabAddOns.ForeColor = Color.White
        TabAddOns.Location = New Point(4, 29)
        TabAddOns.Name = "TabAddOns"
        TabAddOns.Padding = New Padding(3)
        TabAddOns.Size = New Size(1176, 638)
        TabAddOns.TabIndex = 4
        TabAddOns.Text = "Add Ons_"
        ' 
        ' PanAddOns
        ' 
        PanAddOns.Controls.Add(GrpUseAddOns)
        PanAddOns.Dock = DockStyle.Fill
        PanAddOns.Location = New Point(3, 3)
        PanAddOns.Name = "PanAddOns"
        PanAddOns.Padding = New Padding(3)
        PanAddOns.Size = New Size(1170, 632)
        PanAddOns.TabIndex = 2
        ' 
        ' GrpUseAddOns
        ' 
        GrpUseAddOns.Controls.Add(ChkUseAddOnAfterClosingOfPictureForm)
        GrpUseAddOns.Controls.Add(DgvUseAddOnAfterClosingOfPictureForm)
        GrpUseAddOns.Controls.Add(chkUseAddOnAfterPartProgramWasOpen)
        GrpUseAddOns.Controls.Add(chkUseAddOnStartOfOperatorInterface)
        GrpUseAddOns.Controls.Add(chkUseAddOnAfterCreatingFileForSettingsByPalletRun)
        GrpUseAddOns.Controls.Add(chkUseAddOnAfterReceivedDataFromBarCodeReaderForTheTextBox)
        GrpUseAddOns.Controls.Add(chkUseAddOnAfterReceivedDataFromBarCodeReader)
        GrpUseAddOns.Controls.Add(dgvUseAddOnAfterPartProgramWasOpen)
        GrpUseAddOns.Controls.Add(dgvUseAddOnStartOfOperatorInterface)
        GrpUseAddOns.Controls.Add(dgvUseAddOnAfterCreatingFileForSettingsByPalletRun)
        GrpUseAddOns.Controls.Add(chkUseAddOnBeforeProgramStart)
        GrpUseAddOns.Controls.Add(dgvUseAddOnAfterReceivedDataFromBarCodeReaderForTheTextBox)
        GrpUseAddOns.Controls.Add(dgvUseAddOnBeforeProgramStart)
        GrpUseAddOns.Controls.Add(dgvUseAddOnAfterReceivedDataFromBarCodeReader)
        GrpUseAddOns.Controls.Add(chkUseAddOnBeforeProgramClose)
        GrpUseAddOns.Controls.Add(dgvUseAddOnBeforeProgramClose)
        GrpUseAddOns.Controls.Add(chkUseAddOnIfProgramClosed)
        GrpUseAddOns.Controls.Add(dgvUseAddOnIfProgramClosed)
        GrpUseAddOns.Dock = DockStyle.Fill
        GrpUseAddOns.Font = New Font("Open Sans", 11.25F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        GrpUseAddOns.ForeColor = Color.White
        GrpUseAddOns.Location = New Point(3, 3)
        GrpUseAddOns.Name = "GrpUseAddOns"
        GrpUseAddOns.Size = New Size(1164, 626)
        GrpUseAddOns.TabIndex = 1
        GrpUseAddOns.TabStop = False
        GrpUseAddOns.Text = "AddOns_"
        ' 
        ' ChkUseAddOnAfterClosingOfPictureForm
        ' 
        ChkUseAddOnAfterClosingOfPictureForm.AutoSize = True
        ChkUseAddOnAfterClosingOfPictureForm.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        ChkUseAddOnAfterClosingOfPictureForm.ForeColor = Color.White
        ChkUseAddOnAfterClosingOfPictureForm.Location = New Point(12, 525)
        ChkUseAddOnAfterClosingOfPictureForm.Margin = New Padding(12, 3, 3, 3)
        ChkUseAddOnAfterClosingOfPictureForm.Name = "ChkUseAddOnAfterClosingOfPictureForm"
        ChkUseAddOnAfterClosingOfPictureForm.Size = New Size(203, 22)
        ChkUseAddOnAfterClosingOfPictureForm.TabIndex = 31
        ChkUseAddOnAfterClosingOfPictureForm.Text = "After Closing of Picture Form_"
        ChkUseAddOnAfterClosingOfPictureForm.TextAlign = ContentAlignment.TopLeft
        ChkUseAddOnAfterClosingOfPictureForm.UseVisualStyleBackColor = True
        ' 
        ' DgvUseAddOnAfterClosingOfPictureForm
        ' 
        DgvUseAddOnAfterClosingOfPictureForm.AllowUserToAddRows = False
        DgvUseAddOnAfterClosingOfPictureForm.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        DgvUseAddOnAfterClosingOfPictureForm.BackgroundColor = Color.Gray
        DgvUseAddOnAfterClosingOfPictureForm.BorderStyle = BorderStyle.None
        DgvUseAddOnAfterClosingOfPictureForm.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DgvUseAddOnAfterClosingOfPictureForm.ColumnHeadersVisible = False
        DgvUseAddOnAfterClosingOfPictureForm.Columns.AddRange(New DataGridViewColumn() {DataGridViewTextBoxColumn9})
        DgvUseAddOnAfterClosingOfPictureForm.Location = New Point(856, 525)
        DgvUseAddOnAfterClosingOfPictureForm.Name = "DgvUseAddOnAfterClosingOfPictureForm"
        DgvUseAddOnAfterClosingOfPictureForm.Size = New Size(302, 54)
        DgvUseAddOnAfterClosingOfPictureForm.TabIndex = 32
        ' 
        ' DataGridViewTextBoxColumn9
        ' 
        DataGridViewTextBoxColumn9.HeaderText = "Add Ons List"
        DataGridViewTextBoxColumn9.Name = "DataGridViewTextBoxColumn9"
        ' 
        ' chkUseAddOnAfterPartProgramWasOpen
        ' 
        chkUseAddOnAfterPartProgramWasOpen.AutoSize = True
        chkUseAddOnAfterPartProgramWasOpen.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        chkUseAddOnAfterPartProgramWasOpen.ForeColor = Color.White
        chkUseAddOnAfterPartProgramWasOpen.Location = New Point(12, 465)
        chkUseAddOnAfterPartProgramWasOpen.Margin = New Padding(12, 3, 3, 3)
        chkUseAddOnAfterPartProgramWasOpen.Name = "chkUseAddOnAfterPartProgramWasOpen"
        chkUseAddOnAfterPartProgramWasOpen.Size = New Size(209, 22)
        chkUseAddOnAfterPartProgramWasOpen.TabIndex = 27
        chkUseAddOnAfterPartProgramWasOpen.Text = "After Part Program Was Open_"
        chkUseAddOnAfterPartProgramWasOpen.TextAlign = ContentAlignment.TopLeft
        chkUseAddOnAfterPartProgramWasOpen.UseVisualStyleBackColor = True
        ' 
        ' chkUseAddOnStartOfOperatorInterface
        ' 
        chkUseAddOnStartOfOperatorInterface.AutoSize = True
        chkUseAddOnStartOfOperatorInterface.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        chkUseAddOnStartOfOperatorInterface.ForeColor = Color.White
        chkUseAddOnStartOfOperatorInterface.Location = New Point(12, 45)
        chkUseAddOnStartOfOperatorInterface.Margin = New Padding(12, 3, 3, 3)
        chkUseAddOnStartOfOperatorInterface.Name = "chkUseAddOnStartOfOperatorInterface"
        chkUseAddOnStartOfOperatorInterface.Size = New Size(197, 22)
        chkUseAddOnStartOfOperatorInterface.TabIndex = 25
        chkUseAddOnStartOfOperatorInterface.Text = "Bei Operator Interface Start_"
        chkUseAddOnStartOfOperatorInterface.TextAlign = ContentAlignment.TopLeft
        chkUseAddOnStartOfOperatorInterface.UseVisualStyleBackColor = True
        ' 
        ' chkUseAddOnAfterCreatingFileForSettingsByPalletRun
        ' 
        chkUseAddOnAfterCreatingFileForSettingsByPalletRun.AutoSize = True
        chkUseAddOnAfterCreatingFileForSettingsByPalletRun.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        chkUseAddOnAfterCreatingFileForSettingsByPalletRun.ForeColor = Color.White
        chkUseAddOnAfterCreatingFileForSettingsByPalletRun.Location = New Point(12, 405)
        chkUseAddOnAfterCreatingFileForSettingsByPalletRun.Margin = New Padding(12, 3, 3, 3)
        chkUseAddOnAfterCreatingFileForSettingsByPalletRun.Name = "chkUseAddOnAfterCreatingFileForSettingsByPalletRun"
        chkUseAddOnAfterCreatingFileForSettingsByPalletRun.Size = New Size(382, 22)
        chkUseAddOnAfterCreatingFileForSettingsByPalletRun.TabIndex = 21
        chkUseAddOnAfterCreatingFileForSettingsByPalletRun.Text = "After Received Data From Bar Code Reader for the text box_"
        chkUseAddOnAfterCreatingFileForSettingsByPalletRun.TextAlign = ContentAlignment.TopLeft
        chkUseAddOnAfterCreatingFileForSettingsByPalletRun.UseVisualStyleBackColor = True
        ' 
        ' chkUseAddOnAfterReceivedDataFromBarCodeReaderForTheTextBox
        ' 
        chkUseAddOnAfterReceivedDataFromBarCodeReaderForTheTextBox.AutoSize = True
        chkUseAddOnAfterReceivedDataFromBarCodeReaderForTheTextBox.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        chkUseAddOnAfterReceivedDataFromBarCodeReaderForTheTextBox.ForeColor = Color.White
        chkUseAddOnAfterReceivedDataFromBarCodeReaderForTheTextBox.Location = New Point(12, 345)
        chkUseAddOnAfterReceivedDataFromBarCodeReaderForTheTextBox.Margin = New Padding(12, 3, 3, 3)
        chkUseAddOnAfterReceivedDataFromBarCodeReaderForTheTextBox.Name = "chkUseAddOnAfterReceivedDataFromBarCodeReaderForTheTextBox"
        chkUseAddOnAfterReceivedDataFromBarCodeReaderForTheTextBox.Size = New Size(382, 22)
        chkUseAddOnAfterReceivedDataFromBarCodeReaderForTheTextBox.TabIndex = 21
        chkUseAddOnAfterReceivedDataFromBarCodeReaderForTheTextBox.Text = "After Received Data From Bar Code Reader for the text box_"
        chkUseAddOnAfterReceivedDataFromBarCodeReaderForTheTextBox.UseVisualStyleBackColor = True
        ' 
        ' chkUseAddOnAfterReceivedDataFromBarCodeReader
        ' 
        chkUseAddOnAfterReceivedDataFromBarCodeReader.AutoSize = True
        chkUseAddOnAfterReceivedDataFromBarCodeReader.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        chkUseAddOnAfterReceivedDataFromBarCodeReader.ForeColor = Color.White
        chkUseAddOnAfterReceivedDataFromBarCodeReader.Location = New Point(12, 285)
        chkUseAddOnAfterReceivedDataFromBarCodeReader.Margin = New Padding(12, 3, 3, 3)
        chkUseAddOnAfterReceivedDataFromBarCodeReader.Name = "chkUseAddOnAfterReceivedDataFromBarCodeReader"
        chkUseAddOnAfterReceivedDataFromBarCodeReader.Size = New Size(286, 22)
        chkUseAddOnAfterReceivedDataFromBarCodeReader.TabIndex = 5
        chkUseAddOnAfterReceivedDataFromBarCodeReader.Text = "After Received Data From Bar Code Reader_"
        chkUseAddOnAfterReceivedDataFromBarCodeReader.UseVisualStyleBackColor = True
        ' 
        ' dgvUseAddOnAfterPartProgramWasOpen
        ' 
        dgvUseAddOnAfterPartProgramWasOpen.AllowUserToAddRows = False
        dgvUseAddOnAfterPartProgramWasOpen.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        dgvUseAddOnAfterPartProgramWasOpen.BackgroundColor = Color.Gray
        dgvUseAddOnAfterPartProgramWasOpen.BorderStyle = BorderStyle.None
        dgvUseAddOnAfterPartProgramWasOpen.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
        dgvUseAddOnAfterPartProgramWasOpen.ColumnHeadersVisible = False
        dgvUseAddOnAfterPartProgramWasOpen.Columns.AddRange(New DataGridViewColumn() {DataGridViewTextBoxColumn8})
        dgvUseAddOnAfterPartProgramWasOpen.Location = New Point(856, 465)
        dgvUseAddOnAfterPartProgramWasOpen.Name = "dgvUseAddOnAfterPartProgramWasOpen"
        dgvUseAddOnAfterPartProgramWasOpen.Size = New Size(302, 54)
        dgvUseAddOnAfterPartProgramWasOpen.TabIndex = 28
        ' 
        ' DataGridViewTextBoxColumn8
        ' 
        DataGridViewTextBoxColumn8.HeaderText = "Add Ons List"
        DataGridViewTextBoxColumn8.Name = "DataGridViewTextBoxColumn8"
        ' 
        ' dgvUseAddOnStartOfOperatorInterface
        ' 
        dgvUseAddOnStartOfOperatorInterface.AllowUserToAddRows = False
        dgvUseAddOnStartOfOperatorInterface.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        dgvUseAddOnStartOfOperatorInterface.BackgroundColor = Color.Gray
        dgvUseAddOnStartOfOperatorInterface.BorderStyle = BorderStyle.None
        dgvUseAddOnStartOfOperatorInterface.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
        dgvUseAddOnStartOfOperatorInterface.ColumnHeadersVisible = False
        dgvUseAddOnStartOfOperatorInterface.Columns.AddRange(New DataGridViewColumn() {DataGridViewTextBoxColumn7})
        dgvUseAddOnStartOfOperatorInterface.Location = New Point(856, 45)
        dgvUseAddOnStartOfOperatorInterface.Name = "dgvUseAddOnStartOfOperatorInterface"
        dgvUseAddOnStartOfOperatorInterface.Size = New Size(302, 54)
        dgvUseAddOnStartOfOperatorInterface.TabIndex = 26
        ' 
        ' DataGridViewTextBoxColumn7
        ' 
        DataGridViewTextBoxColumn7.HeaderText = "Add Ons List"
        DataGridViewTextBoxColumn7.Name = "DataGridViewTextBoxColumn7"
        ' 
        ' dgvUseAddOnAfterCreatingFileForSettingsByPalletRun
        ' 
        dgvUseAddOnAfterCreatingFileForSettingsByPalletRun.AllowUserToAddRows = False
        dgvUseAddOnAfterCreatingFileForSettingsByPalletRun.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        dgvUseAddOnAfterCreatingFileForSettingsByPalletRun.BackgroundColor = Color.Gray
        dgvUseAddOnAfterCreatingFileForSettingsByPalletRun.BorderStyle = BorderStyle.None
        dgvUseAddOnAfterCreatingFileForSettingsByPalletRun.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
        dgvUseAddOnAfterCreatingFileForSettingsByPalletRun.ColumnHeadersVisible = False
        dgvUseAddOnAfterCreatingFileForSettingsByPalletRun.Columns.AddRange(New DataGridViewColumn() {DataGridViewTextBoxColumn6})
        dgvUseAddOnAfterCreatingFileForSettingsByPalletRun.Location = New Point(856, 405)
        dgvUseAddOnAfterCreatingFileForSettingsByPalletRun.Name = "dgvUseAddOnAfterCreatingFileForSettingsByPalletRun"
        dgvUseAddOnAfterCreatingFileForSettingsByPalletRun.Size = New Size(302, 54)
        dgvUseAddOnAfterCreatingFileForSettingsByPalletRun.TabIndex = 22
        ' 
        ' DataGridViewTextBoxColumn6
        ' 
        DataGridViewTextBoxColumn6.HeaderText = "Add Ons List"
        DataGridViewTextBoxColumn6.Name = "DataGridViewTextBoxColumn6"
        ' 
        ' chkUseAddOnBeforeProgramStart
        ' 
        chkUseAddOnBeforeProgramStart.AutoSize = True
        chkUseAddOnBeforeProgramStart.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        chkUseAddOnBeforeProgramStart.ForeColor = Color.White
        chkUseAddOnBeforeProgramStart.Location = New Point(12, 105)
        chkUseAddOnBeforeProgramStart.Margin = New Padding(12, 3, 3, 3)
        chkUseAddOnBeforeProgramStart.Name = "chkUseAddOnBeforeProgramStart"
        chkUseAddOnBeforeProgramStart.Size = New Size(171, 22)
        chkUseAddOnBeforeProgramStart.TabIndex = 3
        chkUseAddOnBeforeProgramStart.Text = "Before Programm Start_"
        chkUseAddOnBeforeProgramStart.UseVisualStyleBackColor = True
        ' 
        ' dgvUseAddOnAfterReceivedDataFromBarCodeReaderForTheTextBox
        ' 
        dgvUseAddOnAfterReceivedDataFromBarCodeReaderForTheTextBox.AllowUserToAddRows = False
        dgvUseAddOnAfterReceivedDataFromBarCodeReaderForTheTextBox.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        dgvUseAddOnAfterReceivedDataFromBarCodeReaderForTheTextBox.BackgroundColor = Color.Gray
        dgvUseAddOnAfterReceivedDataFromBarCodeReaderForTheTextBox.BorderStyle = BorderStyle.None
        dgvUseAddOnAfterReceivedDataFromBarCodeReaderForTheTextBox.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
        dgvUseAddOnAfterReceivedDataFromBarCodeReaderForTheTextBox.ColumnHeadersVisible = False
        dgvUseAddOnAfterReceivedDataFromBarCodeReaderForTheTextBox.Columns.AddRange(New DataGridViewColumn() {DataGridViewTextBoxColumn2})
        dgvUseAddOnAfterReceivedDataFromBarCodeReaderForTheTextBox.Location = New Point(856, 345)
        dgvUseAddOnAfterReceivedDataFromBarCodeReaderForTheTextBox.Name = "dgvUseAddOnAfterReceivedDataFromBarCodeReaderForTheTextBox"
        dgvUseAddOnAfterReceivedDataFromBarCodeReaderForTheTextBox.Size = New Size(302, 54)
        dgvUseAddOnAfterReceivedDataFromBarCodeReaderForTheTextBox.TabIndex = 22
        ' 
        ' DataGridViewTextBoxColumn2
        ' 
        DataGridViewTextBoxColumn2.HeaderText = "Add Ons List"
        DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        ' 
        ' dgvUseAddOnBeforeProgramStart
        ' 
        dgvUseAddOnBeforeProgramStart.AllowUserToAddRows = False
        dgvUseAddOnBeforeProgramStart.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        dgvUseAddOnBeforeProgramStart.BackgroundColor = Color.Gray
        dgvUseAddOnBeforeProgramStart.BorderStyle = BorderStyle.None
        dgvUseAddOnBeforeProgramStart.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
        dgvUseAddOnBeforeProgramStart.ColumnHeadersVisible = False
        dgvUseAddOnBeforeProgramStart.Columns.AddRange(New DataGridViewColumn() {DataGridViewTextBoxColumn3})
        dgvUseAddOnBeforeProgramStart.Location = New Point(856, 105)
        dgvUseAddOnBeforeProgramStart.Name = "dgvUseAddOnBeforeProgramStart"
        dgvUseAddOnBeforeProgramStart.Size = New Size(302, 54)
        dgvUseAddOnBeforeProgramStart.TabIndex = 18
        ' 
        ' DataGridViewTextBoxColumn3
        ' 
        DataGridViewTextBoxColumn3.HeaderText = "Add Ons List"
        DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        ' 
        ' dgvUseAddOnAfterReceivedDataFromBarCodeReader
        ' 
        dgvUseAddOnAfterReceivedDataFromBarCodeReader.AllowUserToAddRows = False
        dgvUseAddOnAfterReceivedDataFromBarCodeReader.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        dgvUseAddOnAfterReceivedDataFromBarCodeReader.BackgroundColor = Color.Gray
        dgvUseAddOnAfterReceivedDataFromBarCodeReader.BorderStyle = BorderStyle.None
        dgvUseAddOnAfterReceivedDataFromBarCodeReader.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
        dgvUseAddOnAfterReceivedDataFromBarCodeReader.ColumnHeadersVisible = False
        dgvUseAddOnAfterReceivedDataFromBarCodeReader.Columns.AddRange(New DataGridViewColumn() {DataGridViewTextBoxColumn1})
        dgvUseAddOnAfterReceivedDataFromBarCodeReader.Location = New Point(856, 285)
        dgvUseAddOnAfterReceivedDataFromBarCodeReader.Name = "dgvUseAddOnAfterReceivedDataFromBarCodeReader"
        dgvUseAddOnAfterReceivedDataFromBarCodeReader.Size = New Size(302, 54)
        dgvUseAddOnAfterReceivedDataFromBarCodeReader.TabIndex = 20
        ' 
        ' DataGridViewTextBoxColumn1
        ' 
        DataGridViewTextBoxColumn1.HeaderText = "Add Ons List"
        DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        ' 
        ' chkUseAddOnBeforeProgramClose
        ' 
        chkUseAddOnBeforeProgramClose.AutoSize = True
        chkUseAddOnBeforeProgramClose.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        chkUseAddOnBeforeProgramClose.ForeColor = Color.White
        chkUseAddOnBeforeProgramClose.Location = New Point(12, 165)
        chkUseAddOnBeforeProgramClose.Margin = New Padding(12, 3, 3, 3)
        chkUseAddOnBeforeProgramClose.Name = "chkUseAddOnBeforeProgramClose"
        chkUseAddOnBeforeProgramClose.Size = New Size(162, 22)
        chkUseAddOnBeforeProgramClose.TabIndex = 4
        chkUseAddOnBeforeProgramClose.Text = "Before Program Close_"
        chkUseAddOnBeforeProgramClose.UseVisualStyleBackColor = True
        ' 
        ' dgvUseAddOnBeforeProgramClose
        ' 
        dgvUseAddOnBeforeProgramClose.AllowUserToAddRows = False
        dgvUseAddOnBeforeProgramClose.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        dgvUseAddOnBeforeProgramClose.BackgroundColor = Color.Gray
        dgvUseAddOnBeforeProgramClose.BorderStyle = BorderStyle.None
        dgvUseAddOnBeforeProgramClose.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
        dgvUseAddOnBeforeProgramClose.ColumnHeadersVisible = False
        dgvUseAddOnBeforeProgramClose.Columns.AddRange(New DataGridViewColumn() {DataGridViewTextBoxColumn4})
        dgvUseAddOnBeforeProgramClose.Location = New Point(856, 165)
        dgvUseAddOnBeforeProgramClose.Name = "dgvUseAddOnBeforeProgramClose"
        dgvUseAddOnBeforeProgramClose.Size = New Size(302, 54)
        dgvUseAddOnBeforeProgramClose.TabIndex = 19
        ' 
        ' DataGridViewTextBoxColumn4
        ' 
        DataGridViewTextBoxColumn4.HeaderText = "Add Ons List"
        DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        ' 
        ' chkUseAddOnIfProgramClosed
        ' 
        chkUseAddOnIfProgramClosed.AutoSize = True
        chkUseAddOnIfProgramClosed.Font = New Font("Open Sans", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        chkUseAddOnIfProgramClosed.ForeColor = Color.White
        chkUseAddOnIfProgramClosed.Location = New Point(12, 225)
        chkUseAddOnIfProgramClosed.Margin = New Padding(12, 3, 3, 3)
        chkUseAddOnIfProgramClosed.Name = "chkUseAddOnIfProgramClosed"
        chkUseAddOnIfProgramClosed.Size = New Size(139, 22)
        chkUseAddOnIfProgramClosed.TabIndex = 5
        chkUseAddOnIfProgramClosed.Text = "If Program Closed_"
        chkUseAddOnIfProgramClosed.UseVisualStyleBackColor = True
        ' 
        ' dgvUseAddOnIfProgramClosed
        ' 
        dgvUseAddOnIfProgramClosed.AllowUserToAddRows = False
        dgvUseAddOnIfProgramClosed.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        dgvUseAddOnIfProgramClosed.BackgroundColor = Color.Gray
        dgvUseAddOnIfProgramClosed.BorderStyle = BorderStyle.None
        dgvUseAddOnIfProgramClosed.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
        dgvUseAddOnIfProgramClosed.ColumnHeadersVisible = False
        dgvUseAddOnIfProgramClosed.Columns.AddRange(New DataGridViewColumn() {DataGridViewTextBoxColumn5})
        dgvUseAddOnIfProgramClosed.Location = New Point(856, 225)
        dgvUseAddOnIfProgramClosed.Name = "dgvUseAddOnIfProgramClosed"
        dgvUseAddOnIfProgramClosed.Size = New Size(302, 54)
        dgvUseAddOnIfProgramClosed.TabIndex = 20
        ' 
        ' DataGridViewTextBoxColumn5
        ' 
        DataGridViewTextBoxColumn5.HeaderText = "Add Ons List"
        DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5"
        ' 
        ' taskmenu
        ' 
        taskmenu.BackColor = Color.FromArgb(CByte(19), CByte(46), CByte(53))
        taskmenu.Name = "taskmenu"
        taskmenu.Size = New Size(61, 4)
        ' 
        ' TlpSettings
        ' 
        TlpSettings.ColumnCount = 6
        TlpSettings.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 16.6666679F))
        TlpSettings.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 16.6666679F))
        TlpSettings.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 16.6666679F))
        TlpSettings.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 16.6666679F))
        TlpSettings.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 16.6666679F))
        TlpSettings.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 16.6666679F))
        TlpSettings.Controls.Add(tabsEinstellungen, 0, 1)
        TlpSettings.Controls.Add(LblGeneral, 0, 0)
        TlpSettings.Controls.Add(LblPcDmis, 1, 0)
        TlpSettings.Controls.Add(LblSingle, 2, 0)
        TlpSettings.Controls.Add(LblMulti, 3, 0)
        TlpSettings.Controls.Add(LblPallet, 4, 0)
        TlpSettings.Controls.Add(LblAddOns, 5, 0)
        TlpSettings.Dock = DockStyle.Fill
        TlpSettings.Location = New Point(0, 0)
        TlpSettings.Name = "TlpSettings"
        TlpSettings.RowCount = 2
        TlpSettings.RowStyles.Add(New RowStyle(SizeType.Absolute, 35F))
        TlpSettings.RowStyles.Add(New RowStyle(SizeType.Percent, 100F))
        TlpSettings.Size = New Size(1184, 706)
        TlpSettings.TabIndex = 62
        ' 
        ' LblGeneral
        ' 
        LblGeneral.AutoSize = True
        LblGeneral.Font = New Font("Open Sans", 11.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        LblGeneral.ForeColor = Color.DarkGray
        LblGeneral.Location = New Point(6, 6)
        LblGeneral.Margin = New Padding(6)
        LblGeneral.Name = "LblGeneral"
        LblGeneral.Size = New Size(63, 20)
        LblGeneral.TabIndex = 27
        LblGeneral.Text = "General"
        ' 
        ' LblPcDmis
        ' 
        LblPcDmis.AutoSize = True
        LblPcDmis.Font = New Font("Open Sans", 11.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        LblPcDmis.ForeColor = Color.DarkGray
        LblPcDmis.Location = New Point(203, 6)
        LblPcDmis.Margin = New Padding(6)
        LblPcDmis.Name = "LblPcDmis"
        LblPcDmis.Size = New Size(69, 20)
        LblPcDmis.TabIndex = 27
        LblPcDmis.Text = "PC-DMIS"
        ' 
        ' LblSingle
        ' 
        LblSingle.AutoSize = True
        LblSingle.Font = New Font("Open Sans", 11.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        LblSingle.ForeColor = Color.DarkGray
        LblSingle.Location = New Point(400, 6)
        LblSingle.Margin = New Padding(6)
        LblSingle.Name = "LblSingle"
        LblSingle.Size = New Size(78, 20)
        LblSingle.TabIndex = 27
        LblSingle.Text = "Single run"
        ' 
        ' LblMulti
        ' 
        LblMulti.AutoSize = True
        LblMulti.Font = New Font("Open Sans", 11.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        LblMulti.ForeColor = Color.DarkGray
        LblMulti.Location = New Point(597, 6)
        LblMulti.Margin = New Padding(6)
        LblMulti.Name = "LblMulti"
        LblMulti.Size = New Size(94, 20)
        LblMulti.TabIndex = 27
        LblMulti.Text = "Multiple run"
        ' 
        ' LblPallet
        ' 
        LblPallet.AutoSize = True
        LblPallet.Font = New Font("Open Sans", 11.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        LblPallet.ForeColor = Color.DarkGray
        LblPallet.Location = New Point(794, 6)
        LblPallet.Margin = New Padding(6)
        LblPallet.Name = "LblPallet"
        LblPallet.Size = New Size(75, 20)
        LblPallet.TabIndex = 27
        LblPallet.Text = "Pallet run"
        ' 
        ' LblAddOns
        ' 
        LblAddOns.AutoSize = True
        LblAddOns.Font = New Font("Open Sans", 11.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        LblAddOns.ForeColor = Color.DarkGray
        LblAddOns.Location = New Point(991, 6)
        LblAddOns.Margin = New Padding(6)
        LblAddOns.Name = "LblAddOns"
        LblAddOns.Size = New Size(64, 20)
        LblAddOns.TabIndex = 27
        LblAddOns.Text = "AddOns"
        ' 
        ' FrmEinstellungen
        ' 
        AutoScaleDimensions = New SizeF(6F, 15F)
        AutoScaleMode = AutoScaleMode.Font
        BackColor = Color.FromArgb(CByte(19), CByte(46), CByte(53))
        ClientSize = New Size(1184, 761)
        Controls.Add(TlpSettings)
        Controls.Add(but_Abbrechen)
        Controls.Add(but_Uebernehmen)
        Font = New Font("Open Sans", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        ForeColor = Color.White
        FormBorderStyle = FormBorderStyle.FixedSingle
        Icon = CType(resources.GetObject("$this.Icon"), Icon)
        KeyPreview = True
        MaximizeBox = False
        MinimizeBox = False
        MinimumSize = New Size(1200, 800)
        Name = "FrmEinstellungen"
        Padding = New Padding(0, 0, 0, 55)
        StartPosition = FormStartPosition.Manual
        Text = "Settings"
        grb_LaufMehrfach.ResumeLayout(False)
        grb_LaufMehrfach.PerformLayout()
        CType(anz_AbgeschlossenMasseCrit, ComponentModel.ISupportInitialize).EndInit()
        CType(anz_AbgeschlossenMasseOOT, ComponentModel.ISupportInitialize).EndInit()
        CType(anz_Abgeschlossen, ComponentModel.ISupportInitialize).EndInit()
        CType(anz_Markiert, ComponentModel.ISupportInitialize).EndInit()
        CType(anz_Demarkiert, ComponentModel.ISupportInitialize).EndInit()
        CType(anz_MessungLaeuft, ComponentModel.ISupportInitialize).EndInit()
        grb_Anwendung.ResumeLayout(False)
        grb_Anwendung.PerformLayout()
        GbSettingsLocation.ResumeLayout(False)
        GbSettingsLocation.PerformLayout()
        grpBarcode.ResumeLayout(False)
        grpBarcode.PerformLayout()
        tabsEinstellungen.ResumeLayout(False)
        tabAllgemein.ResumeLayout(False)
        TlpGeneral.ResumeLayout(False)
        GbUseOptions.ResumeLayout(False)
        GbUseOptions.PerformLayout()
        TabPcd.ResumeLayout(False)
        PanPcd.ResumeLayout(False)
        grb_PCDMIS.ResumeLayout(False)
        grb_PCDMIS.PerformLayout()
        Tlp1.ResumeLayout(False)
        Tlp1.PerformLayout()
        PanName.ResumeLayout(False)
        PanName.PerformLayout()
        tlpName.ResumeLayout(False)
        tabEinzellauf.ResumeLayout(False)
        PanSingle.ResumeLayout(False)
        grpEinzellauf.ResumeLayout(False)
        grpEinzellauf.PerformLayout()
        grb_LaufEinzell.ResumeLayout(False)
        grb_LaufEinzell.PerformLayout()
        CType(anz_AbgeschlossenMasseCritEinzel, ComponentModel.ISupportInitialize).EndInit()
        CType(anz_AbgeschlossenMasseOOTEinzell, ComponentModel.ISupportInitialize).EndInit()
        CType(anz_AbgeschlossenEinzell, ComponentModel.ISupportInitialize).EndInit()
        tabMehrfachlauf.ResumeLayout(False)
        PanMulti.ResumeLayout(False)
        grpMehrfachlauf.ResumeLayout(False)
        grpMehrfachlauf.PerformLayout()
        GrpAvailableClosingOptionsMulti.ResumeLayout(False)
        GrpAvailableClosingOptionsMulti.PerformLayout()
        grpStartoptionMehrfachlauf.ResumeLayout(False)
        grpStartoptionMehrfachlauf.PerformLayout()
        tabPalettenlauf.ResumeLayout(False)
        PanPallet.ResumeLayout(False)
        grpPalettenlauf.ResumeLayout(False)
        grpPalettenlauf.PerformLayout()
        GrpStartOffset.ResumeLayout(False)
        GrpStartOffset.PerformLayout()
        CType(DgvStartOffsets, ComponentModel.ISupportInitialize).EndInit()
        GrpAvailableClosingOptionsPallet.ResumeLayout(False)
        GrpAvailableClosingOptionsPallet.PerformLayout()
        grpStartoptionPalettenlauf.ResumeLayout(False)
        grpStartoptionPalettenlauf.PerformLayout()
        TabAddOns.ResumeLayout(False)
        PanAddOns.ResumeLayout(False)
        GrpUseAddOns.ResumeLayout(False)
        GrpUseAddOns.PerformLayout()
        CType(DgvUseAddOnAfterClosingOfPictureForm, ComponentModel.ISupportInitialize).EndInit()
        CType(dgvUseAddOnAfterPartProgramWasOpen, ComponentModel.ISupportInitialize).EndInit()
        CType(dgvUseAddOnStartOfOperatorInterface, ComponentModel.ISupportInitialize).EndInit()
        CType(dgvUseAddOnAfterCreatingFileForSettingsByPalletRun, ComponentModel.ISupportInitialize).EndInit()
        CType(dgvUseAddOnAfterReceivedDataFromBarCodeReaderForTheTextBox, ComponentModel.ISupportInitialize).EndInit()
        CType(dgvUseAddOnBeforeProgramStart, ComponentModel.ISupportInitialize).EndInit()
        CType(dgvUseAddOnAfterReceivedDataFromBarCodeReader, ComponentModel.ISupportInitialize).EndInit()
        CType(dgvUseAddOnBeforeProgramClose, ComponentModel.ISupportInitialize).EndInit()
        CType(dgvUseAddOnIfProgramClosed, ComponentModel.ISupportInitialize).EndInit()
        TlpSettings.ResumeLayout(False)
        TlpSettings.PerformLayout()
        ResumeLayout(False)
    End Sub
End Class
