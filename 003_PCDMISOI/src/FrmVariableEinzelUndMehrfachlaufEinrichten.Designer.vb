<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmVariableEinzelUndMehrfachlaufEinrichten
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle37 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle38 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle34 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle35 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle36 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmVariableEinzelUndMehrfachlaufEinrichten))
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.grb_BereicheTabelle = New System.Windows.Forms.GroupBox()
        Me.grt_MessauftragPalettenlaufBereiche = New System.Windows.Forms.DataGridView()
        Me.BereichsName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PPBreiche = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.cbx_ListeDerExtAusrichtungen = New System.Windows.Forms.ComboBox()
        Me.lbl_ListeDerExtAusrichtungen = New System.Windows.Forms.Label()
        Me.but_Palettenprogramm_Start = New System.Windows.Forms.Button()
        Me.but_Palettenprogramm_Auswahl = New System.Windows.Forms.Button()
        Me.grb_VariablenTabelle = New System.Windows.Forms.GroupBox()
        Me.grt_MessauftragPalettenlaufVariablenShow = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VariablenWert = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.lbl_PPBeschriftung = New System.Windows.Forms.Label()
        Me.lbl_AusgehaehltesProgramm = New System.Windows.Forms.Label()
        Me.grb_PalettenLaufParameter = New System.Windows.Forms.GroupBox()
        Me.tbx_AnzahlDerTeile = New System.Windows.Forms.TextBox()
        Me.Lbl_AnzahlDerTeile = New System.Windows.Forms.Label()
        Me.Lbl_ReihenRichtungBeschriftung = New System.Windows.Forms.Label()
        Me.Lbl_SpannplatzRichtungBeschriftung = New System.Windows.Forms.Label()
        Me.tbx_AktuellerLauf = New System.Windows.Forms.TextBox()
        Me.Lbl_AktuellerLauf = New System.Windows.Forms.Label()
        Me.Lbl_Offset = New System.Windows.Forms.Label()
        Me.Lbl_Anzahl = New System.Windows.Forms.Label()
        Me.Lbl_ReihenRichtung = New System.Windows.Forms.Label()
        Me.Lbl_SpannplatzRichtung = New System.Windows.Forms.Label()
        Me.tbx_ReihenRichtungOffset = New System.Windows.Forms.TextBox()
        Me.tbx_SpannplatzRichtungOffset = New System.Windows.Forms.TextBox()
        Me.tbx_ReihenRichtungAnzahlDerVersaetze = New System.Windows.Forms.TextBox()
        Me.tbx_SpannplatzRichtungAnzahlDerVersaetze = New System.Windows.Forms.TextBox()
        Me.grb_StartOffsets = New System.Windows.Forms.GroupBox()
        Me.Lbl_StartOffsetZ = New System.Windows.Forms.Label()
        Me.tbx_StartOffsetZ = New System.Windows.Forms.TextBox()
        Me.Lbl_StartOffsetY = New System.Windows.Forms.Label()
        Me.tbx_StartOffsetY = New System.Windows.Forms.TextBox()
        Me.Lbl_StartOffsetX = New System.Windows.Forms.Label()
        Me.tbx_StartOffsetX = New System.Windows.Forms.TextBox()
        Me.grb_Variablen = New System.Windows.Forms.GroupBox()
        Me.grt_MessauftragVariablen = New System.Windows.Forms.DataGridView()
        Me.grb_Bereiche = New System.Windows.Forms.GroupBox()
        Me.grt_MessauftragBereiche = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewCheckBoxColumn1 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.butWeiter = New System.Windows.Forms.Button()
        Me.TimerMenuSchliessen = New System.Windows.Forms.Timer(Me.components)
        Me.butAbbrechen = New System.Windows.Forms.Button()
        Me.pic_Teil = New System.Windows.Forms.PictureBox()
        Me.TimerEventButtonClick = New System.Windows.Forms.Timer(Me.components)
        Me.taskmenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.TlpSingleMulti = New System.Windows.Forms.TableLayoutPanel()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.grb_BereicheTabelle.SuspendLayout()
        CType(Me.grt_MessauftragPalettenlaufBereiche, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grb_VariablenTabelle.SuspendLayout()
        CType(Me.grt_MessauftragPalettenlaufVariablenShow, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grb_PalettenLaufParameter.SuspendLayout()
        Me.grb_StartOffsets.SuspendLayout()
        Me.grb_Variablen.SuspendLayout()
        CType(Me.grt_MessauftragVariablen, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grb_Bereiche.SuspendLayout()
        CType(Me.grt_MessauftragBereiche, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pic_Teil, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TlpSingleMulti.SuspendLayout()
        Me.SuspendLayout()
        '
        'grb_BereicheTabelle
        '
        Me.grb_BereicheTabelle.Controls.Add(Me.grt_MessauftragPalettenlaufBereiche)
        Me.grb_BereicheTabelle.Location = New System.Drawing.Point(6, 241)
        Me.grb_BereicheTabelle.Name = "grb_BereicheTabelle"
        Me.grb_BereicheTabelle.Size = New System.Drawing.Size(469, 268)
        Me.grb_BereicheTabelle.TabIndex = 26
        Me.grb_BereicheTabelle.TabStop = False
        Me.grb_BereicheTabelle.Visible = False
        '
        'grt_MessauftragPalettenlaufBereiche
        '
        Me.grt_MessauftragPalettenlaufBereiche.AllowUserToAddRows = False
        Me.grt_MessauftragPalettenlaufBereiche.AllowUserToDeleteRows = False
        Me.grt_MessauftragPalettenlaufBereiche.BorderStyle = System.Windows.Forms.BorderStyle.None
        DataGridViewCellStyle37.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle37.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle37.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle37.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle37.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle37.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle37.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grt_MessauftragPalettenlaufBereiche.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle37
        Me.grt_MessauftragPalettenlaufBereiche.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grt_MessauftragPalettenlaufBereiche.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.BereichsName, Me.PPBreiche})
        Me.grt_MessauftragPalettenlaufBereiche.Location = New System.Drawing.Point(12, 21)
        Me.grt_MessauftragPalettenlaufBereiche.Name = "grt_MessauftragPalettenlaufBereiche"
        Me.grt_MessauftragPalettenlaufBereiche.ReadOnly = True
        DataGridViewCellStyle38.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle38.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle38.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle38.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle38.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle38.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle38.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grt_MessauftragPalettenlaufBereiche.RowHeadersDefaultCellStyle = DataGridViewCellStyle38
        Me.grt_MessauftragPalettenlaufBereiche.RowHeadersVisible = False
        Me.grt_MessauftragPalettenlaufBereiche.RowTemplate.DefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.grt_MessauftragPalettenlaufBereiche.RowTemplate.DefaultCellStyle.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grt_MessauftragPalettenlaufBereiche.Size = New System.Drawing.Size(449, 236)
        Me.grt_MessauftragPalettenlaufBereiche.TabIndex = 25
        '
        'BereichsName
        '
        Me.BereichsName.HeaderText = "Bereichsname"
        Me.BereichsName.Name = "BereichsName"
        Me.BereichsName.ReadOnly = True
        '
        'PPBreiche
        '
        Me.PPBreiche.HeaderText = "Aktivieren"
        Me.PPBreiche.Name = "PPBreiche"
        Me.PPBreiche.ReadOnly = True
        '
        'cbx_ListeDerExtAusrichtungen
        '
        Me.cbx_ListeDerExtAusrichtungen.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbx_ListeDerExtAusrichtungen.FormattingEnabled = True
        Me.cbx_ListeDerExtAusrichtungen.Location = New System.Drawing.Point(739, 64)
        Me.cbx_ListeDerExtAusrichtungen.Name = "cbx_ListeDerExtAusrichtungen"
        Me.cbx_ListeDerExtAusrichtungen.Size = New System.Drawing.Size(239, 21)
        Me.cbx_ListeDerExtAusrichtungen.TabIndex = 32
        '
        'lbl_ListeDerExtAusrichtungen
        '
        Me.lbl_ListeDerExtAusrichtungen.Location = New System.Drawing.Point(3, 69)
        Me.lbl_ListeDerExtAusrichtungen.Name = "lbl_ListeDerExtAusrichtungen"
        Me.lbl_ListeDerExtAusrichtungen.Size = New System.Drawing.Size(729, 19)
        Me.lbl_ListeDerExtAusrichtungen.TabIndex = 31
        Me.lbl_ListeDerExtAusrichtungen.Text = "Berechnung der Versätze in:"
        Me.lbl_ListeDerExtAusrichtungen.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'but_Palettenprogramm_Start
        '
        Me.but_Palettenprogramm_Start.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.but_Palettenprogramm_Start.Enabled = False
        Me.but_Palettenprogramm_Start.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.but_Palettenprogramm_Start.Location = New System.Drawing.Point(768, 517)
        Me.but_Palettenprogramm_Start.Name = "but_Palettenprogramm_Start"
        Me.but_Palettenprogramm_Start.Size = New System.Drawing.Size(210, 74)
        Me.but_Palettenprogramm_Start.TabIndex = 6
        Me.but_Palettenprogramm_Start.Text = "Messung Starten"
        Me.but_Palettenprogramm_Start.UseVisualStyleBackColor = True
        '
        'but_Palettenprogramm_Auswahl
        '
        Me.but_Palettenprogramm_Auswahl.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.but_Palettenprogramm_Auswahl.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.but_Palettenprogramm_Auswahl.Location = New System.Drawing.Point(552, 517)
        Me.but_Palettenprogramm_Auswahl.Name = "but_Palettenprogramm_Auswahl"
        Me.but_Palettenprogramm_Auswahl.Size = New System.Drawing.Size(210, 74)
        Me.but_Palettenprogramm_Auswahl.TabIndex = 5
        Me.but_Palettenprogramm_Auswahl.Text = "Programmauswahl"
        Me.but_Palettenprogramm_Auswahl.UseVisualStyleBackColor = True
        '
        'grb_VariablenTabelle
        '
        Me.grb_VariablenTabelle.Controls.Add(Me.grt_MessauftragPalettenlaufVariablenShow)
        Me.grb_VariablenTabelle.Location = New System.Drawing.Point(481, 241)
        Me.grb_VariablenTabelle.Name = "grb_VariablenTabelle"
        Me.grb_VariablenTabelle.Size = New System.Drawing.Size(497, 268)
        Me.grb_VariablenTabelle.TabIndex = 27
        Me.grb_VariablenTabelle.TabStop = False
        Me.grb_VariablenTabelle.Visible = False
        '
        'grt_MessauftragPalettenlaufVariablenShow
        '
        Me.grt_MessauftragPalettenlaufVariablenShow.AllowUserToAddRows = False
        Me.grt_MessauftragPalettenlaufVariablenShow.AllowUserToDeleteRows = False
        Me.grt_MessauftragPalettenlaufVariablenShow.BorderStyle = System.Windows.Forms.BorderStyle.None
        DataGridViewCellStyle34.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle34.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle34.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle34.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle34.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle34.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle34.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grt_MessauftragPalettenlaufVariablenShow.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle34
        Me.grt_MessauftragPalettenlaufVariablenShow.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grt_MessauftragPalettenlaufVariablenShow.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn1, Me.VariablenWert})
        Me.grt_MessauftragPalettenlaufVariablenShow.Location = New System.Drawing.Point(12, 21)
        Me.grt_MessauftragPalettenlaufVariablenShow.Name = "grt_MessauftragPalettenlaufVariablenShow"
        Me.grt_MessauftragPalettenlaufVariablenShow.ReadOnly = True
        DataGridViewCellStyle35.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle35.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle35.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle35.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle35.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle35.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle35.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grt_MessauftragPalettenlaufVariablenShow.RowHeadersDefaultCellStyle = DataGridViewCellStyle35
        Me.grt_MessauftragPalettenlaufVariablenShow.RowHeadersVisible = False
        Me.grt_MessauftragPalettenlaufVariablenShow.RowTemplate.DefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.grt_MessauftragPalettenlaufVariablenShow.RowTemplate.DefaultCellStyle.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grt_MessauftragPalettenlaufVariablenShow.Size = New System.Drawing.Size(479, 236)
        Me.grt_MessauftragPalettenlaufVariablenShow.TabIndex = 25
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.HeaderText = "Bereichsname"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        '
        'VariablenWert
        '
        Me.VariablenWert.HeaderText = "Wert"
        Me.VariablenWert.Name = "VariablenWert"
        Me.VariablenWert.ReadOnly = True
        '
        'lbl_PPBeschriftung
        '
        Me.lbl_PPBeschriftung.Location = New System.Drawing.Point(3, 4)
        Me.lbl_PPBeschriftung.Name = "lbl_PPBeschriftung"
        Me.lbl_PPBeschriftung.Size = New System.Drawing.Size(271, 19)
        Me.lbl_PPBeschriftung.TabIndex = 8
        Me.lbl_PPBeschriftung.Text = "Gewähltes Programm:"
        '
        'lbl_AusgehaehltesProgramm
        '
        Me.lbl_AusgehaehltesProgramm.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_AusgehaehltesProgramm.BackColor = System.Drawing.Color.Gainsboro
        Me.lbl_AusgehaehltesProgramm.Location = New System.Drawing.Point(3, 27)
        Me.lbl_AusgehaehltesProgramm.Name = "lbl_AusgehaehltesProgramm"
        Me.lbl_AusgehaehltesProgramm.Size = New System.Drawing.Size(975, 29)
        Me.lbl_AusgehaehltesProgramm.TabIndex = 7
        Me.lbl_AusgehaehltesProgramm.Text = " "
        '
        'grb_PalettenLaufParameter
        '
        Me.grb_PalettenLaufParameter.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grb_PalettenLaufParameter.Controls.Add(Me.tbx_AnzahlDerTeile)
        Me.grb_PalettenLaufParameter.Controls.Add(Me.Lbl_AnzahlDerTeile)
        Me.grb_PalettenLaufParameter.Controls.Add(Me.Lbl_ReihenRichtungBeschriftung)
        Me.grb_PalettenLaufParameter.Controls.Add(Me.Lbl_SpannplatzRichtungBeschriftung)
        Me.grb_PalettenLaufParameter.Controls.Add(Me.tbx_AktuellerLauf)
        Me.grb_PalettenLaufParameter.Controls.Add(Me.Lbl_AktuellerLauf)
        Me.grb_PalettenLaufParameter.Controls.Add(Me.Lbl_Offset)
        Me.grb_PalettenLaufParameter.Controls.Add(Me.Lbl_Anzahl)
        Me.grb_PalettenLaufParameter.Controls.Add(Me.Lbl_ReihenRichtung)
        Me.grb_PalettenLaufParameter.Controls.Add(Me.Lbl_SpannplatzRichtung)
        Me.grb_PalettenLaufParameter.Controls.Add(Me.tbx_ReihenRichtungOffset)
        Me.grb_PalettenLaufParameter.Controls.Add(Me.tbx_SpannplatzRichtungOffset)
        Me.grb_PalettenLaufParameter.Controls.Add(Me.tbx_ReihenRichtungAnzahlDerVersaetze)
        Me.grb_PalettenLaufParameter.Controls.Add(Me.tbx_SpannplatzRichtungAnzahlDerVersaetze)
        Me.grb_PalettenLaufParameter.Location = New System.Drawing.Point(241, 96)
        Me.grb_PalettenLaufParameter.Name = "grb_PalettenLaufParameter"
        Me.grb_PalettenLaufParameter.Size = New System.Drawing.Size(737, 139)
        Me.grb_PalettenLaufParameter.TabIndex = 25
        Me.grb_PalettenLaufParameter.TabStop = False
        Me.grb_PalettenLaufParameter.Text = "Laufparameter"
        '
        'tbx_AnzahlDerTeile
        '
        Me.tbx_AnzahlDerTeile.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.tbx_AnzahlDerTeile.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbx_AnzahlDerTeile.Location = New System.Drawing.Point(685, 77)
        Me.tbx_AnzahlDerTeile.Name = "tbx_AnzahlDerTeile"
        Me.tbx_AnzahlDerTeile.Size = New System.Drawing.Size(46, 29)
        Me.tbx_AnzahlDerTeile.TabIndex = 37
        Me.tbx_AnzahlDerTeile.Text = "1"
        '
        'Lbl_AnzahlDerTeile
        '
        Me.Lbl_AnzahlDerTeile.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Lbl_AnzahlDerTeile.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_AnzahlDerTeile.Location = New System.Drawing.Point(498, 79)
        Me.Lbl_AnzahlDerTeile.Name = "Lbl_AnzahlDerTeile"
        Me.Lbl_AnzahlDerTeile.Size = New System.Drawing.Size(181, 26)
        Me.Lbl_AnzahlDerTeile.TabIndex = 36
        Me.Lbl_AnzahlDerTeile.Text = "Anzahl der Teile"
        '
        'Lbl_ReihenRichtungBeschriftung
        '
        Me.Lbl_ReihenRichtungBeschriftung.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Lbl_ReihenRichtungBeschriftung.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_ReihenRichtungBeschriftung.Location = New System.Drawing.Point(4, 79)
        Me.Lbl_ReihenRichtungBeschriftung.Name = "Lbl_ReihenRichtungBeschriftung"
        Me.Lbl_ReihenRichtungBeschriftung.Size = New System.Drawing.Size(326, 24)
        Me.Lbl_ReihenRichtungBeschriftung.TabIndex = 35
        Me.Lbl_ReihenRichtungBeschriftung.Text = "Reihenrichtung"
        '
        'Lbl_SpannplatzRichtungBeschriftung
        '
        Me.Lbl_SpannplatzRichtungBeschriftung.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Lbl_SpannplatzRichtungBeschriftung.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_SpannplatzRichtungBeschriftung.Location = New System.Drawing.Point(4, 36)
        Me.Lbl_SpannplatzRichtungBeschriftung.Name = "Lbl_SpannplatzRichtungBeschriftung"
        Me.Lbl_SpannplatzRichtungBeschriftung.Size = New System.Drawing.Size(326, 24)
        Me.Lbl_SpannplatzRichtungBeschriftung.TabIndex = 34
        Me.Lbl_SpannplatzRichtungBeschriftung.Text = "Spannplatzrichtung"
        '
        'tbx_AktuellerLauf
        '
        Me.tbx_AktuellerLauf.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.tbx_AktuellerLauf.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbx_AktuellerLauf.Location = New System.Drawing.Point(685, 34)
        Me.tbx_AktuellerLauf.Name = "tbx_AktuellerLauf"
        Me.tbx_AktuellerLauf.Size = New System.Drawing.Size(46, 29)
        Me.tbx_AktuellerLauf.TabIndex = 33
        Me.tbx_AktuellerLauf.Text = "1"
        '
        'Lbl_AktuellerLauf
        '
        Me.Lbl_AktuellerLauf.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Lbl_AktuellerLauf.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_AktuellerLauf.Location = New System.Drawing.Point(498, 36)
        Me.Lbl_AktuellerLauf.Name = "Lbl_AktuellerLauf"
        Me.Lbl_AktuellerLauf.Size = New System.Drawing.Size(181, 24)
        Me.Lbl_AktuellerLauf.TabIndex = 32
        Me.Lbl_AktuellerLauf.Text = "Aktueller Lauf"
        '
        'Lbl_Offset
        '
        Me.Lbl_Offset.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Lbl_Offset.AutoSize = True
        Me.Lbl_Offset.Location = New System.Drawing.Point(447, 15)
        Me.Lbl_Offset.Name = "Lbl_Offset"
        Me.Lbl_Offset.Size = New System.Drawing.Size(35, 13)
        Me.Lbl_Offset.TabIndex = 31
        Me.Lbl_Offset.Text = "Offset"
        '
        'Lbl_Anzahl
        '
        Me.Lbl_Anzahl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Lbl_Anzahl.AutoSize = True
        Me.Lbl_Anzahl.Location = New System.Drawing.Point(389, 15)
        Me.Lbl_Anzahl.Name = "Lbl_Anzahl"
        Me.Lbl_Anzahl.Size = New System.Drawing.Size(39, 13)
        Me.Lbl_Anzahl.TabIndex = 30
        Me.Lbl_Anzahl.Text = "Anzahl"
        '
        'Lbl_ReihenRichtung
        '
        Me.Lbl_ReihenRichtung.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Lbl_ReihenRichtung.AutoSize = True
        Me.Lbl_ReihenRichtung.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Lbl_ReihenRichtung.Font = New System.Drawing.Font("Arial", 20.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_ReihenRichtung.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Lbl_ReihenRichtung.Location = New System.Drawing.Point(362, 76)
        Me.Lbl_ReihenRichtung.Name = "Lbl_ReihenRichtung"
        Me.Lbl_ReihenRichtung.Size = New System.Drawing.Size(32, 32)
        Me.Lbl_ReihenRichtung.TabIndex = 29
        Me.Lbl_ReihenRichtung.Text = "Y"
        '
        'Lbl_SpannplatzRichtung
        '
        Me.Lbl_SpannplatzRichtung.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Lbl_SpannplatzRichtung.AutoSize = True
        Me.Lbl_SpannplatzRichtung.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Lbl_SpannplatzRichtung.Font = New System.Drawing.Font("Arial", 20.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_SpannplatzRichtung.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Lbl_SpannplatzRichtung.Location = New System.Drawing.Point(362, 31)
        Me.Lbl_SpannplatzRichtung.Name = "Lbl_SpannplatzRichtung"
        Me.Lbl_SpannplatzRichtung.Size = New System.Drawing.Size(32, 32)
        Me.Lbl_SpannplatzRichtung.TabIndex = 28
        Me.Lbl_SpannplatzRichtung.Text = "X"
        '
        'tbx_ReihenRichtungOffset
        '
        Me.tbx_ReihenRichtungOffset.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.tbx_ReihenRichtungOffset.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbx_ReihenRichtungOffset.Location = New System.Drawing.Point(440, 77)
        Me.tbx_ReihenRichtungOffset.Name = "tbx_ReihenRichtungOffset"
        Me.tbx_ReihenRichtungOffset.Size = New System.Drawing.Size(53, 29)
        Me.tbx_ReihenRichtungOffset.TabIndex = 27
        Me.tbx_ReihenRichtungOffset.Text = "0"
        '
        'tbx_SpannplatzRichtungOffset
        '
        Me.tbx_SpannplatzRichtungOffset.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.tbx_SpannplatzRichtungOffset.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbx_SpannplatzRichtungOffset.Location = New System.Drawing.Point(440, 34)
        Me.tbx_SpannplatzRichtungOffset.Name = "tbx_SpannplatzRichtungOffset"
        Me.tbx_SpannplatzRichtungOffset.Size = New System.Drawing.Size(53, 29)
        Me.tbx_SpannplatzRichtungOffset.TabIndex = 26
        Me.tbx_SpannplatzRichtungOffset.Text = "0"
        '
        'tbx_ReihenRichtungAnzahlDerVersaetze
        '
        Me.tbx_ReihenRichtungAnzahlDerVersaetze.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.tbx_ReihenRichtungAnzahlDerVersaetze.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbx_ReihenRichtungAnzahlDerVersaetze.Location = New System.Drawing.Point(401, 77)
        Me.tbx_ReihenRichtungAnzahlDerVersaetze.Name = "tbx_ReihenRichtungAnzahlDerVersaetze"
        Me.tbx_ReihenRichtungAnzahlDerVersaetze.Size = New System.Drawing.Size(33, 29)
        Me.tbx_ReihenRichtungAnzahlDerVersaetze.TabIndex = 25
        Me.tbx_ReihenRichtungAnzahlDerVersaetze.Text = "1"
        '
        'tbx_SpannplatzRichtungAnzahlDerVersaetze
        '
        Me.tbx_SpannplatzRichtungAnzahlDerVersaetze.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.tbx_SpannplatzRichtungAnzahlDerVersaetze.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbx_SpannplatzRichtungAnzahlDerVersaetze.Location = New System.Drawing.Point(401, 34)
        Me.tbx_SpannplatzRichtungAnzahlDerVersaetze.Name = "tbx_SpannplatzRichtungAnzahlDerVersaetze"
        Me.tbx_SpannplatzRichtungAnzahlDerVersaetze.Size = New System.Drawing.Size(33, 29)
        Me.tbx_SpannplatzRichtungAnzahlDerVersaetze.TabIndex = 24
        Me.tbx_SpannplatzRichtungAnzahlDerVersaetze.Text = "1"
        '
        'grb_StartOffsets
        '
        Me.grb_StartOffsets.Controls.Add(Me.Lbl_StartOffsetZ)
        Me.grb_StartOffsets.Controls.Add(Me.tbx_StartOffsetZ)
        Me.grb_StartOffsets.Controls.Add(Me.Lbl_StartOffsetY)
        Me.grb_StartOffsets.Controls.Add(Me.tbx_StartOffsetY)
        Me.grb_StartOffsets.Controls.Add(Me.Lbl_StartOffsetX)
        Me.grb_StartOffsets.Controls.Add(Me.tbx_StartOffsetX)
        Me.grb_StartOffsets.Location = New System.Drawing.Point(6, 96)
        Me.grb_StartOffsets.Name = "grb_StartOffsets"
        Me.grb_StartOffsets.Size = New System.Drawing.Size(229, 139)
        Me.grb_StartOffsets.TabIndex = 29
        Me.grb_StartOffsets.TabStop = False
        Me.grb_StartOffsets.Tag = ""
        Me.grb_StartOffsets.Text = "Startoffsets"
        '
        'Lbl_StartOffsetZ
        '
        Me.Lbl_StartOffsetZ.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Lbl_StartOffsetZ.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Lbl_StartOffsetZ.Font = New System.Drawing.Font("Arial", 20.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_StartOffsetZ.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Lbl_StartOffsetZ.Location = New System.Drawing.Point(20, 95)
        Me.Lbl_StartOffsetZ.Name = "Lbl_StartOffsetZ"
        Me.Lbl_StartOffsetZ.Size = New System.Drawing.Size(33, 29)
        Me.Lbl_StartOffsetZ.TabIndex = 34
        Me.Lbl_StartOffsetZ.Text = "Z"
        '
        'tbx_StartOffsetZ
        '
        Me.tbx_StartOffsetZ.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.tbx_StartOffsetZ.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbx_StartOffsetZ.Location = New System.Drawing.Point(90, 95)
        Me.tbx_StartOffsetZ.Name = "tbx_StartOffsetZ"
        Me.tbx_StartOffsetZ.Size = New System.Drawing.Size(70, 29)
        Me.tbx_StartOffsetZ.TabIndex = 33
        Me.tbx_StartOffsetZ.Text = "0"
        '
        'Lbl_StartOffsetY
        '
        Me.Lbl_StartOffsetY.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Lbl_StartOffsetY.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Lbl_StartOffsetY.Font = New System.Drawing.Font("Arial", 20.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_StartOffsetY.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Lbl_StartOffsetY.Location = New System.Drawing.Point(20, 58)
        Me.Lbl_StartOffsetY.Name = "Lbl_StartOffsetY"
        Me.Lbl_StartOffsetY.Size = New System.Drawing.Size(33, 29)
        Me.Lbl_StartOffsetY.TabIndex = 32
        Me.Lbl_StartOffsetY.Text = "Y"
        '
        'tbx_StartOffsetY
        '
        Me.tbx_StartOffsetY.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.tbx_StartOffsetY.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbx_StartOffsetY.Location = New System.Drawing.Point(90, 58)
        Me.tbx_StartOffsetY.Name = "tbx_StartOffsetY"
        Me.tbx_StartOffsetY.Size = New System.Drawing.Size(70, 29)
        Me.tbx_StartOffsetY.TabIndex = 31
        Me.tbx_StartOffsetY.Text = "0"
        '
        'Lbl_StartOffsetX
        '
        Me.Lbl_StartOffsetX.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Lbl_StartOffsetX.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Lbl_StartOffsetX.Font = New System.Drawing.Font("Arial", 20.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_StartOffsetX.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Lbl_StartOffsetX.Location = New System.Drawing.Point(20, 21)
        Me.Lbl_StartOffsetX.Name = "Lbl_StartOffsetX"
        Me.Lbl_StartOffsetX.Size = New System.Drawing.Size(33, 29)
        Me.Lbl_StartOffsetX.TabIndex = 30
        Me.Lbl_StartOffsetX.Text = "X"
        '
        'tbx_StartOffsetX
        '
        Me.tbx_StartOffsetX.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.tbx_StartOffsetX.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbx_StartOffsetX.Location = New System.Drawing.Point(90, 21)
        Me.tbx_StartOffsetX.Name = "tbx_StartOffsetX"
        Me.tbx_StartOffsetX.Size = New System.Drawing.Size(70, 29)
        Me.tbx_StartOffsetX.TabIndex = 29
        Me.tbx_StartOffsetX.Text = "0"
        '
        'grb_Variablen
        '
        Me.grb_Variablen.Controls.Add(Me.grt_MessauftragVariablen)
        Me.grb_Variablen.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grb_Variablen.Location = New System.Drawing.Point(3, 3)
        Me.grb_Variablen.Name = "grb_Variablen"
        Me.grb_Variablen.Size = New System.Drawing.Size(620, 495)
        Me.grb_Variablen.TabIndex = 28
        Me.grb_Variablen.TabStop = False
        '
        'grt_MessauftragVariablen
        '
        Me.grt_MessauftragVariablen.AllowUserToAddRows = False
        Me.grt_MessauftragVariablen.AllowUserToDeleteRows = False
        Me.grt_MessauftragVariablen.BorderStyle = System.Windows.Forms.BorderStyle.None
        DataGridViewCellStyle36.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle36.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle36.Font = New System.Drawing.Font("Open Sans", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle36.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle36.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle36.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle36.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grt_MessauftragVariablen.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle36
        Me.grt_MessauftragVariablen.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grt_MessauftragVariablen.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn2, Me.DataGridViewTextBoxColumn3})
        Me.grt_MessauftragVariablen.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grt_MessauftragVariablen.Location = New System.Drawing.Point(3, 18)
        Me.grt_MessauftragVariablen.Name = "grt_MessauftragVariablen"
        Me.grt_MessauftragVariablen.RowTemplate.DefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.grt_MessauftragVariablen.RowTemplate.Height = 50
        Me.grt_MessauftragVariablen.Size = New System.Drawing.Size(614, 474)
        Me.grt_MessauftragVariablen.TabIndex = 25
        '
        'grb_Bereiche
        '
        Me.grb_Bereiche.Controls.Add(Me.grt_MessauftragBereiche)
        Me.grb_Bereiche.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grb_Bereiche.Location = New System.Drawing.Point(629, 3)
        Me.grb_Bereiche.Name = "grb_Bereiche"
        Me.grb_Bereiche.Size = New System.Drawing.Size(332, 495)
        Me.grb_Bereiche.TabIndex = 29
        Me.grb_Bereiche.TabStop = False
        '
        'grt_MessauftragBereiche
        '
        Me.grt_MessauftragBereiche.AllowUserToAddRows = False
        Me.grt_MessauftragBereiche.AllowUserToDeleteRows = False
        Me.grt_MessauftragBereiche.BorderStyle = System.Windows.Forms.BorderStyle.None
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Open Sans", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grt_MessauftragBereiche.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.grt_MessauftragBereiche.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grt_MessauftragBereiche.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn4, Me.DataGridViewCheckBoxColumn1})
        Me.grt_MessauftragBereiche.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grt_MessauftragBereiche.Location = New System.Drawing.Point(3, 18)
        Me.grt_MessauftragBereiche.Name = "grt_MessauftragBereiche"
        Me.grt_MessauftragBereiche.RowHeadersVisible = False
        Me.grt_MessauftragBereiche.RowTemplate.DefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.grt_MessauftragBereiche.RowTemplate.DefaultCellStyle.Font = New System.Drawing.Font("Arial", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grt_MessauftragBereiche.RowTemplate.Height = 50
        Me.grt_MessauftragBereiche.Size = New System.Drawing.Size(326, 474)
        Me.grt_MessauftragBereiche.TabIndex = 25
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.DataGridViewTextBoxColumn4.DefaultCellStyle = DataGridViewCellStyle2
        Me.DataGridViewTextBoxColumn4.HeaderText = "Bereichsname"
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn4.ReadOnly = True
        Me.DataGridViewTextBoxColumn4.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DataGridViewCheckBoxColumn1
        '
        Me.DataGridViewCheckBoxColumn1.HeaderText = "Aktivieren"
        Me.DataGridViewCheckBoxColumn1.MinimumWidth = 50
        Me.DataGridViewCheckBoxColumn1.Name = "DataGridViewCheckBoxColumn1"
        '
        'butWeiter
        '
        Me.butWeiter.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butWeiter.AutoSize = True
        Me.butWeiter.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.butWeiter.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(98, Byte), Integer), CType(CType(156, Byte), Integer), CType(CType(86, Byte), Integer))
        Me.butWeiter.FlatAppearance.BorderSize = 2
        Me.butWeiter.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.butWeiter.Font = New System.Drawing.Font("Open Sans", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butWeiter.Location = New System.Drawing.Point(726, 517)
        Me.butWeiter.Name = "butWeiter"
        Me.butWeiter.Size = New System.Drawing.Size(129, 36)
        Me.butWeiter.TabIndex = 1
        Me.butWeiter.Text = "Übernehmen"
        Me.butWeiter.UseVisualStyleBackColor = True
        '
        'TimerMenuSchliessen
        '
        '
        'butAbbrechen
        '
        Me.butAbbrechen.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butAbbrechen.AutoSize = True
        Me.butAbbrechen.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.butAbbrechen.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(237, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(74, Byte), Integer))
        Me.butAbbrechen.FlatAppearance.BorderSize = 2
        Me.butAbbrechen.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.butAbbrechen.Font = New System.Drawing.Font("Open Sans", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butAbbrechen.Location = New System.Drawing.Point(861, 517)
        Me.butAbbrechen.Name = "butAbbrechen"
        Me.butAbbrechen.Size = New System.Drawing.Size(110, 36)
        Me.butAbbrechen.TabIndex = 31
        Me.butAbbrechen.Text = "Abbrechen"
        Me.butAbbrechen.UseVisualStyleBackColor = True
        '
        'pic_Teil
        '
        Me.pic_Teil.InitialImage = CType(resources.GetObject("pic_Teil.InitialImage"), System.Drawing.Image)
        Me.pic_Teil.Location = New System.Drawing.Point(16, 515)
        Me.pic_Teil.Name = "pic_Teil"
        Me.pic_Teil.Size = New System.Drawing.Size(150, 75)
        Me.pic_Teil.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pic_Teil.TabIndex = 28
        Me.pic_Teil.TabStop = False
        '
        'TimerEventButtonClick
        '
        '
        'taskmenu
        '
        Me.taskmenu.BackColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(46, Byte), Integer), CType(CType(53, Byte), Integer))
        Me.taskmenu.Font = New System.Drawing.Font("Open Sans", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.taskmenu.Name = "taskmenu"
        Me.taskmenu.Size = New System.Drawing.Size(61, 4)
        '
        'TlpSingleMulti
        '
        Me.TlpSingleMulti.ColumnCount = 2
        Me.TlpSingleMulti.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 65.0!))
        Me.TlpSingleMulti.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 35.0!))
        Me.TlpSingleMulti.Controls.Add(Me.grb_Bereiche, 1, 0)
        Me.TlpSingleMulti.Controls.Add(Me.grb_Variablen, 0, 0)
        Me.TlpSingleMulti.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TlpSingleMulti.Location = New System.Drawing.Point(10, 10)
        Me.TlpSingleMulti.Name = "TlpSingleMulti"
        Me.TlpSingleMulti.RowCount = 1
        Me.TlpSingleMulti.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TlpSingleMulti.Size = New System.Drawing.Size(964, 501)
        Me.TlpSingleMulti.TabIndex = 33
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.DataGridViewTextBoxColumn2.DefaultCellStyle = DataGridViewCellStyle3
        Me.DataGridViewTextBoxColumn2.Frozen = True
        Me.DataGridViewTextBoxColumn2.HeaderText = "Bereichsname"
        Me.DataGridViewTextBoxColumn2.MinimumWidth = 100
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.ReadOnly = True
        Me.DataGridViewTextBoxColumn2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DataGridViewTextBoxColumn3.HeaderText = "Wert"
        Me.DataGridViewTextBoxColumn3.MinimumWidth = 100
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'FrmVariableEinzelUndMehrfachlaufEinrichten
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(46, Byte), Integer), CType(CType(53, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(984, 561)
        Me.Controls.Add(Me.TlpSingleMulti)
        Me.Controls.Add(Me.butAbbrechen)
        Me.Controls.Add(Me.butWeiter)
        Me.Font = New System.Drawing.Font("Open Sans", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.White
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(600, 250)
        Me.Name = "FrmVariableEinzelUndMehrfachlaufEinrichten"
        Me.Padding = New System.Windows.Forms.Padding(10, 10, 10, 50)
        Me.Text = "ProgrammVariablenEingabe"
        Me.TopMost = True
        Me.grb_BereicheTabelle.ResumeLayout(False)
        CType(Me.grt_MessauftragPalettenlaufBereiche, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grb_VariablenTabelle.ResumeLayout(False)
        CType(Me.grt_MessauftragPalettenlaufVariablenShow, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grb_PalettenLaufParameter.ResumeLayout(False)
        Me.grb_PalettenLaufParameter.PerformLayout()
        Me.grb_StartOffsets.ResumeLayout(False)
        Me.grb_StartOffsets.PerformLayout()
        Me.grb_Variablen.ResumeLayout(False)
        CType(Me.grt_MessauftragVariablen, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grb_Bereiche.ResumeLayout(False)
        CType(Me.grt_MessauftragBereiche, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pic_Teil, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TlpSingleMulti.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents grb_BereicheTabelle As System.Windows.Forms.GroupBox
    Friend WithEvents grt_MessauftragPalettenlaufBereiche As System.Windows.Forms.DataGridView
    Friend WithEvents BereichsName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PPBreiche As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents cbx_ListeDerExtAusrichtungen As System.Windows.Forms.ComboBox
    Friend WithEvents lbl_ListeDerExtAusrichtungen As System.Windows.Forms.Label
    Friend WithEvents but_Palettenprogramm_Start As System.Windows.Forms.Button
    Friend WithEvents but_Palettenprogramm_Auswahl As System.Windows.Forms.Button
    Friend WithEvents pic_Teil As System.Windows.Forms.PictureBox
    Friend WithEvents grb_VariablenTabelle As System.Windows.Forms.GroupBox
    Friend WithEvents grt_MessauftragPalettenlaufVariablenShow As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents VariablenWert As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents lbl_PPBeschriftung As System.Windows.Forms.Label
    Friend WithEvents lbl_AusgehaehltesProgramm As System.Windows.Forms.Label
    Friend WithEvents grb_PalettenLaufParameter As System.Windows.Forms.GroupBox
    Friend WithEvents tbx_AnzahlDerTeile As System.Windows.Forms.TextBox
    Friend WithEvents Lbl_AnzahlDerTeile As System.Windows.Forms.Label
    Friend WithEvents Lbl_ReihenRichtungBeschriftung As System.Windows.Forms.Label
    Friend WithEvents Lbl_SpannplatzRichtungBeschriftung As System.Windows.Forms.Label
    Friend WithEvents tbx_AktuellerLauf As System.Windows.Forms.TextBox
    Friend WithEvents Lbl_AktuellerLauf As System.Windows.Forms.Label
    Friend WithEvents Lbl_Offset As System.Windows.Forms.Label
    Friend WithEvents Lbl_Anzahl As System.Windows.Forms.Label
    Friend WithEvents Lbl_ReihenRichtung As System.Windows.Forms.Label
    Friend WithEvents Lbl_SpannplatzRichtung As System.Windows.Forms.Label
    Friend WithEvents tbx_ReihenRichtungOffset As System.Windows.Forms.TextBox
    Friend WithEvents tbx_SpannplatzRichtungOffset As System.Windows.Forms.TextBox
    Friend WithEvents tbx_ReihenRichtungAnzahlDerVersaetze As System.Windows.Forms.TextBox
    Friend WithEvents tbx_SpannplatzRichtungAnzahlDerVersaetze As System.Windows.Forms.TextBox
    Friend WithEvents grb_StartOffsets As System.Windows.Forms.GroupBox
    Friend WithEvents Lbl_StartOffsetZ As System.Windows.Forms.Label
    Friend WithEvents tbx_StartOffsetZ As System.Windows.Forms.TextBox
    Friend WithEvents Lbl_StartOffsetY As System.Windows.Forms.Label
    Friend WithEvents tbx_StartOffsetY As System.Windows.Forms.TextBox
    Friend WithEvents Lbl_StartOffsetX As System.Windows.Forms.Label
    Friend WithEvents tbx_StartOffsetX As System.Windows.Forms.TextBox
    Friend WithEvents grb_Variablen As System.Windows.Forms.GroupBox
    Friend WithEvents grt_MessauftragVariablen As System.Windows.Forms.DataGridView
    Friend WithEvents grb_Bereiche As System.Windows.Forms.GroupBox
    Friend WithEvents grt_MessauftragBereiche As System.Windows.Forms.DataGridView
    Friend WithEvents butWeiter As System.Windows.Forms.Button
    Friend WithEvents TimerMenuSchliessen As System.Windows.Forms.Timer
    Friend WithEvents butAbbrechen As System.Windows.Forms.Button
    Friend WithEvents TimerEventButtonClick As System.Windows.Forms.Timer
    Friend WithEvents taskmenu As ContextMenuStrip
    Friend WithEvents TlpSingleMulti As TableLayoutPanel
    Friend WithEvents DataGridViewTextBoxColumn4 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewCheckBoxColumn1 As DataGridViewCheckBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As DataGridViewTextBoxColumn
End Class
