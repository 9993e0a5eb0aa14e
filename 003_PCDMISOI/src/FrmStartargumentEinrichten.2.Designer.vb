<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmStartargumentEinrichten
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

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmStartargumentEinrichten))
        Me.grp_StartargumentEinrichtung = New System.Windows.Forms.GroupBox()
        Me.dgvStartargumentEinrichtung = New System.Windows.Forms.DataGridView()
        Me.but_Abbrechen = New System.Windows.Forms.Button()
        Me.but_Uebernehmen = New System.Windows.Forms.Button()
        Me.Kommando = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Liste = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.grp_StartargumentEinrichtung.SuspendLayout()
        CType(Me.dgvStartargumentEinrichtung, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grp_StartargumentEinrichtung
        '
        Me.grp_StartargumentEinrichtung.Controls.Add(Me.dgvStartargumentEinrichtung)
        Me.grp_StartargumentEinrichtung.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grp_StartargumentEinrichtung.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grp_StartargumentEinrichtung.ForeColor = System.Drawing.Color.White
        Me.grp_StartargumentEinrichtung.Location = New System.Drawing.Point(10, 10)
        Me.grp_StartargumentEinrichtung.Name = "grp_StartargumentEinrichtung"
        Me.grp_StartargumentEinrichtung.Size = New System.Drawing.Size(614, 206)
        Me.grp_StartargumentEinrichtung.TabIndex = 1
        Me.grp_StartargumentEinrichtung.TabStop = False
        Me.grp_StartargumentEinrichtung.Text = "Konfiguration"
        '
        'dgvStartargumentEinrichtung
        '
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvStartargumentEinrichtung.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.dgvStartargumentEinrichtung.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvStartargumentEinrichtung.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Kommando, Me.Liste})
        Me.dgvStartargumentEinrichtung.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvStartargumentEinrichtung.Location = New System.Drawing.Point(3, 21)
        Me.dgvStartargumentEinrichtung.Name = "dgvStartargumentEinrichtung"
        Me.dgvStartargumentEinrichtung.ReadOnly = True
        Me.dgvStartargumentEinrichtung.Size = New System.Drawing.Size(608, 182)
        Me.dgvStartargumentEinrichtung.TabIndex = 1
        '
        'but_Abbrechen
        '
        Me.but_Abbrechen.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.but_Abbrechen.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(237, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(74, Byte), Integer))
        Me.but_Abbrechen.FlatAppearance.BorderSize = 2
        Me.but_Abbrechen.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.but_Abbrechen.Font = New System.Drawing.Font("Open Sans Semibold", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.but_Abbrechen.Location = New System.Drawing.Point(474, 219)
        Me.but_Abbrechen.Name = "but_Abbrechen"
        Me.but_Abbrechen.Size = New System.Drawing.Size(150, 30)
        Me.but_Abbrechen.TabIndex = 5
        Me.but_Abbrechen.Text = "Abbrechen"
        Me.but_Abbrechen.UseVisualStyleBackColor = True
        '
        'but_Uebernehmen
        '
        Me.but_Uebernehmen.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.but_Uebernehmen.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(98, Byte), Integer), CType(CType(156, Byte), Integer), CType(CType(86, Byte), Integer))
        Me.but_Uebernehmen.FlatAppearance.BorderSize = 2
        Me.but_Uebernehmen.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.but_Uebernehmen.Font = New System.Drawing.Font("Open Sans Semibold", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.but_Uebernehmen.Location = New System.Drawing.Point(318, 219)
        Me.but_Uebernehmen.Name = "but_Uebernehmen"
        Me.but_Uebernehmen.Size = New System.Drawing.Size(150, 30)
        Me.but_Uebernehmen.TabIndex = 4
        Me.but_Uebernehmen.Text = "Übernehmen"
        Me.but_Uebernehmen.UseVisualStyleBackColor = True
        '
        'Kommando
        '
        Me.Kommando.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.Kommando.HeaderText = "Kommandozeile"
        Me.Kommando.Name = "Kommando"
        Me.Kommando.ReadOnly = True
        '
        'Liste
        '
        Me.Liste.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.Liste.HeaderText = "Liste"
        Me.Liste.Name = "Liste"
        Me.Liste.ReadOnly = True
        '
        'FrmStartargumentEinrichten
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(46, Byte), Integer), CType(CType(53, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(634, 261)
        Me.Controls.Add(Me.but_Abbrechen)
        Me.Controls.Add(Me.but_Uebernehmen)
        Me.Controls.Add(Me.grp_StartargumentEinrichtung)
        Me.Font = New System.Drawing.Font("Open Sans", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.White
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(600, 200)
        Me.Name = "frmStartargumentEinrichten"
        Me.Padding = New System.Windows.Forms.Padding(10, 10, 10, 45)
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "StartargumentEinrichten"
        Me.TopMost = True
        Me.grp_StartargumentEinrichtung.ResumeLayout(False)
        CType(Me.dgvStartargumentEinrichtung, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
