<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmVariablePalettenlaufEinrichten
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmVariablePalettenlaufEinrichten))
        Me.dgvVariablePalettenlaufEinrichten = New System.Windows.Forms.DataGridView()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BtOk = New System.Windows.Forms.Button()
        Me.BtCancel = New System.Windows.Forms.Button()
        Me.GrbVariablen = New System.Windows.Forms.GroupBox()
        Me.LblDefaultIsLoaded = New System.Windows.Forms.Label()
        Me.BtSetDefault = New System.Windows.Forms.Button()
        Me.BtLoadDefault = New System.Windows.Forms.Button()
        Me.dgvMessauftragPalettenlaufBereiche = New System.Windows.Forms.DataGridView()
        Me.BereichsName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PPBreiche = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.GrbBereiche = New System.Windows.Forms.GroupBox()
        Me.TimerMenuSchliessen = New System.Windows.Forms.Timer(Me.components)
        Me.taskmenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.TimerSetFocus = New System.Windows.Forms.Timer(Me.components)
        Me.TlpPaletEinrichten = New System.Windows.Forms.TableLayoutPanel()
        Me.LblCurRoutine = New System.Windows.Forms.Label()
        Me.LblPalletAssignmentChanged = New System.Windows.Forms.Label()
        CType(Me.dgvVariablePalettenlaufEinrichten, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GrbVariablen.SuspendLayout()
        CType(Me.dgvMessauftragPalettenlaufBereiche, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GrbBereiche.SuspendLayout()
        Me.TlpPaletEinrichten.SuspendLayout()
        Me.SuspendLayout()
        '
        'dgvVariablePalettenlaufEinrichten
        '
        Me.dgvVariablePalettenlaufEinrichten.AllowUserToAddRows = False
        Me.dgvVariablePalettenlaufEinrichten.AllowUserToDeleteRows = False
        Me.dgvVariablePalettenlaufEinrichten.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(46, Byte), Integer), CType(CType(53, Byte), Integer))
        Me.dgvVariablePalettenlaufEinrichten.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgvVariablePalettenlaufEinrichten.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvVariablePalettenlaufEinrichten.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1})
        Me.dgvVariablePalettenlaufEinrichten.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvVariablePalettenlaufEinrichten.GridColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(46, Byte), Integer), CType(CType(53, Byte), Integer))
        Me.dgvVariablePalettenlaufEinrichten.Location = New System.Drawing.Point(4, 70)
        Me.dgvVariablePalettenlaufEinrichten.Margin = New System.Windows.Forms.Padding(4)
        Me.dgvVariablePalettenlaufEinrichten.Name = "dgvVariablePalettenlaufEinrichten"
        Me.dgvVariablePalettenlaufEinrichten.ReadOnly = True
        Me.dgvVariablePalettenlaufEinrichten.RowTemplate.DefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.dgvVariablePalettenlaufEinrichten.RowTemplate.DefaultCellStyle.Font = New System.Drawing.Font("Arial", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dgvVariablePalettenlaufEinrichten.RowTemplate.Height = 30
        Me.dgvVariablePalettenlaufEinrichten.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.dgvVariablePalettenlaufEinrichten.Size = New System.Drawing.Size(675, 571)
        Me.dgvVariablePalettenlaufEinrichten.TabIndex = 0
        '
        'Column1
        '
        Me.Column1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Open Sans", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Column1.DefaultCellStyle = DataGridViewCellStyle1
        Me.Column1.Frozen = True
        Me.Column1.HeaderText = "Column1"
        Me.Column1.MinimumWidth = 100
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = True
        Me.Column1.Width = 103
        '
        'BtOk
        '
        Me.BtOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtOk.AutoSize = True
        Me.BtOk.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BtOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.BtOk.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(98, Byte), Integer), CType(CType(156, Byte), Integer), CType(CType(86, Byte), Integer))
        Me.BtOk.FlatAppearance.BorderSize = 2
        Me.BtOk.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtOk.Font = New System.Drawing.Font("Open Sans", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtOk.Location = New System.Drawing.Point(797, 718)
        Me.BtOk.Margin = New System.Windows.Forms.Padding(4)
        Me.BtOk.Name = "BtOk"
        Me.BtOk.Size = New System.Drawing.Size(148, 34)
        Me.BtOk.TabIndex = 1
        Me.BtOk.Text = "Messung starten"
        Me.BtOk.UseVisualStyleBackColor = True
        '
        'BtCancel
        '
        Me.BtCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtCancel.AutoSize = True
        Me.BtCancel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BtCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BtCancel.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(237, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(74, Byte), Integer))
        Me.BtCancel.FlatAppearance.BorderSize = 2
        Me.BtCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtCancel.Font = New System.Drawing.Font("Open Sans", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtCancel.Location = New System.Drawing.Point(969, 718)
        Me.BtCancel.Margin = New System.Windows.Forms.Padding(4)
        Me.BtCancel.Name = "BtCancel"
        Me.BtCancel.Size = New System.Drawing.Size(104, 34)
        Me.BtCancel.TabIndex = 2
        Me.BtCancel.Text = "Abbrechen"
        Me.BtCancel.UseVisualStyleBackColor = True
        '
        'GrbVariablen
        '
        Me.GrbVariablen.Controls.Add(Me.LblDefaultIsLoaded)
        Me.GrbVariablen.Controls.Add(Me.BtSetDefault)
        Me.GrbVariablen.Controls.Add(Me.dgvVariablePalettenlaufEinrichten)
        Me.GrbVariablen.Controls.Add(Me.BtLoadDefault)
        Me.GrbVariablen.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GrbVariablen.Font = New System.Drawing.Font("Open Sans", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GrbVariablen.ForeColor = System.Drawing.Color.White
        Me.GrbVariablen.Location = New System.Drawing.Point(4, 46)
        Me.GrbVariablen.Margin = New System.Windows.Forms.Padding(4)
        Me.GrbVariablen.Name = "GrbVariablen"
        Me.GrbVariablen.Padding = New System.Windows.Forms.Padding(4, 48, 4, 4)
        Me.GrbVariablen.Size = New System.Drawing.Size(683, 645)
        Me.GrbVariablen.TabIndex = 4
        Me.GrbVariablen.TabStop = False
        Me.GrbVariablen.Text = "Programmvariablen"
        '
        'LblDefaultIsLoaded
        '
        Me.LblDefaultIsLoaded.AutoSize = True
        Me.LblDefaultIsLoaded.Font = New System.Drawing.Font("Open Sans", 9.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblDefaultIsLoaded.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.LblDefaultIsLoaded.Location = New System.Drawing.Point(317, 44)
        Me.LblDefaultIsLoaded.Margin = New System.Windows.Forms.Padding(10, 11, 10, 11)
        Me.LblDefaultIsLoaded.Name = "LblDefaultIsLoaded"
        Me.LblDefaultIsLoaded.Size = New System.Drawing.Size(103, 17)
        Me.LblDefaultIsLoaded.TabIndex = 30
        Me.LblDefaultIsLoaded.Text = "Standard geladen"
        Me.LblDefaultIsLoaded.Visible = False
        '
        'BtSetDefault
        '
        Me.BtSetDefault.AutoSize = True
        Me.BtSetDefault.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BtSetDefault.FlatAppearance.BorderColor = System.Drawing.Color.DodgerBlue
        Me.BtSetDefault.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtSetDefault.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtSetDefault.Location = New System.Drawing.Point(7, 36)
        Me.BtSetDefault.Margin = New System.Windows.Forms.Padding(4)
        Me.BtSetDefault.Name = "BtSetDefault"
        Me.BtSetDefault.Size = New System.Drawing.Size(137, 30)
        Me.BtSetDefault.TabIndex = 29
        Me.BtSetDefault.Text = "Als Standard setzen"
        Me.BtSetDefault.UseVisualStyleBackColor = True
        '
        'BtLoadDefault
        '
        Me.BtLoadDefault.AutoSize = True
        Me.BtLoadDefault.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BtLoadDefault.FlatAppearance.BorderColor = System.Drawing.Color.DodgerBlue
        Me.BtLoadDefault.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtLoadDefault.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtLoadDefault.Location = New System.Drawing.Point(174, 36)
        Me.BtLoadDefault.Margin = New System.Windows.Forms.Padding(4, 14, 4, 4)
        Me.BtLoadDefault.Name = "BtLoadDefault"
        Me.BtLoadDefault.Size = New System.Drawing.Size(111, 30)
        Me.BtLoadDefault.TabIndex = 30
        Me.BtLoadDefault.Text = "Standard laden"
        Me.BtLoadDefault.UseVisualStyleBackColor = True
        Me.BtLoadDefault.Visible = False
        '
        'dgvMessauftragPalettenlaufBereiche
        '
        Me.dgvMessauftragPalettenlaufBereiche.AllowUserToAddRows = False
        Me.dgvMessauftragPalettenlaufBereiche.AllowUserToDeleteRows = False
        Me.dgvMessauftragPalettenlaufBereiche.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(46, Byte), Integer), CType(CType(53, Byte), Integer))
        Me.dgvMessauftragPalettenlaufBereiche.BorderStyle = System.Windows.Forms.BorderStyle.None
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(46, Byte), Integer), CType(CType(53, Byte), Integer))
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Open Sans", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvMessauftragPalettenlaufBereiche.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.dgvMessauftragPalettenlaufBereiche.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvMessauftragPalettenlaufBereiche.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.BereichsName, Me.PPBreiche})
        Me.dgvMessauftragPalettenlaufBereiche.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvMessauftragPalettenlaufBereiche.GridColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(46, Byte), Integer), CType(CType(53, Byte), Integer))
        Me.dgvMessauftragPalettenlaufBereiche.Location = New System.Drawing.Point(4, 70)
        Me.dgvMessauftragPalettenlaufBereiche.Margin = New System.Windows.Forms.Padding(4)
        Me.dgvMessauftragPalettenlaufBereiche.Name = "dgvMessauftragPalettenlaufBereiche"
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Open Sans", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvMessauftragPalettenlaufBereiche.RowHeadersDefaultCellStyle = DataGridViewCellStyle4
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.dgvMessauftragPalettenlaufBereiche.RowsDefaultCellStyle = DataGridViewCellStyle5
        Me.dgvMessauftragPalettenlaufBereiche.RowTemplate.DefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.dgvMessauftragPalettenlaufBereiche.RowTemplate.DefaultCellStyle.Font = New System.Drawing.Font("Arial", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dgvMessauftragPalettenlaufBereiche.RowTemplate.Height = 30
        Me.dgvMessauftragPalettenlaufBereiche.Size = New System.Drawing.Size(357, 571)
        Me.dgvMessauftragPalettenlaufBereiche.TabIndex = 26
        '
        'BereichsName
        '
        Me.BereichsName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.BereichsName.DefaultCellStyle = DataGridViewCellStyle6
        Me.BereichsName.HeaderText = "Bereichsname"
        Me.BereichsName.MinimumWidth = 100
        Me.BereichsName.Name = "BereichsName"
        Me.BereichsName.ReadOnly = True
        Me.BereichsName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'PPBreiche
        '
        Me.PPBreiche.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.PPBreiche.HeaderText = "Aktivieren"
        Me.PPBreiche.MinimumWidth = 50
        Me.PPBreiche.Name = "PPBreiche"
        '
        'GrbBereiche
        '
        Me.GrbBereiche.Controls.Add(Me.dgvMessauftragPalettenlaufBereiche)
        Me.GrbBereiche.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GrbBereiche.Font = New System.Drawing.Font("Open Sans", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GrbBereiche.ForeColor = System.Drawing.Color.White
        Me.GrbBereiche.Location = New System.Drawing.Point(695, 46)
        Me.GrbBereiche.Margin = New System.Windows.Forms.Padding(4)
        Me.GrbBereiche.Name = "GrbBereiche"
        Me.GrbBereiche.Padding = New System.Windows.Forms.Padding(4, 48, 4, 4)
        Me.GrbBereiche.Size = New System.Drawing.Size(365, 645)
        Me.GrbBereiche.TabIndex = 27
        Me.GrbBereiche.TabStop = False
        Me.GrbBereiche.Text = "Bereiche"
        '
        'TimerMenuSchliessen
        '
        Me.TimerMenuSchliessen.Interval = 200
        '
        'taskmenu
        '
        Me.taskmenu.BackColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(46, Byte), Integer), CType(CType(53, Byte), Integer))
        Me.taskmenu.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.taskmenu.Name = "taskmenu"
        Me.taskmenu.Size = New System.Drawing.Size(61, 4)
        '
        'TimerSetFocus
        '
        '
        'TlpPaletEinrichten
        '
        Me.TlpPaletEinrichten.ColumnCount = 2
        Me.TlpPaletEinrichten.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 65.0!))
        Me.TlpPaletEinrichten.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 35.0!))
        Me.TlpPaletEinrichten.Controls.Add(Me.LblCurRoutine, 0, 0)
        Me.TlpPaletEinrichten.Controls.Add(Me.GrbVariablen, 0, 1)
        Me.TlpPaletEinrichten.Controls.Add(Me.GrbBereiche, 1, 1)
        Me.TlpPaletEinrichten.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TlpPaletEinrichten.Location = New System.Drawing.Point(10, 6)
        Me.TlpPaletEinrichten.Margin = New System.Windows.Forms.Padding(4)
        Me.TlpPaletEinrichten.Name = "TlpPaletEinrichten"
        Me.TlpPaletEinrichten.RowCount = 2
        Me.TlpPaletEinrichten.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 42.0!))
        Me.TlpPaletEinrichten.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TlpPaletEinrichten.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TlpPaletEinrichten.Size = New System.Drawing.Size(1064, 695)
        Me.TlpPaletEinrichten.TabIndex = 28
        '
        'LblCurRoutine
        '
        Me.LblCurRoutine.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LblCurRoutine.AutoSize = True
        Me.TlpPaletEinrichten.SetColumnSpan(Me.LblCurRoutine, 2)
        Me.LblCurRoutine.Font = New System.Drawing.Font("Open Sans", 14.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblCurRoutine.Location = New System.Drawing.Point(1, 15)
        Me.LblCurRoutine.Margin = New System.Windows.Forms.Padding(1)
        Me.LblCurRoutine.Name = "LblCurRoutine"
        Me.LblCurRoutine.Size = New System.Drawing.Size(1062, 26)
        Me.LblCurRoutine.TabIndex = 28
        Me.LblCurRoutine.Text = "Current routine"
        Me.LblCurRoutine.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LblPalletAssignmentChanged
        '
        Me.LblPalletAssignmentChanged.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LblPalletAssignmentChanged.AutoSize = True
        Me.LblPalletAssignmentChanged.Font = New System.Drawing.Font("Open Sans", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblPalletAssignmentChanged.ForeColor = System.Drawing.Color.Yellow
        Me.LblPalletAssignmentChanged.Location = New System.Drawing.Point(13, 718)
        Me.LblPalletAssignmentChanged.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LblPalletAssignmentChanged.Name = "LblPalletAssignmentChanged"
        Me.LblPalletAssignmentChanged.Size = New System.Drawing.Size(485, 22)
        Me.LblPalletAssignmentChanged.TabIndex = 29
        Me.LblPalletAssignmentChanged.Text = "Pallet assignment has been changed. Please check your values."
        Me.LblPalletAssignmentChanged.Visible = False
        '
        'FrmVariablePalettenlaufEinrichten
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 18.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(46, Byte), Integer), CType(CType(53, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1084, 761)
        Me.Controls.Add(Me.LblPalletAssignmentChanged)
        Me.Controls.Add(Me.TlpPaletEinrichten)
        Me.Controls.Add(Me.BtCancel)
        Me.Controls.Add(Me.BtOk)
        Me.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.White
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MinimumSize = New System.Drawing.Size(800, 500)
        Me.Name = "FrmVariablePalettenlaufEinrichten"
        Me.Padding = New System.Windows.Forms.Padding(10, 6, 10, 60)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Palettenlauf einrichten"
        CType(Me.dgvVariablePalettenlaufEinrichten, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GrbVariablen.ResumeLayout(False)
        Me.GrbVariablen.PerformLayout()
        CType(Me.dgvMessauftragPalettenlaufBereiche, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GrbBereiche.ResumeLayout(False)
        Me.TlpPaletEinrichten.ResumeLayout(False)
        Me.TlpPaletEinrichten.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents dgvVariablePalettenlaufEinrichten As DataGridView
    Friend WithEvents BtOk As Button
    Friend WithEvents BtCancel As Button
    Friend WithEvents GrbVariablen As GroupBox
    Friend WithEvents dgvMessauftragPalettenlaufBereiche As DataGridView
    Friend WithEvents GrbBereiche As GroupBox
    Friend WithEvents TimerMenuSchliessen As Timer
    Friend WithEvents taskmenu As ContextMenuStrip
    Friend WithEvents TimerSetFocus As Timer
    Friend WithEvents TlpPaletEinrichten As TableLayoutPanel
    Friend WithEvents BereichsName As DataGridViewTextBoxColumn
    Friend WithEvents PPBreiche As DataGridViewCheckBoxColumn
    Friend WithEvents BtSetDefault As Button
    Friend WithEvents BtLoadDefault As Button
    Friend WithEvents LblPalletAssignmentChanged As Label
    Friend WithEvents LblDefaultIsLoaded As Label
    Friend WithEvents Column1 As DataGridViewTextBoxColumn
    Friend WithEvents LblCurRoutine As Label
End Class
