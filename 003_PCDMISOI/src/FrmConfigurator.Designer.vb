<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmConfigurator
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmConfigurator))
        Me.grtProgrammVariable = New System.Windows.Forms.DataGridView()
        Me.Programmvariablen = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Bereiche = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Kommentar = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.EintraegeNullen = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.AlleGleich = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.BtCreateConfig = New System.Windows.Forms.Button()
        Me.BtImportConfig = New System.Windows.Forms.Button()
        Me.but_Schliessen = New System.Windows.Forms.Button()
        Me.BtRemoveConfig = New System.Windows.Forms.Button()
        Me.but_BildZuweisen = New System.Windows.Forms.Button()
        Me.pic_Teil = New System.Windows.Forms.PictureBox()
        Me.BtSendAssignmentsToPrg = New System.Windows.Forms.Button()
        Me.LblSearchLines = New System.Windows.Forms.Label()
        Me.TbxSearchLines = New System.Windows.Forms.TextBox()
        Me.BtGetAssignmentsFromPrg = New System.Windows.Forms.Button()
        Me.grtProgrammBereiche = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewCheckBoxColumn1 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.TlpConfig = New System.Windows.Forms.TableLayoutPanel()
        Me.TlpAdditionalFiles = New System.Windows.Forms.TableLayoutPanel()
        Me.DgvAdditionalItems = New System.Windows.Forms.DataGridView()
        Me.BtAddFiles = New System.Windows.Forms.Button()
        Me.BtRemoveItems = New System.Windows.Forms.Button()
        Me.BtAddFolders = New System.Windows.Forms.Button()
        Me.ChbCloseRoutine = New System.Windows.Forms.CheckBox()
        CType(Me.grtProgrammVariable, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pic_Teil, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grtProgrammBereiche, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.TlpConfig.SuspendLayout()
        Me.TlpAdditionalFiles.SuspendLayout()
        CType(Me.DgvAdditionalItems, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grtProgrammVariable
        '
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Open Sans", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grtProgrammVariable.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.grtProgrammVariable.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grtProgrammVariable.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Programmvariablen, Me.Bereiche, Me.Kommentar, Me.EintraegeNullen, Me.AlleGleich})
        Me.grtProgrammVariable.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grtProgrammVariable.Location = New System.Drawing.Point(5, 5)
        Me.grtProgrammVariable.Name = "grtProgrammVariable"
        Me.grtProgrammVariable.Size = New System.Drawing.Size(778, 319)
        Me.grtProgrammVariable.TabIndex = 0
        '
        'Programmvariablen
        '
        Me.Programmvariablen.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Open Sans", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Programmvariablen.DefaultCellStyle = DataGridViewCellStyle2
        Me.Programmvariablen.HeaderText = "Variable Name"
        Me.Programmvariablen.MinimumWidth = 50
        Me.Programmvariablen.Name = "Programmvariablen"
        Me.Programmvariablen.Width = 98
        '
        'Bereiche
        '
        Me.Bereiche.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle7.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Bereiche.DefaultCellStyle = DataGridViewCellStyle7
        Me.Bereiche.HeaderText = "Vordefinierte Einträge"
        Me.Bereiche.MinimumWidth = 100
        Me.Bereiche.Name = "Bereiche"
        Me.Bereiche.Width = 133
        '
        'Kommentar
        '
        Me.Kommentar.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.Kommentar.HeaderText = "Kommentar_"
        Me.Kommentar.MinimumWidth = 100
        Me.Kommentar.Name = "Kommentar"
        '
        'EintraegeNullen
        '
        Me.EintraegeNullen.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.EintraegeNullen.HeaderText = "Reset_"
        Me.EintraegeNullen.MinimumWidth = 50
        Me.EintraegeNullen.Name = "EintraegeNullen"
        Me.EintraegeNullen.Width = 50
        '
        'AlleGleich
        '
        Me.AlleGleich.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.AlleGleich.HeaderText = "✔✔"
        Me.AlleGleich.MinimumWidth = 40
        Me.AlleGleich.Name = "AlleGleich"
        Me.AlleGleich.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.AlleGleich.Width = 43
        '
        'BtCreateConfig
        '
        Me.BtCreateConfig.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtCreateConfig.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(98, Byte), Integer), CType(CType(156, Byte), Integer), CType(CType(86, Byte), Integer))
        Me.BtCreateConfig.FlatAppearance.BorderSize = 2
        Me.BtCreateConfig.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtCreateConfig.Font = New System.Drawing.Font("Open Sans", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtCreateConfig.Location = New System.Drawing.Point(3, 505)
        Me.BtCreateConfig.Name = "BtCreateConfig"
        Me.BtCreateConfig.Size = New System.Drawing.Size(246, 47)
        Me.BtCreateConfig.TabIndex = 1
        Me.BtCreateConfig.Text = "Datei erstellen"
        Me.BtCreateConfig.UseVisualStyleBackColor = True
        '
        'BtImportConfig
        '
        Me.BtImportConfig.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(98, Byte), Integer), CType(CType(156, Byte), Integer), CType(CType(86, Byte), Integer))
        Me.BtImportConfig.FlatAppearance.BorderSize = 2
        Me.BtImportConfig.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtImportConfig.Font = New System.Drawing.Font("Open Sans", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtImportConfig.Location = New System.Drawing.Point(3, 3)
        Me.BtImportConfig.Name = "BtImportConfig"
        Me.BtImportConfig.Size = New System.Drawing.Size(246, 47)
        Me.BtImportConfig.TabIndex = 2
        Me.BtImportConfig.Text = "Datei importieren"
        Me.BtImportConfig.UseVisualStyleBackColor = True
        '
        'but_Schliessen
        '
        Me.but_Schliessen.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.but_Schliessen.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(237, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(74, Byte), Integer))
        Me.but_Schliessen.FlatAppearance.BorderSize = 2
        Me.but_Schliessen.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.but_Schliessen.Font = New System.Drawing.Font("Open Sans", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.but_Schliessen.Location = New System.Drawing.Point(3, 611)
        Me.but_Schliessen.Name = "but_Schliessen"
        Me.but_Schliessen.Size = New System.Drawing.Size(246, 47)
        Me.but_Schliessen.TabIndex = 3
        Me.but_Schliessen.Text = "Schliessen"
        Me.but_Schliessen.UseVisualStyleBackColor = True
        '
        'BtRemoveConfig
        '
        Me.BtRemoveConfig.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtRemoveConfig.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(237, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(74, Byte), Integer))
        Me.BtRemoveConfig.FlatAppearance.BorderSize = 2
        Me.BtRemoveConfig.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtRemoveConfig.Font = New System.Drawing.Font("Open Sans", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtRemoveConfig.Location = New System.Drawing.Point(3, 558)
        Me.BtRemoveConfig.Name = "BtRemoveConfig"
        Me.BtRemoveConfig.Size = New System.Drawing.Size(246, 47)
        Me.BtRemoveConfig.TabIndex = 4
        Me.BtRemoveConfig.Text = "Datei löschen"
        Me.BtRemoveConfig.UseVisualStyleBackColor = True
        '
        'but_BildZuweisen
        '
        Me.but_BildZuweisen.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(98, Byte), Integer), CType(CType(156, Byte), Integer), CType(CType(86, Byte), Integer))
        Me.but_BildZuweisen.FlatAppearance.BorderSize = 2
        Me.but_BildZuweisen.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.but_BildZuweisen.Font = New System.Drawing.Font("Open Sans", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.but_BildZuweisen.Location = New System.Drawing.Point(3, 56)
        Me.but_BildZuweisen.Name = "but_BildZuweisen"
        Me.but_BildZuweisen.Size = New System.Drawing.Size(246, 47)
        Me.but_BildZuweisen.TabIndex = 5
        Me.but_BildZuweisen.Text = "Bild zuweisen"
        Me.but_BildZuweisen.UseVisualStyleBackColor = True
        '
        'pic_Teil
        '
        Me.pic_Teil.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pic_Teil.Location = New System.Drawing.Point(3, 109)
        Me.pic_Teil.Name = "pic_Teil"
        Me.pic_Teil.Size = New System.Drawing.Size(246, 177)
        Me.pic_Teil.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pic_Teil.TabIndex = 6
        Me.pic_Teil.TabStop = False
        '
        'BtSendAssignmentsToPrg
        '
        Me.BtSendAssignmentsToPrg.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtSendAssignmentsToPrg.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(98, Byte), Integer), CType(CType(156, Byte), Integer), CType(CType(86, Byte), Integer))
        Me.BtSendAssignmentsToPrg.FlatAppearance.BorderSize = 2
        Me.BtSendAssignmentsToPrg.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtSendAssignmentsToPrg.Font = New System.Drawing.Font("Open Sans", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtSendAssignmentsToPrg.Location = New System.Drawing.Point(3, 399)
        Me.BtSendAssignmentsToPrg.Name = "BtSendAssignmentsToPrg"
        Me.BtSendAssignmentsToPrg.Size = New System.Drawing.Size(246, 47)
        Me.BtSendAssignmentsToPrg.TabIndex = 2
        Me.BtSendAssignmentsToPrg.Text = "Variablen ins Programm schreiben"
        Me.BtSendAssignmentsToPrg.UseVisualStyleBackColor = True
        '
        'LblSearchLines
        '
        Me.LblSearchLines.Font = New System.Drawing.Font("Open Sans", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblSearchLines.Location = New System.Drawing.Point(8, 294)
        Me.LblSearchLines.Margin = New System.Windows.Forms.Padding(3, 5, 3, 5)
        Me.LblSearchLines.Name = "LblSearchLines"
        Me.LblSearchLines.Size = New System.Drawing.Size(195, 72)
        Me.LblSearchLines.TabIndex = 7
        Me.LblSearchLines.Text = "Suchbereich für Existierende Variablen"
        '
        'TbxSearchLines
        '
        Me.TbxSearchLines.BackColor = System.Drawing.Color.FromArgb(CType(CType(63, Byte), Integer), CType(CType(83, Byte), Integer), CType(CType(90, Byte), Integer))
        Me.TbxSearchLines.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TbxSearchLines.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TbxSearchLines.ForeColor = System.Drawing.Color.White
        Me.TbxSearchLines.Location = New System.Drawing.Point(209, 292)
        Me.TbxSearchLines.Name = "TbxSearchLines"
        Me.TbxSearchLines.Size = New System.Drawing.Size(40, 18)
        Me.TbxSearchLines.TabIndex = 8
        Me.TbxSearchLines.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'BtGetAssignmentsFromPrg
        '
        Me.BtGetAssignmentsFromPrg.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtGetAssignmentsFromPrg.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(98, Byte), Integer), CType(CType(156, Byte), Integer), CType(CType(86, Byte), Integer))
        Me.BtGetAssignmentsFromPrg.FlatAppearance.BorderSize = 2
        Me.BtGetAssignmentsFromPrg.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtGetAssignmentsFromPrg.Font = New System.Drawing.Font("Open Sans", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtGetAssignmentsFromPrg.Location = New System.Drawing.Point(3, 452)
        Me.BtGetAssignmentsFromPrg.Name = "BtGetAssignmentsFromPrg"
        Me.BtGetAssignmentsFromPrg.Size = New System.Drawing.Size(246, 47)
        Me.BtGetAssignmentsFromPrg.TabIndex = 9
        Me.BtGetAssignmentsFromPrg.Text = "Variablen Aus Programm Lesen_"
        Me.BtGetAssignmentsFromPrg.UseVisualStyleBackColor = True
        '
        'grtProgrammBereiche
        '
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle8.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle8.Font = New System.Drawing.Font("Open Sans", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle8.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle8.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle8.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle8.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grtProgrammBereiche.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle8
        Me.grtProgrammBereiche.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grtProgrammBereiche.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn1, Me.DataGridViewTextBoxColumn2, Me.DataGridViewCheckBoxColumn1})
        Me.grtProgrammBereiche.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grtProgrammBereiche.Location = New System.Drawing.Point(5, 344)
        Me.grtProgrammBereiche.Margin = New System.Windows.Forms.Padding(3, 15, 3, 3)
        Me.grtProgrammBereiche.Name = "grtProgrammBereiche"
        Me.grtProgrammBereiche.Size = New System.Drawing.Size(778, 87)
        Me.grtProgrammBereiche.TabIndex = 10
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle9.Font = New System.Drawing.Font("Open Sans", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DataGridViewTextBoxColumn1.DefaultCellStyle = DataGridViewCellStyle9
        Me.DataGridViewTextBoxColumn1.HeaderText = "Variablen 0 oder 1"
        Me.DataGridViewTextBoxColumn1.MinimumWidth = 150
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.Width = 150
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DataGridViewTextBoxColumn2.HeaderText = "Kommentar_"
        Me.DataGridViewTextBoxColumn2.MinimumWidth = 200
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        '
        'DataGridViewCheckBoxColumn1
        '
        Me.DataGridViewCheckBoxColumn1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle10.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle10.NullValue = False
        Me.DataGridViewCheckBoxColumn1.DefaultCellStyle = DataGridViewCellStyle10
        Me.DataGridViewCheckBoxColumn1.HeaderText = "Reset"
        Me.DataGridViewCheckBoxColumn1.MinimumWidth = 50
        Me.DataGridViewCheckBoxColumn1.Name = "DataGridViewCheckBoxColumn1"
        Me.DataGridViewCheckBoxColumn1.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewCheckBoxColumn1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.DataGridViewCheckBoxColumn1.Width = 60
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer1.IsSplitterFixed = True
        Me.SplitContainer1.Location = New System.Drawing.Point(10, 10)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.TlpConfig)
        Me.SplitContainer1.Panel1.Padding = New System.Windows.Forms.Padding(5)
        Me.SplitContainer1.Panel1MinSize = 600
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.ChbCloseRoutine)
        Me.SplitContainer1.Panel2.Controls.Add(Me.BtImportConfig)
        Me.SplitContainer1.Panel2.Controls.Add(Me.BtSendAssignmentsToPrg)
        Me.SplitContainer1.Panel2.Controls.Add(Me.BtGetAssignmentsFromPrg)
        Me.SplitContainer1.Panel2.Controls.Add(Me.but_BildZuweisen)
        Me.SplitContainer1.Panel2.Controls.Add(Me.BtRemoveConfig)
        Me.SplitContainer1.Panel2.Controls.Add(Me.BtCreateConfig)
        Me.SplitContainer1.Panel2.Controls.Add(Me.LblSearchLines)
        Me.SplitContainer1.Panel2.Controls.Add(Me.but_Schliessen)
        Me.SplitContainer1.Panel2.Controls.Add(Me.TbxSearchLines)
        Me.SplitContainer1.Panel2.Controls.Add(Me.pic_Teil)
        Me.SplitContainer1.Panel2.Padding = New System.Windows.Forms.Padding(5)
        Me.SplitContainer1.Panel2MinSize = 237
        Me.SplitContainer1.Size = New System.Drawing.Size(1064, 666)
        Me.SplitContainer1.SplitterDistance = 798
        Me.SplitContainer1.SplitterWidth = 5
        Me.SplitContainer1.TabIndex = 11
        '
        'TlpConfig
        '
        Me.TlpConfig.CellBorderStyle = System.Windows.Forms.TableLayoutPanelCellBorderStyle.Outset
        Me.TlpConfig.ColumnCount = 1
        Me.TlpConfig.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TlpConfig.Controls.Add(Me.grtProgrammVariable, 0, 0)
        Me.TlpConfig.Controls.Add(Me.grtProgrammBereiche, 0, 1)
        Me.TlpConfig.Controls.Add(Me.TlpAdditionalFiles, 0, 2)
        Me.TlpConfig.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TlpConfig.Location = New System.Drawing.Point(5, 5)
        Me.TlpConfig.Name = "TlpConfig"
        Me.TlpConfig.RowCount = 3
        Me.TlpConfig.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 60.0!))
        Me.TlpConfig.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 105.0!))
        Me.TlpConfig.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 40.0!))
        Me.TlpConfig.Size = New System.Drawing.Size(788, 656)
        Me.TlpConfig.TabIndex = 1
        '
        'TlpAdditionalFiles
        '
        Me.TlpAdditionalFiles.ColumnCount = 3
        Me.TlpAdditionalFiles.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TlpAdditionalFiles.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33334!))
        Me.TlpAdditionalFiles.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33334!))
        Me.TlpAdditionalFiles.Controls.Add(Me.DgvAdditionalItems, 0, 1)
        Me.TlpAdditionalFiles.Controls.Add(Me.BtAddFiles, 0, 0)
        Me.TlpAdditionalFiles.Controls.Add(Me.BtRemoveItems, 2, 0)
        Me.TlpAdditionalFiles.Controls.Add(Me.BtAddFolders, 1, 0)
        Me.TlpAdditionalFiles.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TlpAdditionalFiles.Location = New System.Drawing.Point(5, 451)
        Me.TlpAdditionalFiles.Margin = New System.Windows.Forms.Padding(3, 15, 3, 3)
        Me.TlpAdditionalFiles.Name = "TlpAdditionalFiles"
        Me.TlpAdditionalFiles.RowCount = 2
        Me.TlpAdditionalFiles.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35.0!))
        Me.TlpAdditionalFiles.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TlpAdditionalFiles.Size = New System.Drawing.Size(778, 200)
        Me.TlpAdditionalFiles.TabIndex = 2
        '
        'DgvAdditionalItems
        '
        Me.DgvAdditionalItems.AllowDrop = True
        Me.DgvAdditionalItems.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.TlpAdditionalFiles.SetColumnSpan(Me.DgvAdditionalItems, 3)
        Me.DgvAdditionalItems.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DgvAdditionalItems.Location = New System.Drawing.Point(3, 38)
        Me.DgvAdditionalItems.Name = "DgvAdditionalItems"
        Me.DgvAdditionalItems.Size = New System.Drawing.Size(772, 159)
        Me.DgvAdditionalItems.TabIndex = 0
        '
        'BtAddFiles
        '
        Me.BtAddFiles.AutoSize = True
        Me.BtAddFiles.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BtAddFiles.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.BtAddFiles.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtAddFiles.Font = New System.Drawing.Font("Open Sans", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtAddFiles.ForeColor = System.Drawing.Color.White
        Me.BtAddFiles.Image = My.Resources.Resources.AddFile
        Me.BtAddFiles.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.BtAddFiles.Location = New System.Drawing.Point(3, 0)
        Me.BtAddFiles.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.BtAddFiles.Name = "BtAddFiles"
        Me.BtAddFiles.Size = New System.Drawing.Size(92, 32)
        Me.BtAddFiles.TabIndex = 3
        Me.BtAddFiles.Text = "Add files"
        Me.BtAddFiles.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.BtAddFiles.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.BtAddFiles.UseVisualStyleBackColor = True
        '
        'BtRemoveItems
        '
        Me.BtRemoveItems.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtRemoveItems.AutoSize = True
        Me.BtRemoveItems.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BtRemoveItems.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.BtRemoveItems.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtRemoveItems.Font = New System.Drawing.Font("Open Sans", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtRemoveItems.ForeColor = System.Drawing.Color.White
        Me.BtRemoveItems.Image = My.Resources.Resources.RemoveFile
        Me.BtRemoveItems.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.BtRemoveItems.Location = New System.Drawing.Point(652, 0)
        Me.BtRemoveItems.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.BtRemoveItems.Name = "BtRemoveItems"
        Me.BtRemoveItems.Size = New System.Drawing.Size(123, 32)
        Me.BtRemoveItems.TabIndex = 3
        Me.BtRemoveItems.Text = "Remove items"
        Me.BtRemoveItems.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.BtRemoveItems.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.BtRemoveItems.UseVisualStyleBackColor = True
        '
        'BtAddFolders
        '
        Me.BtAddFolders.AutoSize = True
        Me.BtAddFolders.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BtAddFolders.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.BtAddFolders.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtAddFolders.Font = New System.Drawing.Font("Open Sans", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtAddFolders.ForeColor = System.Drawing.Color.White
        Me.BtAddFolders.Image = My.Resources.Resources.AddFile
        Me.BtAddFolders.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.BtAddFolders.Location = New System.Drawing.Point(262, 0)
        Me.BtAddFolders.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.BtAddFolders.Name = "BtAddFolders"
        Me.BtAddFolders.Size = New System.Drawing.Size(108, 32)
        Me.BtAddFolders.TabIndex = 3
        Me.BtAddFolders.Text = "Add folders"
        Me.BtAddFolders.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.BtAddFolders.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.BtAddFolders.UseVisualStyleBackColor = True
        '
        'ChbCloseRoutine
        '
        Me.ChbCloseRoutine.AutoSize = True
        Me.ChbCloseRoutine.Location = New System.Drawing.Point(8, 374)
        Me.ChbCloseRoutine.Name = "ChbCloseRoutine"
        Me.ChbCloseRoutine.Size = New System.Drawing.Size(201, 19)
        Me.ChbCloseRoutine.TabIndex = 10
        Me.ChbCloseRoutine.Text = "Routine nach Abschluss schließen"
        Me.ChbCloseRoutine.UseVisualStyleBackColor = True
        '
        'FrmConfigurator
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(46, Byte), Integer), CType(CType(53, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1084, 686)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Font = New System.Drawing.Font("Open Sans", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.White
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(900, 725)
        Me.Name = "FrmConfigurator"
        Me.Padding = New System.Windows.Forms.Padding(10)
        Me.Text = "frm_PalettenlaufKonfigurieren"
        CType(Me.grtProgrammVariable, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pic_Teil, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grtProgrammBereiche, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.TlpConfig.ResumeLayout(False)
        Me.TlpAdditionalFiles.ResumeLayout(False)
        Me.TlpAdditionalFiles.PerformLayout()
        CType(Me.DgvAdditionalItems, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents grtProgrammVariable As System.Windows.Forms.DataGridView
    Friend WithEvents BtCreateConfig As System.Windows.Forms.Button
    Friend WithEvents BtImportConfig As Button
    Friend WithEvents but_Schliessen As Button
    Friend WithEvents BtRemoveConfig As Button
    Friend WithEvents but_BildZuweisen As Button
    Friend WithEvents pic_Teil As PictureBox
    Friend WithEvents BtSendAssignmentsToPrg As Button
    Friend WithEvents LblSearchLines As Label
    Friend WithEvents TbxSearchLines As TextBox
    Friend WithEvents BtGetAssignmentsFromPrg As Button
    Friend WithEvents grtProgrammBereiche As DataGridView
    Friend WithEvents SplitContainer1 As SplitContainer
    Friend WithEvents TlpConfig As TableLayoutPanel
    Friend WithEvents TlpAdditionalFiles As TableLayoutPanel
    Friend WithEvents DgvAdditionalItems As DataGridView
    Friend WithEvents BtAddFiles As Button
    Friend WithEvents BtRemoveItems As Button
    Friend WithEvents BtAddFolders As Button
    Friend WithEvents DataGridViewTextBoxColumn1 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewCheckBoxColumn1 As DataGridViewCheckBoxColumn
    Friend WithEvents ChbCloseRoutine As CheckBox
    Friend WithEvents Programmvariablen As DataGridViewTextBoxColumn
    Friend WithEvents Bereiche As DataGridViewTextBoxColumn
    Friend WithEvents Kommentar As DataGridViewTextBoxColumn
    Friend WithEvents EintraegeNullen As DataGridViewCheckBoxColumn
    Friend WithEvents AlleGleich As DataGridViewCheckBoxColumn
End Class
