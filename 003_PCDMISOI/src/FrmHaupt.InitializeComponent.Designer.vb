Partial Class FrmHaupt
    Inherits System.Windows.Forms.Form

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.MenuLeiste = New System.Windows.Forms.MenuStrip()
        Me.DateiMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.ProgrammStartenMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuStartMessungErneut = New System.Windows.Forms.ToolStripMenuItem()
        Me.PalettenprogrammStartenMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.ProgrammSchließenMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.KonfigurierenMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.SpracheMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuDeutsch = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuEnglisch = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuPolnisch = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuNiederlaendisch = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuFranzoesisch = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuSpanisch = New System.Windows.Forms.ToolStripMenuItem()
        Me.BeendenMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.ListeMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.NeuMenue = New System.Windows.Forms.ToolStripMenuItem()
        Me.ListeLadenMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.ListeSpeichernMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.ListenSpeichernMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImportMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.StartargumentlisteEinrichtenMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.MessauftragMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.NeuMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.OeffnenMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.SpeichernMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImportierenMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.ProgrammeAusOrdnerMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExtrasMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.EinstellungenMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.SicherheitMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.ProgrammSperrenEndsperrenMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.SprungInBarcodeBereichMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.SprungInBarcodeBereichMenu2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.InfoMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuManual = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuChanges = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuIdeaCenter = New System.Windows.Forms.ToolStripMenuItem()
        Me.LizenzinfoMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuAbout = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenueBarcodeFileReadingActivate = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbxBarkodeStart = New System.Windows.Forms.ToolStripTextBox()
        Me.MnuFlash = New System.Windows.Forms.ToolStripMenuItem()
        Me.tooStatus = New System.Windows.Forms.StatusStrip()
        Me.StatusText = New System.Windows.Forms.ToolStripStatusLabel()
        Me.butStartPalletRun = New System.Windows.Forms.ToolStripStatusLabel()
        Me.TlpHome = New System.Windows.Forms.TableLayoutPanel()
        Me.LblSingle = New System.Windows.Forms.Label()
        Me.LblMulti = New System.Windows.Forms.Label()
        Me.LblPallet = New System.Windows.Forms.Label()
        Me.LblRemote = New System.Windows.Forms.Label()
        Me.RegisterKarten = New System.Windows.Forms.TabControl()
        Me.EinzelllaufRegister = New System.Windows.Forms.TabPage()
        Me.tbx_PPFilter = New CustControl.CustomTextBox()
        Me.LblSeachBy = New System.Windows.Forms.Label()
        Me.CbSearchBy = New CustControl.CustomComboBox()
        Me.dgvMessauftragEinzell = New System.Windows.Forms.DataGridView()
        Me.NummerEinzell = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Bild = New System.Windows.Forms.DataGridViewImageColumn()
        Me.ProgrammEinzell = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PfadEinzell = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BildPfad = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BarCode = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.MehrfacheLaufRegister = New System.Windows.Forms.TabPage()
        Me.grp_Anzeigemodus = New System.Windows.Forms.GroupBox()
        Me.rbt_AnsichtListe = New CustControl.CustRadioButton()
        Me.rbt_AnsichtListen = New CustControl.CustRadioButton()
        Me.PanLoadRemove = New System.Windows.Forms.Panel()
        Me.but_PPHinzu = New System.Windows.Forms.Button()
        Me.BtClearList = New System.Windows.Forms.Button()
        Me.BtClearUnlocked = New System.Windows.Forms.Button()
        Me.BtClearLocked = New System.Windows.Forms.Button()
        Me.but_MessungStarten = New System.Windows.Forms.Button()
        Me.dgvMessauftragMehrfachlauf = New System.Windows.Forms.DataGridView()
        Me.Nummer = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Programm = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Pfad = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Kommentar = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Messen = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.ColCheck = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.dgvMessauftragListen = New System.Windows.Forms.DataGridView()
        Me.NummerListe = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BildListe = New System.Windows.Forms.DataGridViewImageColumn()
        Me.ListeListe = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PfadListe = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BildPfadListe = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BCListe = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PalettenLaufRegister = New System.Windows.Forms.TabPage()
        Me.grpAnzeigemodusPalettenlauf = New System.Windows.Forms.GroupBox()
        Me.rbtAnsichtProgrammeinstellungen = New CustControl.CustRadioButton()
        Me.rbtAuflistungPalettenlauf = New CustControl.CustRadioButton()
        Me.RbMultiPallet = New CustControl.CustRadioButton()
        Me.Pan1 = New System.Windows.Forms.Panel()
        Me.lbl_PPBeschriftung = New System.Windows.Forms.Label()
        Me.lbl_AusgewaehltesProgramm = New System.Windows.Forms.Label()
        Me.BtLoadRoutine = New System.Windows.Forms.Button()
        Me.but_Palettenprogramm_Start = New System.Windows.Forms.Button()
        Me.butConfigPallet = New System.Windows.Forms.Button()
        Me.pic_Teil = New System.Windows.Forms.PictureBox()
        Me.TbStartCode = New CustControl.CustomTextBox()
        Me.cbx_ProgrammAmEndeSchliessen = New System.Windows.Forms.CheckBox()
        Me.cbx_VariableCurRunImPPAktuallisieren = New System.Windows.Forms.CheckBox()
        Me.cbx_KommentarVariableAktuallisieren = New System.Windows.Forms.CheckBox()
        Me.lbl_ListeDerExtAusrichtungen = New System.Windows.Forms.Label()
        Me.cbx_ListeDerExtAusrichtungen = New CustControl.CustomComboBox()
        Me.tbxBarkodeProgrammListePalettenlauf = New System.Windows.Forms.TextBox()
        Me.ChkAllPlaces = New System.Windows.Forms.CheckBox()
        Me.PbSelectAllPlaces = New System.Windows.Forms.PictureBox()
        Me.PbDeselectAllPlaces = New System.Windows.Forms.PictureBox()
        Me.ChSavePlaceStatus = New System.Windows.Forms.CheckBox()
        Me.Pic_Gruppe = New System.Windows.Forms.PictureBox()
        Me.grb_PalettenLaufParameter = New System.Windows.Forms.GroupBox()
        Me.Lbl_Anzahl = New System.Windows.Forms.Label()
        Me.Lbl_Offset = New System.Windows.Forms.Label()
        Me.Lbl_SpannplatzRichtungBeschriftung = New System.Windows.Forms.Label()
        Me.Lbl_SpannplatzRichtung = New System.Windows.Forms.Label()
        Me.tbx_SpannplatzRichtungAnzahlDerVersaetze = New System.Windows.Forms.TextBox()
        Me.tbx_SpannplatzRichtungOffset = New System.Windows.Forms.TextBox()
        Me.Lbl_ReihenRichtungBeschriftung = New System.Windows.Forms.Label()
        Me.Lbl_ReihenRichtung = New System.Windows.Forms.Label()
        Me.tbx_ReihenRichtungAnzahlDerVersaetze = New System.Windows.Forms.TextBox()
        Me.tbx_ReihenRichtungOffset = New System.Windows.Forms.TextBox()
        Me.Lbl_AktuellerLauf = New System.Windows.Forms.Label()
        Me.tbx_AktuellerLauf = New System.Windows.Forms.TextBox()
        Me.Lbl_AnzahlDerTeile = New System.Windows.Forms.Label()
        Me.tbx_AnzahlDerTeile = New System.Windows.Forms.TextBox()
        Me.grb_VariablenTabelle = New System.Windows.Forms.GroupBox()
        Me.dgvMessauftragPalettenlaufVariablenShow = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VariablenWert = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.grb_BereicheTabelle = New System.Windows.Forms.GroupBox()
        Me.dgvMessauftragPalettenlaufBereiche = New System.Windows.Forms.DataGridView()
        Me.BereichsName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PPBreiche = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.grb_StartOffsets = New System.Windows.Forms.GroupBox()
        Me.PanStartOffsets = New System.Windows.Forms.Panel()
        Me.tbx_StartOffsetX = New System.Windows.Forms.TextBox()
        Me.tbx_StartOffsetY = New System.Windows.Forms.TextBox()
        Me.tbx_StartOffsetZ = New System.Windows.Forms.TextBox()
        Me.TlpMultiPallet = New System.Windows.Forms.TableLayoutPanel()
        Me.PbLoadMultiPallet = New System.Windows.Forms.PictureBox()
        Me.TbMultiPalletName = New CustControl.CustomTextBox()
        Me.PbSaveMultiPallet = New System.Windows.Forms.PictureBox()
        Me.PbImage = New System.Windows.Forms.PictureBox()
        Me.DgvMultiPallet = New System.Windows.Forms.DataGridView()
        Me.dgvFictureAssignment = New System.Windows.Forms.DataGridView()
        Me.dgvMessauftragListenPalettenlauf = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewImageColumn3 = New System.Windows.Forms.DataGridViewImageColumn()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.RemotePanelRegister = New System.Windows.Forms.TabPage()
        Me.lblPCDMISMessageBox = New System.Windows.Forms.Label()
        Me.LblPcdMsg = New System.Windows.Forms.Label()
        Me.tbxMeinKommentar = New System.Windows.Forms.TextBox()
        Me.butContinue = New System.Windows.Forms.Button()
        Me.butPause = New System.Windows.Forms.Button()
        Me.butEraseHit = New System.Windows.Forms.Button()
        Me.butStop = New System.Windows.Forms.Button()
        Me.butCancel = New System.Windows.Forms.Button()
        Me.LblContinue = New System.Windows.Forms.Label()
        Me.LblPause = New System.Windows.Forms.Label()
        Me.LblEraseHit = New System.Windows.Forms.Label()
        Me.LblStop = New System.Windows.Forms.Label()
        Me.LblCancel = New System.Windows.Forms.Label()
        Me.LblCurrentPallet = New System.Windows.Forms.Label()
        Me.LblCurrentPlace = New System.Windows.Forms.Label()
        Me.LblTimeRemaining = New System.Windows.Forms.Label()
        Me.PP_Fortschritt = New ProgressBarWithCaption()
        Me.TlpUpdate = New System.Windows.Forms.TableLayoutPanel()
        Me.LbUpdate = New System.Windows.Forms.Label()
        Me.BtDownload = New System.Windows.Forms.Button()
        Me.BtClose = New System.Windows.Forms.Button()
        Me.taskmenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolTipFirst = New System.Windows.Forms.ToolTip(Me.components)
        Me.ToolTipPallet = New System.Windows.Forms.ToolTip(Me.components)
        Me.myToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.MessauftragEinrichten = New System.Windows.Forms.OpenFileDialog()
        Me.Ordnerauswahl = New System.Windows.Forms.FolderBrowserDialog()
        Me.AsyncWorker = New System.ComponentModel.BackgroundWorker()
        Me.TimerStarttimer = New System.Windows.Forms.Timer(Me.components)
        Me.TimerOIMitArgumentGestartet = New System.Windows.Forms.Timer(Me.components)
        Me.TimerMessAblaufStart = New System.Windows.Forms.Timer(Me.components)
        Me.PPAuswahl = New System.Windows.Forms.Timer(Me.components)
        Me.TimerBCMessung = New System.Windows.Forms.Timer(Me.components)
        Me.TimerBCFokus = New System.Windows.Forms.Timer(Me.components)
        Me.TimerBCProgrammStart = New System.Windows.Forms.Timer(Me.components)
        Me.TimerBarcodeActiviert = New System.Windows.Forms.Timer(Me.components)
        Me.TimerCopyBarcodeFromFile = New System.Windows.Forms.Timer(Me.components)
        Me.TimerMonitoringBarcodeFileExists = New System.Windows.Forms.Timer(Me.components)
        Me.TimerSetFilter = New System.Windows.Forms.Timer(Me.components)
        Me.TimerProgrammLaufEnde = New System.Windows.Forms.Timer(Me.components)
        Me.TimerProgrammAngehalten = New System.Windows.Forms.Timer(Me.components)
        Me.TimerProgrammAbbruchStarten = New System.Windows.Forms.Timer(Me.components)
        Me.TimerProgrammEndeEinfachlauf = New System.Windows.Forms.Timer(Me.components)
        Me.TimerProgrammEndeMehrfachlauf = New System.Windows.Forms.Timer(Me.components)
        Me.TimerProgrammEndePalettenlauf = New System.Windows.Forms.Timer(Me.components)
        Me.TimerProgrammAngehaltenEinfachlauf = New System.Windows.Forms.Timer(Me.components)
        Me.TimerProzesseGeschlossenEinfachlauf = New System.Windows.Forms.Timer(Me.components)
        Me.TimerProzesseGeschlossenMehrfachlauf = New System.Windows.Forms.Timer(Me.components)
        Me.TimerProzesseGeschlossenPalettenlauf = New System.Windows.Forms.Timer(Me.components)
        Me.TimerRahmenFarbeProzesseUmschalten = New System.Windows.Forms.Timer(Me.components)
        Me.TimerLaufFreigabePalettenlauf = New System.Windows.Forms.Timer(Me.components)
        Me.TimerMsgBoxUpdate = New System.Windows.Forms.Timer(Me.components)
        Me.TimerEingabeFeldTimer = New System.Windows.Forms.Timer(Me.components)
        Me.TimerTasteranzeigeMonitor = New System.Windows.Forms.Timer(Me.components)
        Me.TimerEventsStarter = New System.Windows.Forms.Timer(Me.components)
        Me.TimerRunPartProgram = New System.Windows.Forms.Timer(Me.components)
        Me.TimerMultiPallet = New System.Windows.Forms.Timer(Me.components)
        Me.TimerAfterPCDMISStart = New System.Windows.Forms.Timer(Me.components)
        Me.TimerCloseProcess = New System.Windows.Forms.Timer(Me.components)
        Me.MenuLeiste.SuspendLayout()
        Me.tooStatus.SuspendLayout()
        Me.TlpHome.SuspendLayout()
        Me.RegisterKarten.SuspendLayout()
        Me.EinzelllaufRegister.SuspendLayout()
        CType(Me.dgvMessauftragEinzell, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MehrfacheLaufRegister.SuspendLayout()
        Me.grp_Anzeigemodus.SuspendLayout()
        Me.PanLoadRemove.SuspendLayout()
        CType(Me.dgvMessauftragMehrfachlauf, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvMessauftragListen, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PalettenLaufRegister.SuspendLayout()
        Me.grpAnzeigemodusPalettenlauf.SuspendLayout()
        Me.Pan1.SuspendLayout()
        CType(Me.pic_Teil, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PbSelectAllPlaces, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PbDeselectAllPlaces, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic_Gruppe, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grb_PalettenLaufParameter.SuspendLayout()
        Me.grb_VariablenTabelle.SuspendLayout()
        CType(Me.dgvMessauftragPalettenlaufVariablenShow, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grb_BereicheTabelle.SuspendLayout()
        CType(Me.dgvMessauftragPalettenlaufBereiche, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grb_StartOffsets.SuspendLayout()
        Me.PanStartOffsets.SuspendLayout()
        Me.TlpMultiPallet.SuspendLayout()
        CType(Me.PbLoadMultiPallet, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PbSaveMultiPallet, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PbImage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DgvMultiPallet, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvFictureAssignment, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvMessauftragListenPalettenlauf, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.RemotePanelRegister.SuspendLayout()
        Me.TlpUpdate.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuLeiste
        '
        Me.MenuLeiste.BackColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(46, Byte), Integer), CType(CType(53, Byte), Integer))
        Me.MenuLeiste.Font = New System.Drawing.Font("Open Sans", 9.75!)
        Me.MenuLeiste.ForeColor = System.Drawing.Color.White
        Me.MenuLeiste.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DateiMenu, Me.ListeMenu, Me.MessauftragMenu, Me.ExtrasMenu, Me.InfoMenu, Me.MenueBarcodeFileReadingActivate, Me.tbxBarkodeStart, Me.MnuFlash})
        Me.MenuLeiste.Location = New System.Drawing.Point(0, 0)
        Me.MenuLeiste.Name = "MenuLeiste"
        Me.MenuLeiste.Size = New System.Drawing.Size(1024, 27)
        Me.MenuLeiste.TabIndex = 0
        '
        'DateiMenu
        '
        Me.DateiMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ProgrammStartenMenu, Me.MenuStartMessungErneut, Me.PalettenprogrammStartenMenu, Me.ProgrammSchließenMenu, Me.KonfigurierenMenu, Me.SpracheMenu, Me.BeendenMenu})
        Me.DateiMenu.Name = "DateiMenu"
        Me.ProgrammStartenMenu.Name = "ProgrammStartenMenu"
        Me.MenuStartMessungErneut.Name = "MenuStartMessungErneut"
        Me.MenuStartMessungErneut.Text = "Measure again"
        Me.PalettenprogrammStartenMenu.Name = "PalettenprogrammStartenMenu"
        Me.PalettenprogrammStartenMenu.Visible = False
        Me.ProgrammSchließenMenu.Name = "ProgrammSchließenMenu"
        Me.KonfigurierenMenu.Image = Global.PCDMIS_OI.My.Resources.Resources.Config
        Me.KonfigurierenMenu.Name = "KonfigurierenMenu"
        Me.SpracheMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuDeutsch, Me.MenuEnglisch, Me.MenuPolnisch, Me.MenuNiederlaendisch, Me.MenuFranzoesisch, Me.MenuSpanisch})
        Me.SpracheMenu.Image = Global.PCDMIS_OI.My.Resources.Resources.Language
        Me.SpracheMenu.Name = "SpracheMenu"
        Me.MenuDeutsch.Image = Global.PCDMIS_OI.My.Resources.Resources.flag_germany
        Me.MenuDeutsch.Name = "MenuDeutsch"
        Me.MenuEnglisch.Image = Global.PCDMIS_OI.My.Resources.Resources.flag_great_britain
        Me.MenuEnglisch.Name = "MenuEnglisch"
        Me.MenuPolnisch.Image = Global.PCDMIS_OI.My.Resources.Resources.flag_poland
        Me.MenuPolnisch.Name = "MenuPolnisch"
        Me.MenuNiederlaendisch.Image = Global.PCDMIS_OI.My.Resources.Resources.flag_netherlands
        Me.MenuNiederlaendisch.Name = "MenuNiederlaendisch"
        Me.MenuFranzoesisch.Image = Global.PCDMIS_OI.My.Resources.Resources.flag_france
        Me.MenuFranzoesisch.Name = "MenuFranzoesisch"
        Me.MenuSpanisch.Image = Global.PCDMIS_OI.My.Resources.Resources.flag_spain
        Me.MenuSpanisch.Name = "MenuSpanisch"
        Me.BeendenMenu.Image = Global.PCDMIS_OI.My.Resources.Resources.FileClose
        Me.BeendenMenu.Name = "BeendenMenu"
        '
        'ListeMenu
        '
        Me.ListeMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NeuMenue, Me.ListeLadenMenu, Me.ListeSpeichernMenu, Me.ListenSpeichernMenu, Me.ImportMenu, Me.StartargumentlisteEinrichtenMenu})
        Me.ListeMenu.Name = "ListeMenu"
        Me.NeuMenue.Image = Global.PCDMIS_OI.My.Resources.Resources.FileNew
        Me.NeuMenue.Name = "NeuMenue"
        Me.ListeLadenMenu.Image = Global.PCDMIS_OI.My.Resources.Resources.FileOpen
        Me.ListeLadenMenu.Name = "ListeLadenMenu"
        Me.ListeSpeichernMenu.Image = Global.PCDMIS_OI.My.Resources.Resources.FileSave
        Me.ListeSpeichernMenu.Name = "ListeSpeichernMenu"
        Me.ListenSpeichernMenu.Image = Global.PCDMIS_OI.My.Resources.Resources.ListSave
        Me.ListenSpeichernMenu.Name = "ListenSpeichernMenu"
        Me.ListenSpeichernMenu.Text = "Listen speichern"
        Me.ImportMenu.Image = Global.PCDMIS_OI.My.Resources.Resources.Import
        Me.ImportMenu.Name = "ImportMenu"
        Me.StartargumentlisteEinrichtenMenu.Name = "StartargumentlisteEinrichtenMenu"
        '
        'MessauftragMenu
        '
        Me.MessauftragMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NeuMenu, Me.OeffnenMenu, Me.SpeichernMenu, Me.ImportierenMenu, Me.ProgrammeAusOrdnerMenu})
        Me.MessauftragMenu.Name = "MessauftragMenu"
        Me.NeuMenu.Image = Global.PCDMIS_OI.My.Resources.Resources.FileNew
        Me.NeuMenu.Name = "NeuMenu"
        Me.OeffnenMenu.Image = Global.PCDMIS_OI.My.Resources.Resources.FileOpen
        Me.OeffnenMenu.Name = "OeffnenMenu"
        Me.SpeichernMenu.Image = Global.PCDMIS_OI.My.Resources.Resources.FileSave
        Me.SpeichernMenu.Name = "SpeichernMenu"
        Me.ImportierenMenu.Image = Global.PCDMIS_OI.My.Resources.Resources.Import
        Me.ImportierenMenu.Name = "ImportierenMenu"
        Me.ProgrammeAusOrdnerMenu.Image = Global.PCDMIS_OI.My.Resources.Resources.FolderOpen
        Me.ProgrammeAusOrdnerMenu.Name = "ProgrammeAusOrdnerMenu"
        '
        'ExtrasMenu
        '
        Me.ExtrasMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EinstellungenMenu, Me.SicherheitMenu, Me.SprungInBarcodeBereichMenu, Me.SprungInBarcodeBereichMenu2})
        Me.ExtrasMenu.Name = "ExtrasMenu"
        Me.EinstellungenMenu.Image = Global.PCDMIS_OI.My.Resources.Resources.Settings
        Me.EinstellungenMenu.Name = "EinstellungenMenu"
        Me.SicherheitMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ProgrammSperrenEndsperrenMenu})
        Me.SicherheitMenu.Image = Global.PCDMIS_OI.My.Resources.Resources.Protection
        Me.SicherheitMenu.Name = "SicherheitMenu"
        Me.ProgrammSperrenEndsperrenMenu.Image = Global.PCDMIS_OI.My.Resources.Resources.Lock
        Me.ProgrammSperrenEndsperrenMenu.Name = "ProgrammSperrenEndsperrenMenu"
        Me.SprungInBarcodeBereichMenu.Image = Global.PCDMIS_OI.My.Resources.Resources.BarcodeF9
        Me.SprungInBarcodeBereichMenu.Name = "SprungInBarcodeBereichMenu"
        Me.SprungInBarcodeBereichMenu.ShortcutKeys = System.Windows.Forms.Keys.F9
        Me.SprungInBarcodeBereichMenu.Text = "Sprung in Barcodebereich"
        Me.SprungInBarcodeBereichMenu2.Name = "SprungInBarcodeBereichMenu2"
        Me.SprungInBarcodeBereichMenu2.Text = "Sprung in Barcodebereich"
        Me.SprungInBarcodeBereichMenu2.Visible = False
        '
        'InfoMenu
        '
        Me.InfoMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuManual, Me.MnuChanges, Me.MnuIdeaCenter, Me.LizenzinfoMenu, Me.MnuAbout})
        Me.InfoMenu.Name = "InfoMenu"
        Me.MnuManual.Image = Global.PCDMIS_OI.My.Resources.Resources.Manual
        Me.MnuManual.Name = "MnuManual"
        Me.MnuChanges.Image = Global.PCDMIS_OI.My.Resources.Resources.Readme
        Me.MnuChanges.Name = "MnuChanges"
        Me.MnuIdeaCenter.Image = Global.PCDMIS_OI.My.Resources.Resources.Idea
        Me.MnuIdeaCenter.Name = "MnuIdeaCenter"
        Me.LizenzinfoMenu.Image = Global.PCDMIS_OI.My.Resources.Resources.License
        Me.LizenzinfoMenu.Name = "LizenzinfoMenu"
        Me.MnuAbout.Image = Global.PCDMIS_OI.My.Resources.Resources.Info
        Me.MnuAbout.Name = "MnuAbout"
        '
        'MenueBarcodeFileReadingActivate
        '
        Me.MenueBarcodeFileReadingActivate.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.MenueBarcodeFileReadingActivate.Image = Global.PCDMIS_OI.My.Resources.Resources.Barcode
        Me.MenueBarcodeFileReadingActivate.Name = "MenueBarcodeFileReadingActivate"
        '
        'tbxBarkodeStart
        '
        Me.tbxBarkodeStart.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.tbxBarkodeStart.Name = "tbxBarkodeStart"
        Me.tbxBarkodeStart.Size = New System.Drawing.Size(250, 23)
        Me.tbxBarkodeStart.Visible = False
        '
        'MnuFlash
        '
        Me.MnuFlash.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.MnuFlash.Image = Global.PCDMIS_OI.My.Resources.Resources.Flash
        Me.MnuFlash.Name = "MnuFlash"
        Me.MnuFlash.Visible = False
        '
        'tooStatus
        '
        Me.tooStatus.BackColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(46, Byte), Integer), CType(CType(53, Byte), Integer))
        Me.tooStatus.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StatusText, Me.butStartPalletRun})
        Me.tooStatus.Location = New System.Drawing.Point(0, 718)
        Me.tooStatus.Name = "tooStatus"
        Me.tooStatus.Size = New System.Drawing.Size(1024, 30)
        Me.tooStatus.TabIndex = 2
        Me.StatusText.Font = New System.Drawing.Font("Open Sans", 9.75!)
        Me.StatusText.ForeColor = System.Drawing.Color.White
        Me.StatusText.Name = "StatusText"
        Me.StatusText.Spring = True
        Me.StatusText.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.butStartPalletRun.Image = Global.PCDMIS_OI.My.Resources.Resources.Play
        Me.butStartPalletRun.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.butStartPalletRun.Name = "butStartPalletRun"
        Me.butStartPalletRun.Visible = False
        '
        'TlpHome
        '
        Me.TlpHome.BackColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(46, Byte), Integer), CType(CType(53, Byte), Integer))
        Me.TlpHome.ColumnCount = 4
        Me.TlpHome.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TlpHome.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TlpHome.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TlpHome.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TlpHome.Controls.Add(Me.LblSingle, 0, 0)
        Me.TlpHome.Controls.Add(Me.LblMulti, 1, 0)
        Me.TlpHome.Controls.Add(Me.LblPallet, 2, 0)
        Me.TlpHome.Controls.Add(Me.LblRemote, 3, 0)
        Me.TlpHome.Controls.Add(Me.RegisterKarten, 0, 1)
        Me.TlpHome.Controls.Add(Me.TlpUpdate, 0, 2)
        Me.TlpHome.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TlpHome.Location = New System.Drawing.Point(0, 27)
        Me.TlpHome.Name = "TlpHome"
        Me.TlpHome.RowCount = 3
        Me.TlpHome.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.TlpHome.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TlpHome.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TlpHome.Size = New System.Drawing.Size(1024, 691)
        Me.TlpHome.TabIndex = 1
        '
        'LblSingle, LblMulti, LblPallet, LblRemote
        '
        Me.LblSingle.Cursor = System.Windows.Forms.Cursors.Hand
        Me.LblSingle.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LblSingle.Font = New System.Drawing.Font("Open Sans", 12.0!)
        Me.LblSingle.ForeColor = System.Drawing.Color.DarkGray
        Me.LblSingle.Name = "LblSingle"
        Me.LblSingle.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LblMulti.Cursor = System.Windows.Forms.Cursors.Hand
        Me.LblMulti.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LblMulti.Font = New System.Drawing.Font("Open Sans", 12.0!)
        Me.LblMulti.ForeColor = System.Drawing.Color.DarkGray
        Me.LblMulti.Name = "LblMulti"
        Me.LblMulti.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LblPallet.Cursor = System.Windows.Forms.Cursors.Hand
        Me.LblPallet.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LblPallet.Font = New System.Drawing.Font("Open Sans", 12.0!)
        Me.LblPallet.ForeColor = System.Drawing.Color.DarkGray
        Me.LblPallet.Name = "LblPallet"
        Me.LblPallet.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LblRemote.Cursor = System.Windows.Forms.Cursors.Hand
        Me.LblRemote.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LblRemote.Font = New System.Drawing.Font("Open Sans", 12.0!)
        Me.LblRemote.ForeColor = System.Drawing.Color.DarkGray
        Me.LblRemote.Name = "LblRemote"
        Me.LblRemote.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LblRemote.Visible = False
        '
        'RegisterKarten
        '
        Me.TlpHome.SetColumnSpan(Me.RegisterKarten, 4)
        Me.RegisterKarten.Appearance = System.Windows.Forms.TabAppearance.Buttons
        Me.RegisterKarten.Controls.Add(Me.EinzelllaufRegister)
        Me.RegisterKarten.Controls.Add(Me.MehrfacheLaufRegister)
        Me.RegisterKarten.Controls.Add(Me.PalettenLaufRegister)
        Me.RegisterKarten.Controls.Add(Me.RemotePanelRegister)
        Me.RegisterKarten.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RegisterKarten.Font = New System.Drawing.Font("Open Sans", 9.75!)
        Me.RegisterKarten.ItemSize = New System.Drawing.Size(0, 1)
        Me.RegisterKarten.Name = "RegisterKarten"
        Me.RegisterKarten.SelectedIndex = 0
        Me.RegisterKarten.SizeMode = System.Windows.Forms.TabSizeMode.Fixed
        Me.RegisterKarten.TabIndex = 4
        '
        'EinzelllaufRegister
        '
        Me.EinzelllaufRegister.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(56, Byte), Integer), CType(CType(63, Byte), Integer))
        Me.EinzelllaufRegister.Controls.Add(Me.tbx_PPFilter)
        Me.EinzelllaufRegister.Controls.Add(Me.LblSeachBy)
        Me.EinzelllaufRegister.Controls.Add(Me.CbSearchBy)
        Me.EinzelllaufRegister.Controls.Add(Me.dgvMessauftragEinzell)
        Me.EinzelllaufRegister.Name = "EinzelllaufRegister"
        Me.EinzelllaufRegister.Size = New System.Drawing.Size(1010, 600)
        Me.tbx_PPFilter.Location = New System.Drawing.Point(4, 6)
        Me.tbx_PPFilter.Name = "tbx_PPFilter"
        Me.tbx_PPFilter.Size = New System.Drawing.Size(300, 26)
        Me.LblSeachBy.AutoSize = True
        Me.LblSeachBy.ForeColor = System.Drawing.Color.White
        Me.LblSeachBy.Location = New System.Drawing.Point(320, 10)
        Me.LblSeachBy.Name = "LblSeachBy"
        Me.CbSearchBy.Location = New System.Drawing.Point(440, 6)
        Me.CbSearchBy.Name = "CbSearchBy"
        Me.CbSearchBy.Size = New System.Drawing.Size(220, 26)
        '
        'dgvMessauftragEinzell
        '
        Me.dgvMessauftragEinzell.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvMessauftragEinzell.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.NummerEinzell, Me.Bild, Me.ProgrammEinzell, Me.PfadEinzell, Me.BildPfad, Me.BarCode})
        Me.dgvMessauftragEinzell.Location = New System.Drawing.Point(4, 40)
        Me.dgvMessauftragEinzell.Name = "dgvMessauftragEinzell"
        Me.dgvMessauftragEinzell.Size = New System.Drawing.Size(1000, 556)
        Me.NummerEinzell.Name = "Nummer_Einzell"
        Me.Bild.Name = "Grafik_Einzell"
        Me.ProgrammEinzell.Name = "Programm_Einzell"
        Me.PfadEinzell.Name = "Pfad_Einzell"
        Me.BildPfad.Name = "BildPfad_Einzell"
        Me.BarCode.Name = "Barcode_Einzell"
        '
        'MehrfacheLaufRegister
        '
        Me.MehrfacheLaufRegister.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(56, Byte), Integer), CType(CType(63, Byte), Integer))
        Me.MehrfacheLaufRegister.Controls.Add(Me.grp_Anzeigemodus)
        Me.MehrfacheLaufRegister.Controls.Add(Me.PanLoadRemove)
        Me.MehrfacheLaufRegister.Controls.Add(Me.but_MessungStarten)
        Me.MehrfacheLaufRegister.Controls.Add(Me.dgvMessauftragMehrfachlauf)
        Me.MehrfacheLaufRegister.Controls.Add(Me.dgvMessauftragListen)
        Me.MehrfacheLaufRegister.Name = "MehrfacheLaufRegister"
        Me.MehrfacheLaufRegister.Size = New System.Drawing.Size(1010, 600)
        Me.grp_Anzeigemodus.Controls.Add(Me.rbt_AnsichtListe)
        Me.grp_Anzeigemodus.Controls.Add(Me.rbt_AnsichtListen)
        Me.grp_Anzeigemodus.ForeColor = System.Drawing.Color.White
        Me.grp_Anzeigemodus.Location = New System.Drawing.Point(4, 2)
        Me.grp_Anzeigemodus.Name = "grp_Anzeigemodus"
        Me.grp_Anzeigemodus.Size = New System.Drawing.Size(320, 54)
        Me.rbt_AnsichtListe.AutoSize = True
        Me.rbt_AnsichtListe.Location = New System.Drawing.Point(10, 22)
        Me.rbt_AnsichtListe.Name = "rbt_AnsichtListe"
        Me.rbt_AnsichtListen.AutoSize = True
        Me.rbt_AnsichtListen.Location = New System.Drawing.Point(160, 22)
        Me.rbt_AnsichtListen.Name = "rbt_AnsichtListen"
        Me.PanLoadRemove.Controls.Add(Me.but_PPHinzu)
        Me.PanLoadRemove.Controls.Add(Me.BtClearList)
        Me.PanLoadRemove.Controls.Add(Me.BtClearUnlocked)
        Me.PanLoadRemove.Controls.Add(Me.BtClearLocked)
        Me.PanLoadRemove.Location = New System.Drawing.Point(330, 6)
        Me.PanLoadRemove.Name = "PanLoadRemove"
        Me.PanLoadRemove.Size = New System.Drawing.Size(180, 46)
        Me.but_PPHinzu.BackgroundImage = Global.PCDMIS_OI.My.Resources.Resources.AddFile
        Me.but_PPHinzu.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.but_PPHinzu.Location = New System.Drawing.Point(0, 2)
        Me.but_PPHinzu.Name = "but_PPHinzu"
        Me.but_PPHinzu.Size = New System.Drawing.Size(42, 42)
        Me.BtClearList.BackgroundImage = Global.PCDMIS_OI.My.Resources.Resources.RemoveFile
        Me.BtClearList.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.BtClearList.Location = New System.Drawing.Point(45, 2)
        Me.BtClearList.Name = "BtClearList"
        Me.BtClearList.Size = New System.Drawing.Size(42, 42)
        Me.BtClearUnlocked.BackgroundImage = Global.PCDMIS_OI.My.Resources.Resources.RemoveUnlocked
        Me.BtClearUnlocked.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.BtClearUnlocked.Location = New System.Drawing.Point(90, 2)
        Me.BtClearUnlocked.Name = "BtClearUnlocked"
        Me.BtClearUnlocked.Size = New System.Drawing.Size(42, 42)
        Me.BtClearLocked.BackgroundImage = Global.PCDMIS_OI.My.Resources.Resources.RemoveLocked
        Me.BtClearLocked.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.BtClearLocked.Location = New System.Drawing.Point(135, 2)
        Me.BtClearLocked.Name = "BtClearLocked"
        Me.BtClearLocked.Size = New System.Drawing.Size(42, 42)
        Me.but_MessungStarten.BackgroundImage = Global.PCDMIS_OI.My.Resources.Resources.Play
        Me.but_MessungStarten.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.but_MessungStarten.Enabled = False
        Me.but_MessungStarten.Location = New System.Drawing.Point(520, 8)
        Me.but_MessungStarten.Name = "but_MessungStarten"
        Me.but_MessungStarten.Size = New System.Drawing.Size(42, 42)
        '
        'dgvMessauftragMehrfachlauf
        '
        Me.dgvMessauftragMehrfachlauf.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvMessauftragMehrfachlauf.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Nummer, Me.Programm, Me.Pfad, Me.Kommentar, Me.Messen, Me.ColCheck})
        Me.dgvMessauftragMehrfachlauf.Location = New System.Drawing.Point(4, 60)
        Me.dgvMessauftragMehrfachlauf.Name = "dgvMessauftragMehrfachlauf"
        Me.dgvMessauftragMehrfachlauf.Size = New System.Drawing.Size(1000, 536)
        Me.Nummer.Name = "Nummer_Mehrfach"
        Me.Programm.Name = "Programm_Mehrfach"
        Me.Pfad.Name = "Pfad_Mehrfach"
        Me.Kommentar.Name = "Kommentar_Mehrfach"
        Me.Messen.Name = "Freigabe_Mehrfach"
        Me.ColCheck.Name = "ColCheck"
        '
        'dgvMessauftragListen
        '
        Me.dgvMessauftragListen.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvMessauftragListen.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.NummerListe, Me.BildListe, Me.ListeListe, Me.PfadListe, Me.BildPfadListe, Me.BCListe})
        Me.dgvMessauftragListen.Location = New System.Drawing.Point(4, 60)
        Me.dgvMessauftragListen.Name = "dgvMessauftragListen"
        Me.dgvMessauftragListen.Size = New System.Drawing.Size(1000, 536)
        Me.dgvMessauftragListen.Visible = False
        Me.NummerListe.Name = "Nummer_Liste"
        Me.BildListe.Name = "Grafik_Liste"
        Me.ListeListe.Name = "Liste_Liste"
        Me.PfadListe.Name = "Pfad_Liste"
        Me.BildPfadListe.Name = "BildPfad_Liste"
        Me.BCListe.Name = "Barcode_Liste"
        '
        'PalettenLaufRegister
        '
        Me.PalettenLaufRegister.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(56, Byte), Integer), CType(CType(63, Byte), Integer))
        Me.PalettenLaufRegister.Controls.Add(Me.grpAnzeigemodusPalettenlauf)
        Me.PalettenLaufRegister.Controls.Add(Me.Pan1)
        Me.PalettenLaufRegister.Controls.Add(Me.grb_PalettenLaufParameter)
        Me.PalettenLaufRegister.Controls.Add(Me.grb_VariablenTabelle)
        Me.PalettenLaufRegister.Controls.Add(Me.grb_BereicheTabelle)
        Me.PalettenLaufRegister.Controls.Add(Me.grb_StartOffsets)
        Me.PalettenLaufRegister.Controls.Add(Me.TlpMultiPallet)
        Me.PalettenLaufRegister.Controls.Add(Me.dgvFictureAssignment)
        Me.PalettenLaufRegister.Controls.Add(Me.dgvMessauftragListenPalettenlauf)
        Me.PalettenLaufRegister.ForeColor = System.Drawing.Color.White
        Me.PalettenLaufRegister.Name = "PalettenLaufRegister"
        Me.PalettenLaufRegister.Size = New System.Drawing.Size(1010, 600)
        Me.grpAnzeigemodusPalettenlauf.Controls.Add(Me.rbtAnsichtProgrammeinstellungen)
        Me.grpAnzeigemodusPalettenlauf.Controls.Add(Me.rbtAuflistungPalettenlauf)
        Me.grpAnzeigemodusPalettenlauf.Controls.Add(Me.RbMultiPallet)
        Me.grpAnzeigemodusPalettenlauf.ForeColor = System.Drawing.Color.White
        Me.grpAnzeigemodusPalettenlauf.Location = New System.Drawing.Point(4, 2)
        Me.grpAnzeigemodusPalettenlauf.Name = "grpAnzeigemodusPalettenlauf"
        Me.grpAnzeigemodusPalettenlauf.Size = New System.Drawing.Size(300, 100)
        Me.rbtAnsichtProgrammeinstellungen.AutoSize = True
        Me.rbtAnsichtProgrammeinstellungen.Location = New System.Drawing.Point(10, 20)
        Me.rbtAnsichtProgrammeinstellungen.Name = "rbtAnsichtProgrammeinstellungen"
        Me.rbtAuflistungPalettenlauf.AutoSize = True
        Me.rbtAuflistungPalettenlauf.Location = New System.Drawing.Point(10, 45)
        Me.rbtAuflistungPalettenlauf.Name = "rbtAuflistungPalettenlauf"
        Me.RbMultiPallet.AutoSize = True
        Me.RbMultiPallet.Location = New System.Drawing.Point(10, 70)
        Me.RbMultiPallet.Name = "RbMultiPallet"
        '
        'Pan1
        '
        Me.Pan1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Pan1.Controls.Add(Me.lbl_PPBeschriftung)
        Me.Pan1.Controls.Add(Me.lbl_AusgewaehltesProgramm)
        Me.Pan1.Controls.Add(Me.BtLoadRoutine)
        Me.Pan1.Controls.Add(Me.but_Palettenprogramm_Start)
        Me.Pan1.Controls.Add(Me.butConfigPallet)
        Me.Pan1.Controls.Add(Me.pic_Teil)
        Me.Pan1.Controls.Add(Me.TbStartCode)
        Me.Pan1.Controls.Add(Me.cbx_ProgrammAmEndeSchliessen)
        Me.Pan1.Controls.Add(Me.cbx_VariableCurRunImPPAktuallisieren)
        Me.Pan1.Controls.Add(Me.cbx_KommentarVariableAktuallisieren)
        Me.Pan1.Controls.Add(Me.lbl_ListeDerExtAusrichtungen)
        Me.Pan1.Controls.Add(Me.cbx_ListeDerExtAusrichtungen)
        Me.Pan1.Controls.Add(Me.tbxBarkodeProgrammListePalettenlauf)
        Me.Pan1.Controls.Add(Me.ChkAllPlaces)
        Me.Pan1.Controls.Add(Me.PbSelectAllPlaces)
        Me.Pan1.Controls.Add(Me.PbDeselectAllPlaces)
        Me.Pan1.Controls.Add(Me.ChSavePlaceStatus)
        Me.Pan1.Controls.Add(Me.Pic_Gruppe)
        Me.Pan1.Location = New System.Drawing.Point(310, 2)
        Me.Pan1.Name = "Pan1"
        Me.Pan1.Size = New System.Drawing.Size(694, 200)
        Me.lbl_PPBeschriftung.AutoSize = True
        Me.lbl_PPBeschriftung.Location = New System.Drawing.Point(5, 6)
        Me.lbl_PPBeschriftung.Name = "lbl_PPBeschriftung"
        Me.lbl_AusgewaehltesProgramm.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_AusgewaehltesProgramm.Location = New System.Drawing.Point(5, 28)
        Me.lbl_AusgewaehltesProgramm.Name = "lbl_AusgewaehltesProgramm"
        Me.lbl_AusgewaehltesProgramm.Size = New System.Drawing.Size(400, 24)
        Me.lbl_AusgewaehltesProgramm.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtLoadRoutine.BackgroundImage = Global.PCDMIS_OI.My.Resources.Resources.MROpen
        Me.BtLoadRoutine.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.BtLoadRoutine.Location = New System.Drawing.Point(415, 10)
        Me.BtLoadRoutine.Name = "BtLoadRoutine"
        Me.BtLoadRoutine.Size = New System.Drawing.Size(42, 42)
        Me.but_Palettenprogramm_Start.BackgroundImage = Global.PCDMIS_OI.My.Resources.Resources.Play
        Me.but_Palettenprogramm_Start.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.but_Palettenprogramm_Start.Enabled = False
        Me.but_Palettenprogramm_Start.Location = New System.Drawing.Point(460, 10)
        Me.but_Palettenprogramm_Start.Name = "but_Palettenprogramm_Start"
        Me.but_Palettenprogramm_Start.Size = New System.Drawing.Size(42, 42)
        Me.butConfigPallet.BackgroundImage = Global.PCDMIS_OI.My.Resources.Resources.PalletOff
        Me.butConfigPallet.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.butConfigPallet.Location = New System.Drawing.Point(505, 10)
        Me.butConfigPallet.Name = "butConfigPallet"
        Me.butConfigPallet.Size = New System.Drawing.Size(42, 42)
        Me.pic_Teil.Location = New System.Drawing.Point(560, 4)
        Me.pic_Teil.Name = "pic_Teil"
        Me.pic_Teil.Size = New System.Drawing.Size(128, 110)
        Me.pic_Teil.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.TbStartCode.Location = New System.Drawing.Point(5, 60)
        Me.TbStartCode.Name = "TbStartCode"
        Me.TbStartCode.Size = New System.Drawing.Size(400, 26)
        Me.cbx_ProgrammAmEndeSchliessen.AutoSize = True
        Me.cbx_ProgrammAmEndeSchliessen.Location = New System.Drawing.Point(5, 92)
        Me.cbx_ProgrammAmEndeSchliessen.Name = "cbx_ProgrammAmEndeSchliessen"
        Me.cbx_VariableCurRunImPPAktuallisieren.AutoSize = True
        Me.cbx_VariableCurRunImPPAktuallisieren.Location = New System.Drawing.Point(5, 114)
        Me.cbx_VariableCurRunImPPAktuallisieren.Name = "cbx_VariableCurRunImPPAktuallisieren"
        Me.cbx_KommentarVariableAktuallisieren.AutoSize = True
        Me.cbx_KommentarVariableAktuallisieren.Location = New System.Drawing.Point(5, 136)
        Me.cbx_KommentarVariableAktuallisieren.Name = "cbx_KommentarVariableAktuallisieren"
        Me.lbl_ListeDerExtAusrichtungen.AutoSize = True
        Me.lbl_ListeDerExtAusrichtungen.Location = New System.Drawing.Point(5, 168)
        Me.lbl_ListeDerExtAusrichtungen.Name = "lbl_ListeDerExtAusrichtungen"
        Me.cbx_ListeDerExtAusrichtungen.Location = New System.Drawing.Point(205, 164)
        Me.cbx_ListeDerExtAusrichtungen.Items.AddRange(New Object() {""})
        Me.cbx_ListeDerExtAusrichtungen.Name = "cbx_ListeDerExtAusrichtungen"
        Me.cbx_ListeDerExtAusrichtungen.Size = New System.Drawing.Size(200, 26)
        Me.tbxBarkodeProgrammListePalettenlauf.Location = New System.Drawing.Point(415, 166)
        Me.tbxBarkodeProgrammListePalettenlauf.Name = "tbxBarkodeProgrammListePalettenlauf"
        Me.tbxBarkodeProgrammListePalettenlauf.Size = New System.Drawing.Size(135, 23)
        Me.tbxBarkodeProgrammListePalettenlauf.Visible = False
        Me.ChkAllPlaces.AutoSize = True
        Me.ChkAllPlaces.Location = New System.Drawing.Point(415, 64)
        Me.ChkAllPlaces.Name = "ChkAllPlaces"
        Me.PbSelectAllPlaces.Image = Global.PCDMIS_OI.My.Resources.Resources.MarkAll
        Me.PbSelectAllPlaces.Location = New System.Drawing.Point(415, 90)
        Me.PbSelectAllPlaces.Name = "PbSelectAllPlaces"
        Me.PbSelectAllPlaces.Size = New System.Drawing.Size(28, 28)
        Me.PbSelectAllPlaces.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PbDeselectAllPlaces.Image = Global.PCDMIS_OI.My.Resources.Resources.UnmarkAll
        Me.PbDeselectAllPlaces.Location = New System.Drawing.Point(450, 90)
        Me.PbDeselectAllPlaces.Name = "PbDeselectAllPlaces"
        Me.PbDeselectAllPlaces.Size = New System.Drawing.Size(28, 28)
        Me.PbDeselectAllPlaces.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.ChSavePlaceStatus.AutoSize = True
        Me.ChSavePlaceStatus.Location = New System.Drawing.Point(415, 126)
        Me.ChSavePlaceStatus.Name = "ChSavePlaceStatus"
        Me.Pic_Gruppe.Location = New System.Drawing.Point(560, 120)
        Me.Pic_Gruppe.Name = "Pic_Gruppe"
        Me.Pic_Gruppe.Size = New System.Drawing.Size(128, 76)
        Me.Pic_Gruppe.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        '
        'grb_PalettenLaufParameter
        '
        Me.grb_PalettenLaufParameter.Controls.Add(Me.Lbl_Anzahl)
        Me.grb_PalettenLaufParameter.Controls.Add(Me.Lbl_Offset)
        Me.grb_PalettenLaufParameter.Controls.Add(Me.Lbl_SpannplatzRichtungBeschriftung)
        Me.grb_PalettenLaufParameter.Controls.Add(Me.Lbl_SpannplatzRichtung)
        Me.grb_PalettenLaufParameter.Controls.Add(Me.tbx_SpannplatzRichtungAnzahlDerVersaetze)
        Me.grb_PalettenLaufParameter.Controls.Add(Me.tbx_SpannplatzRichtungOffset)
        Me.grb_PalettenLaufParameter.Controls.Add(Me.Lbl_ReihenRichtungBeschriftung)
        Me.grb_PalettenLaufParameter.Controls.Add(Me.Lbl_ReihenRichtung)
        Me.grb_PalettenLaufParameter.Controls.Add(Me.tbx_ReihenRichtungAnzahlDerVersaetze)
        Me.grb_PalettenLaufParameter.Controls.Add(Me.tbx_ReihenRichtungOffset)
        Me.grb_PalettenLaufParameter.Controls.Add(Me.Lbl_AktuellerLauf)
        Me.grb_PalettenLaufParameter.Controls.Add(Me.tbx_AktuellerLauf)
        Me.grb_PalettenLaufParameter.Controls.Add(Me.Lbl_AnzahlDerTeile)
        Me.grb_PalettenLaufParameter.Controls.Add(Me.tbx_AnzahlDerTeile)
        Me.grb_PalettenLaufParameter.ForeColor = System.Drawing.Color.White
        Me.grb_PalettenLaufParameter.Location = New System.Drawing.Point(4, 206)
        Me.grb_PalettenLaufParameter.Name = "grb_PalettenLaufParameter"
        Me.grb_PalettenLaufParameter.Size = New System.Drawing.Size(420, 160)
        Me.Lbl_Anzahl.AutoSize = True
        Me.Lbl_Anzahl.Location = New System.Drawing.Point(180, 20)
        Me.Lbl_Anzahl.Name = "Lbl_Anzahl"
        Me.Lbl_Offset.AutoSize = True
        Me.Lbl_Offset.Location = New System.Drawing.Point(290, 20)
        Me.Lbl_Offset.Name = "Lbl_Offset"
        Me.Lbl_SpannplatzRichtungBeschriftung.AutoSize = True
        Me.Lbl_SpannplatzRichtungBeschriftung.Location = New System.Drawing.Point(6, 45)
        Me.Lbl_SpannplatzRichtungBeschriftung.Name = "Lbl_SpannplatzRichtungBeschriftung"
        Me.Lbl_SpannplatzRichtung.AutoSize = True
        Me.Lbl_SpannplatzRichtung.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Lbl_SpannplatzRichtung.Location = New System.Drawing.Point(140, 45)
        Me.Lbl_SpannplatzRichtung.Name = "Lbl_SpannplatzRichtung"
        Me.tbx_SpannplatzRichtungAnzahlDerVersaetze.Location = New System.Drawing.Point(180, 42)
        Me.tbx_SpannplatzRichtungAnzahlDerVersaetze.Name = "tbx_SpannplatzRichtungAnzahlDerVersaetze"
        Me.tbx_SpannplatzRichtungAnzahlDerVersaetze.Text = "1"
        Me.tbx_SpannplatzRichtungAnzahlDerVersaetze.Size = New System.Drawing.Size(100, 23)
        Me.tbx_SpannplatzRichtungOffset.Location = New System.Drawing.Point(290, 42)
        Me.tbx_SpannplatzRichtungOffset.Name = "tbx_SpannplatzRichtungOffset"
        Me.tbx_SpannplatzRichtungOffset.Size = New System.Drawing.Size(100, 23)
        Me.Lbl_ReihenRichtungBeschriftung.AutoSize = True
        Me.Lbl_ReihenRichtungBeschriftung.Location = New System.Drawing.Point(6, 75)
        Me.Lbl_ReihenRichtungBeschriftung.Name = "Lbl_ReihenRichtungBeschriftung"
        Me.Lbl_ReihenRichtung.AutoSize = True
        Me.Lbl_ReihenRichtung.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Lbl_ReihenRichtung.Location = New System.Drawing.Point(140, 75)
        Me.Lbl_ReihenRichtung.Name = "Lbl_ReihenRichtung"
        Me.tbx_ReihenRichtungAnzahlDerVersaetze.Location = New System.Drawing.Point(180, 72)
        Me.tbx_ReihenRichtungAnzahlDerVersaetze.Name = "tbx_ReihenRichtungAnzahlDerVersaetze"
        Me.tbx_ReihenRichtungAnzahlDerVersaetze.Text = "1"
        Me.tbx_ReihenRichtungAnzahlDerVersaetze.Size = New System.Drawing.Size(100, 23)
        Me.tbx_ReihenRichtungOffset.Location = New System.Drawing.Point(290, 72)
        Me.tbx_ReihenRichtungOffset.Name = "tbx_ReihenRichtungOffset"
        Me.tbx_ReihenRichtungOffset.Size = New System.Drawing.Size(100, 23)
        Me.Lbl_AktuellerLauf.AutoSize = True
        Me.Lbl_AktuellerLauf.Location = New System.Drawing.Point(6, 105)
        Me.Lbl_AktuellerLauf.Name = "Lbl_AktuellerLauf"
        Me.tbx_AktuellerLauf.Location = New System.Drawing.Point(180, 102)
        Me.tbx_AktuellerLauf.Name = "tbx_AktuellerLauf"
        Me.tbx_AktuellerLauf.Text = "1"
        Me.tbx_AktuellerLauf.Size = New System.Drawing.Size(100, 23)
        Me.Lbl_AnzahlDerTeile.AutoSize = True
        Me.Lbl_AnzahlDerTeile.Location = New System.Drawing.Point(6, 133)
        Me.Lbl_AnzahlDerTeile.Name = "Lbl_AnzahlDerTeile"
        Me.tbx_AnzahlDerTeile.Location = New System.Drawing.Point(180, 130)
        Me.tbx_AnzahlDerTeile.Name = "tbx_AnzahlDerTeile"
        Me.tbx_AnzahlDerTeile.Text = "1"
        Me.tbx_AnzahlDerTeile.Size = New System.Drawing.Size(100, 23)
        '
        'grb_VariablenTabelle
        '
        Me.grb_VariablenTabelle.Controls.Add(Me.dgvMessauftragPalettenlaufVariablenShow)
        Me.grb_VariablenTabelle.ForeColor = System.Drawing.Color.White
        Me.grb_VariablenTabelle.Location = New System.Drawing.Point(430, 206)
        Me.grb_VariablenTabelle.Name = "grb_VariablenTabelle"
        Me.grb_VariablenTabelle.Size = New System.Drawing.Size(290, 160)
        Me.dgvMessauftragPalettenlaufVariablenShow.AllowUserToAddRows = False
        Me.dgvMessauftragPalettenlaufVariablenShow.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn1, Me.VariablenWert})
        Me.dgvMessauftragPalettenlaufVariablenShow.ForeColor = System.Drawing.Color.Black
        Me.dgvMessauftragPalettenlaufVariablenShow.Location = New System.Drawing.Point(10, 20)
        Me.dgvMessauftragPalettenlaufVariablenShow.Name = "dgvMessauftragPalettenlaufVariablenShow"
        Me.dgvMessauftragPalettenlaufVariablenShow.Size = New System.Drawing.Size(270, 132)
        Me.DataGridViewTextBoxColumn1.Name = "Variablen"
        Me.VariablenWert.Name = "VariablenWerte"
        '
        'grb_BereicheTabelle
        '
        Me.grb_BereicheTabelle.Controls.Add(Me.dgvMessauftragPalettenlaufBereiche)
        Me.grb_BereicheTabelle.ForeColor = System.Drawing.Color.White
        Me.grb_BereicheTabelle.Location = New System.Drawing.Point(726, 206)
        Me.grb_BereicheTabelle.Name = "grb_BereicheTabelle"
        Me.grb_BereicheTabelle.Size = New System.Drawing.Size(278, 160)
        Me.dgvMessauftragPalettenlaufBereiche.AllowUserToAddRows = False
        Me.dgvMessauftragPalettenlaufBereiche.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.BereichsName, Me.PPBreiche})
        Me.dgvMessauftragPalettenlaufBereiche.ForeColor = System.Drawing.Color.Black
        Me.dgvMessauftragPalettenlaufBereiche.Location = New System.Drawing.Point(10, 20)
        Me.dgvMessauftragPalettenlaufBereiche.Name = "dgvMessauftragPalettenlaufBereiche"
        Me.dgvMessauftragPalettenlaufBereiche.Size = New System.Drawing.Size(258, 132)
        Me.BereichsName.Name = "Bereiche"
        Me.PPBreiche.Name = "BereicheWahl"
        '
        'grb_StartOffsets
        '
        Me.grb_StartOffsets.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grb_StartOffsets.Controls.Add(Me.PanStartOffsets)
        Me.grb_StartOffsets.ForeColor = System.Drawing.Color.White
        Me.grb_StartOffsets.Location = New System.Drawing.Point(4, 370)
        Me.grb_StartOffsets.Name = "grb_StartOffsets"
        Me.grb_StartOffsets.Size = New System.Drawing.Size(1000, 56)
        Me.PanStartOffsets.Controls.Add(Me.tbx_StartOffsetX)
        Me.PanStartOffsets.Controls.Add(Me.tbx_StartOffsetY)
        Me.PanStartOffsets.Controls.Add(Me.tbx_StartOffsetZ)
        Me.PanStartOffsets.Location = New System.Drawing.Point(6, 20)
        Me.PanStartOffsets.Name = "PanStartOffsets"
        Me.PanStartOffsets.Size = New System.Drawing.Size(330, 30)
        Me.tbx_StartOffsetX.Location = New System.Drawing.Point(0, 3)
        Me.tbx_StartOffsetX.Name = "tbx_StartOffsetX"
        Me.tbx_StartOffsetX.Size = New System.Drawing.Size(100, 23)
        Me.tbx_StartOffsetY.Location = New System.Drawing.Point(110, 3)
        Me.tbx_StartOffsetY.Name = "tbx_StartOffsetY"
        Me.tbx_StartOffsetY.Size = New System.Drawing.Size(100, 23)
        Me.tbx_StartOffsetZ.Location = New System.Drawing.Point(220, 3)
        Me.tbx_StartOffsetZ.Name = "tbx_StartOffsetZ"
        Me.tbx_StartOffsetZ.Size = New System.Drawing.Size(100, 23)
        '
        'TlpMultiPallet
        '
        Me.TlpMultiPallet.ColumnCount = 4
        Me.TlpMultiPallet.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 32.0!))
        Me.TlpMultiPallet.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TlpMultiPallet.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 32.0!))
        Me.TlpMultiPallet.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 32.0!))
        Me.TlpMultiPallet.Controls.Add(Me.PbLoadMultiPallet, 0, 0)
        Me.TlpMultiPallet.Controls.Add(Me.TbMultiPalletName, 1, 0)
        Me.TlpMultiPallet.Controls.Add(Me.PbSaveMultiPallet, 2, 0)
        Me.TlpMultiPallet.Controls.Add(Me.PbImage, 3, 0)
        Me.TlpMultiPallet.Controls.Add(Me.DgvMultiPallet, 0, 1)
        Me.TlpMultiPallet.Location = New System.Drawing.Point(4, 430)
        Me.TlpMultiPallet.Name = "TlpMultiPallet"
        Me.TlpMultiPallet.RowCount = 2
        Me.TlpMultiPallet.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 32.0!))
        Me.TlpMultiPallet.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TlpMultiPallet.Size = New System.Drawing.Size(1000, 130)
        Me.TlpMultiPallet.Visible = False
        Me.PbLoadMultiPallet.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PbLoadMultiPallet.Image = Global.PCDMIS_OI.My.Resources.Resources.FolderOpen
        Me.PbLoadMultiPallet.Name = "PbLoadMultiPallet"
        Me.PbLoadMultiPallet.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.TbMultiPalletName.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TbMultiPalletName.Name = "TbMultiPalletName"
        Me.PbSaveMultiPallet.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PbSaveMultiPallet.Image = Global.PCDMIS_OI.My.Resources.Resources.Save
        Me.PbSaveMultiPallet.Name = "PbSaveMultiPallet"
        Me.PbSaveMultiPallet.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PbImage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PbImage.Name = "PbImage"
        Me.PbImage.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.DgvMultiPallet.AllowUserToAddRows = False
        Me.TlpMultiPallet.SetColumnSpan(Me.DgvMultiPallet, 4)
        Me.DgvMultiPallet.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DgvMultiPallet.ForeColor = System.Drawing.Color.Black
        Me.DgvMultiPallet.Name = "DgvMultiPallet"
        '
        'dgvFictureAssignment
        '
        Me.dgvFictureAssignment.AllowUserToAddRows = False
        Me.dgvFictureAssignment.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvFictureAssignment.ForeColor = System.Drawing.Color.Black
        Me.dgvFictureAssignment.Location = New System.Drawing.Point(4, 430)
        Me.dgvFictureAssignment.Name = "dgvFictureAssignment"
        Me.dgvFictureAssignment.Size = New System.Drawing.Size(1000, 166)
        '
        'dgvMessauftragListenPalettenlauf
        '
        Me.dgvMessauftragListenPalettenlauf.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvMessauftragListenPalettenlauf.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn2, Me.DataGridViewImageColumn3, Me.DataGridViewTextBoxColumn3, Me.DataGridViewTextBoxColumn4, Me.DataGridViewTextBoxColumn5, Me.DataGridViewTextBoxColumn6})
        Me.dgvMessauftragListenPalettenlauf.ForeColor = System.Drawing.Color.Black
        Me.dgvMessauftragListenPalettenlauf.Location = New System.Drawing.Point(4, 106)
        Me.dgvMessauftragListenPalettenlauf.Name = "dgvMessauftragListenPalettenlauf"
        Me.dgvMessauftragListenPalettenlauf.Size = New System.Drawing.Size(1000, 490)
        Me.dgvMessauftragListenPalettenlauf.Visible = False
        Me.DataGridViewTextBoxColumn2.Name = "Nummer_Liste"
        Me.DataGridViewImageColumn3.Name = "Grafik_Liste"
        Me.DataGridViewTextBoxColumn3.Name = "Programm_Liste"
        Me.DataGridViewTextBoxColumn4.Name = "Pfad_Liste"
        Me.DataGridViewTextBoxColumn5.Name = "BildPfad_Liste"
        Me.DataGridViewTextBoxColumn6.Name = "Barcode_Liste"
        '
        'RemotePanelRegister
        '
        Me.RemotePanelRegister.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(56, Byte), Integer), CType(CType(63, Byte), Integer))
        Me.RemotePanelRegister.Controls.Add(Me.lblPCDMISMessageBox)
        Me.RemotePanelRegister.Controls.Add(Me.LblPcdMsg)
        Me.RemotePanelRegister.Controls.Add(Me.tbxMeinKommentar)
        Me.RemotePanelRegister.Controls.Add(Me.butContinue)
        Me.RemotePanelRegister.Controls.Add(Me.butPause)
        Me.RemotePanelRegister.Controls.Add(Me.butEraseHit)
        Me.RemotePanelRegister.Controls.Add(Me.butStop)
        Me.RemotePanelRegister.Controls.Add(Me.butCancel)
        Me.RemotePanelRegister.Controls.Add(Me.LblContinue)
        Me.RemotePanelRegister.Controls.Add(Me.LblPause)
        Me.RemotePanelRegister.Controls.Add(Me.LblEraseHit)
        Me.RemotePanelRegister.Controls.Add(Me.LblStop)
        Me.RemotePanelRegister.Controls.Add(Me.LblCancel)
        Me.RemotePanelRegister.Controls.Add(Me.LblCurrentPallet)
        Me.RemotePanelRegister.Controls.Add(Me.LblCurrentPlace)
        Me.RemotePanelRegister.Controls.Add(Me.LblTimeRemaining)
        Me.RemotePanelRegister.Controls.Add(Me.PP_Fortschritt)
        Me.RemotePanelRegister.ForeColor = System.Drawing.Color.White
        Me.RemotePanelRegister.Name = "RemotePanelRegister"
        Me.RemotePanelRegister.Size = New System.Drawing.Size(1010, 600)
        Me.lblPCDMISMessageBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblPCDMISMessageBox.Font = New System.Drawing.Font("Open Sans", 14.25!)
        Me.lblPCDMISMessageBox.Location = New System.Drawing.Point(10, 10)
        Me.lblPCDMISMessageBox.Name = "lblPCDMISMessageBox"
        Me.lblPCDMISMessageBox.Size = New System.Drawing.Size(990, 60)
        Me.LblPcdMsg.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LblPcdMsg.Location = New System.Drawing.Point(10, 75)
        Me.LblPcdMsg.Name = "LblPcdMsg"
        Me.LblPcdMsg.Size = New System.Drawing.Size(990, 24)
        Me.tbxMeinKommentar.Location = New System.Drawing.Point(10, 105)
        Me.tbxMeinKommentar.Name = "tbxMeinKommentar"
        Me.tbxMeinKommentar.Size = New System.Drawing.Size(600, 23)
        Me.tbxMeinKommentar.Visible = False
        Me.butContinue.BackgroundImage = Global.PCDMIS_OI.My.Resources.Resources.PlayGray
        Me.butContinue.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.butContinue.Location = New System.Drawing.Point(15, 140)
        Me.butContinue.Name = "butContinue"
        Me.butContinue.Size = New System.Drawing.Size(80, 80)
        Me.butPause.BackgroundImage = Global.PCDMIS_OI.My.Resources.Resources.Anhalten
        Me.butPause.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.butPause.Location = New System.Drawing.Point(115, 140)
        Me.butPause.Name = "butPause"
        Me.butPause.Size = New System.Drawing.Size(80, 80)
        Me.butEraseHit.BackgroundImage = Global.PCDMIS_OI.My.Resources.Resources.StepBackGrey
        Me.butEraseHit.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.butEraseHit.Location = New System.Drawing.Point(215, 140)
        Me.butEraseHit.Name = "butEraseHit"
        Me.butEraseHit.Size = New System.Drawing.Size(80, 80)
        Me.butStop.BackgroundImage = Global.PCDMIS_OI.My.Resources.Resources.StopGrey
        Me.butStop.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.butStop.Location = New System.Drawing.Point(315, 140)
        Me.butStop.Name = "butStop"
        Me.butStop.Size = New System.Drawing.Size(80, 80)
        Me.butCancel.BackgroundImage = Global.PCDMIS_OI.My.Resources.Resources.CancelGrey
        Me.butCancel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.butCancel.Location = New System.Drawing.Point(415, 140)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.Size = New System.Drawing.Size(80, 80)
        Me.LblContinue.Location = New System.Drawing.Point(5, 225)
        Me.LblContinue.Name = "LblContinue"
        Me.LblContinue.Size = New System.Drawing.Size(100, 20)
        Me.LblContinue.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.LblPause.Location = New System.Drawing.Point(105, 225)
        Me.LblPause.Name = "LblPause"
        Me.LblPause.Size = New System.Drawing.Size(100, 20)
        Me.LblPause.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.LblEraseHit.Location = New System.Drawing.Point(205, 225)
        Me.LblEraseHit.Name = "LblEraseHit"
        Me.LblEraseHit.Size = New System.Drawing.Size(100, 20)
        Me.LblEraseHit.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.LblStop.Location = New System.Drawing.Point(305, 225)
        Me.LblStop.Name = "LblStop"
        Me.LblStop.Size = New System.Drawing.Size(100, 20)
        Me.LblStop.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.LblCancel.Location = New System.Drawing.Point(405, 225)
        Me.LblCancel.Name = "LblCancel"
        Me.LblCancel.Size = New System.Drawing.Size(100, 20)
        Me.LblCancel.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.LblCurrentPallet.AutoSize = True
        Me.LblCurrentPallet.Location = New System.Drawing.Point(10, 260)
        Me.LblCurrentPallet.Name = "LblCurrentPallet"
        Me.LblCurrentPlace.AutoSize = True
        Me.LblCurrentPlace.Location = New System.Drawing.Point(10, 285)
        Me.LblCurrentPlace.Name = "LblCurrentPlace"
        Me.LblTimeRemaining.AutoSize = True
        Me.LblTimeRemaining.Location = New System.Drawing.Point(10, 310)
        Me.LblTimeRemaining.Name = "LblTimeRemaining"
        Me.LblTimeRemaining.Visible = False
        Me.PP_Fortschritt.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PP_Fortschritt.Location = New System.Drawing.Point(10, 340)
        Me.PP_Fortschritt.Name = "PP_Fortschritt"
        Me.PP_Fortschritt.Size = New System.Drawing.Size(990, 30)
        '
        'TlpUpdate
        '
        Me.TlpHome.SetColumnSpan(Me.TlpUpdate, 4)
        Me.TlpUpdate.BackColor = System.Drawing.Color.LightYellow
        Me.TlpUpdate.ColumnCount = 3
        Me.TlpUpdate.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TlpUpdate.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 120.0!))
        Me.TlpUpdate.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TlpUpdate.Controls.Add(Me.LbUpdate, 0, 0)
        Me.TlpUpdate.Controls.Add(Me.BtDownload, 1, 0)
        Me.TlpUpdate.Controls.Add(Me.BtClose, 2, 0)
        Me.TlpUpdate.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TlpUpdate.Margin = New System.Windows.Forms.Padding(0)
        Me.TlpUpdate.Name = "TlpUpdate"
        Me.TlpUpdate.RowCount = 1
        Me.TlpUpdate.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.LbUpdate.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LbUpdate.Name = "LbUpdate"
        Me.LbUpdate.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtDownload.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BtDownload.Name = "BtDownload"
        Me.BtClose.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BtClose.Name = "BtClose"
        Me.BtClose.Text = "X"
        '
        'taskmenu
        '
        Me.taskmenu.Name = "taskmenu"
        '
        'NotifyIcon1
        '
        Me.NotifyIcon1.Icon = Me.Icon
        Me.NotifyIcon1.Text = "PCDMIS-OI"
        Me.NotifyIcon1.Visible = True
        '
        'MessauftragEinrichten
        '
        Me.MessauftragEinrichten.FileName = ""
        '
        'AsyncWorker
        '
        Me.AsyncWorker.WorkerSupportsCancellation = True
        '
        'Timer
        '
        Me.TimerStarttimer.Enabled = False
        Me.TimerOIMitArgumentGestartet.Enabled = False
        Me.TimerOIMitArgumentGestartet.Interval = 1000
        Me.TimerMonitoringBarcodeFileExists.Interval = 1000
        Me.TimerTasteranzeigeMonitor.Interval = 1000
        Me.TimerProzesseGeschlossenEinfachlauf.Interval = 1000
        Me.TimerProzesseGeschlossenMehrfachlauf.Interval = 1000
        Me.TimerProzesseGeschlossenPalettenlauf.Interval = 1000
        Me.TimerRahmenFarbeProzesseUmschalten.Interval = 500
        Me.TimerBarcodeActiviert.Interval = 500
        Me.TimerCloseProcess.Interval = 1000
        Me.TimerAfterPCDMISStart.Interval = 1000
        '
        'FrmHaupt
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(46, Byte), Integer), CType(CType(53, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1024, 748)
        Me.Controls.Add(Me.TlpHome)
        Me.Controls.Add(Me.tooStatus)
        Me.Controls.Add(Me.MenuLeiste)
        Me.Font = New System.Drawing.Font("Open Sans", 9.75!)
        Me.MainMenuStrip = Me.MenuLeiste
        Me.MinimumSize = New System.Drawing.Size(800, 600)
        Me.Name = "FrmHaupt"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.MenuLeiste.ResumeLayout(False)
        Me.MenuLeiste.PerformLayout()
        Me.tooStatus.ResumeLayout(False)
        Me.tooStatus.PerformLayout()
        Me.TlpHome.ResumeLayout(False)
        Me.RegisterKarten.ResumeLayout(False)
        Me.EinzelllaufRegister.ResumeLayout(False)
        Me.EinzelllaufRegister.PerformLayout()
        CType(Me.dgvMessauftragEinzell, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MehrfacheLaufRegister.ResumeLayout(False)
        Me.grp_Anzeigemodus.ResumeLayout(False)
        Me.grp_Anzeigemodus.PerformLayout()
        Me.PanLoadRemove.ResumeLayout(False)
        CType(Me.dgvMessauftragMehrfachlauf, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvMessauftragListen, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PalettenLaufRegister.ResumeLayout(False)
        Me.grpAnzeigemodusPalettenlauf.ResumeLayout(False)
        Me.grpAnzeigemodusPalettenlauf.PerformLayout()
        Me.Pan1.ResumeLayout(False)
        Me.Pan1.PerformLayout()
        CType(Me.pic_Teil, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PbSelectAllPlaces, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PbDeselectAllPlaces, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic_Gruppe, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grb_PalettenLaufParameter.ResumeLayout(False)
        Me.grb_PalettenLaufParameter.PerformLayout()
        Me.grb_VariablenTabelle.ResumeLayout(False)
        CType(Me.dgvMessauftragPalettenlaufVariablenShow, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grb_BereicheTabelle.ResumeLayout(False)
        CType(Me.dgvMessauftragPalettenlaufBereiche, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grb_StartOffsets.ResumeLayout(False)
        Me.PanStartOffsets.ResumeLayout(False)
        Me.PanStartOffsets.PerformLayout()
        Me.TlpMultiPallet.ResumeLayout(False)
        Me.TlpMultiPallet.PerformLayout()
        CType(Me.PbLoadMultiPallet, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PbSaveMultiPallet, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PbImage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DgvMultiPallet, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvFictureAssignment, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvMessauftragListenPalettenlauf, System.ComponentModel.ISupportInitialize).EndInit()
        Me.RemotePanelRegister.ResumeLayout(False)
        Me.RemotePanelRegister.PerformLayout()
        Me.TlpUpdate.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
