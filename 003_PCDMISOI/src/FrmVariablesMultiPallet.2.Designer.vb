<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FrmVariablesMultiPallet
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmVariablesMultiPallet))
        Me.TlpConfigurePallet = New System.Windows.Forms.TableLayoutPanel()
        Me.CbPallets = New PCDMIS_OI.CustControl.CustomComboBox()
        Me.PbPalletImage = New System.Windows.Forms.PictureBox()
        Me.PanVar = New System.Windows.Forms.Panel()
        Me.LbDefaultLoaded = New System.Windows.Forms.Label()
        Me.BtnSetDefault = New System.Windows.Forms.Button()
        Me.LbVariables = New System.Windows.Forms.Label()
        Me.BtnLoadDefault = New System.Windows.Forms.Button()
        Me.DgvVariables = New System.Windows.Forms.DataGridView()
        Me.DgvAreas = New System.Windows.Forms.DataGridView()
        Me.LbAreas = New System.Windows.Forms.Label()
        Me.LbPalletAssignmentChanged = New System.Windows.Forms.Label()
        Me.BtBack = New System.Windows.Forms.Button()
        Me.BtNext = New System.Windows.Forms.Button()
        Me.BtCancel = New System.Windows.Forms.Button()
        Me.taskmenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.Tlp1 = New System.Windows.Forms.TableLayoutPanel()
        Me.TlpConfigurePallet.SuspendLayout()
        CType(Me.PbPalletImage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanVar.SuspendLayout()
        CType(Me.DgvVariables, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DgvAreas, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Tlp1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TlpConfigurePallet
        '
        Me.TlpConfigurePallet.AutoScroll = True
        Me.TlpConfigurePallet.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.TlpConfigurePallet.ColumnCount = 1
        Me.Tlp1.SetColumnSpan(Me.TlpConfigurePallet, 4)
        Me.TlpConfigurePallet.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TlpConfigurePallet.Controls.Add(Me.CbPallets, 0, 0)
        Me.TlpConfigurePallet.Controls.Add(Me.PbPalletImage, 0, 5)
        Me.TlpConfigurePallet.Controls.Add(Me.PanVar, 0, 1)
        Me.TlpConfigurePallet.Controls.Add(Me.DgvVariables, 0, 2)
        Me.TlpConfigurePallet.Controls.Add(Me.DgvAreas, 0, 4)
        Me.TlpConfigurePallet.Controls.Add(Me.LbAreas, 0, 3)
        Me.TlpConfigurePallet.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TlpConfigurePallet.Location = New System.Drawing.Point(3, 3)
        Me.TlpConfigurePallet.Name = "TlpConfigurePallet"
        Me.TlpConfigurePallet.RowCount = 6
        Me.TlpConfigurePallet.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.TlpConfigurePallet.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.TlpConfigurePallet.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 48.0!))
        Me.TlpConfigurePallet.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35.0!))
        Me.TlpConfigurePallet.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TlpConfigurePallet.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 27.0!))
        Me.TlpConfigurePallet.Size = New System.Drawing.Size(1054, 603)
        Me.TlpConfigurePallet.TabIndex = 0
        '
        'CbPallets
        '
        Me.CbPallets.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.CbPallets.ArrowColor = System.Drawing.Color.White
        Me.CbPallets.BackColor = System.Drawing.Color.FromArgb(CType(CType(27, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.CbPallets.BorderColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(151, Byte), Integer), CType(CType(186, Byte), Integer))
        Me.CbPallets.BorderFocusColor = System.Drawing.Color.FromArgb(CType(CType(27, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.CbPallets.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CbPallets.EnableMouseScroll = True
        Me.CbPallets.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CbPallets.Font = New System.Drawing.Font("Open Sans", 12.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CbPallets.ForeColor = System.Drawing.Color.White
        Me.CbPallets.FormattingEnabled = True
        Me.CbPallets.Location = New System.Drawing.Point(449, 9)
        Me.CbPallets.Margin = New System.Windows.Forms.Padding(9)
        Me.CbPallets.MinimumSize = New System.Drawing.Size(120, 0)
        Me.CbPallets.Name = "CbPallets"
        Me.CbPallets.Size = New System.Drawing.Size(155, 30)
        Me.CbPallets.TabIndex = 0
        '
        'PbPalletImage
        '
        Me.PbPalletImage.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PbPalletImage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PbPalletImage.Location = New System.Drawing.Point(9, 480)
        Me.PbPalletImage.Margin = New System.Windows.Forms.Padding(9)
        Me.PbPalletImage.Name = "PbPalletImage"
        Me.PbPalletImage.Size = New System.Drawing.Size(1036, 114)
        Me.PbPalletImage.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PbPalletImage.TabIndex = 29
        Me.PbPalletImage.TabStop = False
        '
        'PanVar
        '
        Me.PanVar.Controls.Add(Me.LbDefaultLoaded)
        Me.PanVar.Controls.Add(Me.BtnSetDefault)
        Me.PanVar.Controls.Add(Me.LbVariables)
        Me.PanVar.Controls.Add(Me.BtnLoadDefault)
        Me.PanVar.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanVar.Location = New System.Drawing.Point(1, 41)
        Me.PanVar.Margin = New System.Windows.Forms.Padding(1)
        Me.PanVar.Name = "PanVar"
        Me.PanVar.Size = New System.Drawing.Size(1052, 38)
        Me.PanVar.TabIndex = 2
        '
        'LbDefaultLoaded
        '
        Me.LbDefaultLoaded.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LbDefaultLoaded.AutoSize = True
        Me.LbDefaultLoaded.Font = New System.Drawing.Font("Open Sans", 9.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LbDefaultLoaded.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.LbDefaultLoaded.Location = New System.Drawing.Point(939, 12)
        Me.LbDefaultLoaded.Margin = New System.Windows.Forms.Padding(10, 11, 10, 11)
        Me.LbDefaultLoaded.Name = "LbDefaultLoaded"
        Me.LbDefaultLoaded.Size = New System.Drawing.Size(103, 17)
        Me.LbDefaultLoaded.TabIndex = 5
        Me.LbDefaultLoaded.Text = "Standard geladen"
        Me.LbDefaultLoaded.Visible = False
        '
        'BtnSetDefault
        '
        Me.BtnSetDefault.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnSetDefault.AutoSize = True
        Me.BtnSetDefault.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BtnSetDefault.FlatAppearance.BorderColor = System.Drawing.Color.DodgerBlue
        Me.BtnSetDefault.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnSetDefault.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnSetDefault.Location = New System.Drawing.Point(669, 4)
        Me.BtnSetDefault.Margin = New System.Windows.Forms.Padding(4)
        Me.BtnSetDefault.Name = "BtnSetDefault"
        Me.BtnSetDefault.Size = New System.Drawing.Size(137, 30)
        Me.BtnSetDefault.TabIndex = 3
        Me.BtnSetDefault.Text = "Als Standard setzen"
        Me.BtnSetDefault.UseVisualStyleBackColor = True
        '
        'LbVariables
        '
        Me.LbVariables.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LbVariables.AutoSize = True
        Me.LbVariables.Font = New System.Drawing.Font("Open Sans", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LbVariables.Location = New System.Drawing.Point(3, 8)
        Me.LbVariables.Margin = New System.Windows.Forms.Padding(3)
        Me.LbVariables.Name = "LbVariables"
        Me.LbVariables.Size = New System.Drawing.Size(84, 22)
        Me.LbVariables.TabIndex = 1
        Me.LbVariables.Text = "Variables"
        '
        'BtnLoadDefault
        '
        Me.BtnLoadDefault.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnLoadDefault.AutoSize = True
        Me.BtnLoadDefault.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BtnLoadDefault.FlatAppearance.BorderColor = System.Drawing.Color.DodgerBlue
        Me.BtnLoadDefault.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnLoadDefault.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnLoadDefault.Location = New System.Drawing.Point(814, 4)
        Me.BtnLoadDefault.Margin = New System.Windows.Forms.Padding(4, 14, 4, 4)
        Me.BtnLoadDefault.Name = "BtnLoadDefault"
        Me.BtnLoadDefault.Size = New System.Drawing.Size(111, 30)
        Me.BtnLoadDefault.TabIndex = 4
        Me.BtnLoadDefault.Text = "Standard laden"
        Me.BtnLoadDefault.UseVisualStyleBackColor = True
        Me.BtnLoadDefault.Visible = False
        '
        'DgvVariables
        '
        Me.DgvVariables.AllowUserToAddRows = False
        Me.DgvVariables.AllowUserToDeleteRows = False
        Me.DgvVariables.AllowUserToResizeRows = False
        Me.DgvVariables.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(46, Byte), Integer), CType(CType(53, Byte), Integer))
        Me.DgvVariables.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DgvVariables.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DgvVariables.Location = New System.Drawing.Point(3, 83)
        Me.DgvVariables.MultiSelect = False
        Me.DgvVariables.Name = "DgvVariables"
        Me.DgvVariables.Size = New System.Drawing.Size(1048, 228)
        Me.DgvVariables.TabIndex = 6
        '
        'DgvAreas
        '
        Me.DgvAreas.AllowUserToAddRows = False
        Me.DgvAreas.AllowUserToDeleteRows = False
        Me.DgvAreas.AllowUserToResizeRows = False
        Me.DgvAreas.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(46, Byte), Integer), CType(CType(53, Byte), Integer))
        Me.DgvAreas.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DgvAreas.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DgvAreas.Location = New System.Drawing.Point(3, 352)
        Me.DgvAreas.MultiSelect = False
        Me.DgvAreas.Name = "DgvAreas"
        Me.DgvAreas.ShowCellToolTips = False
        Me.DgvAreas.Size = New System.Drawing.Size(1048, 116)
        Me.DgvAreas.TabIndex = 8
        '
        'LbAreas
        '
        Me.LbAreas.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LbAreas.AutoSize = True
        Me.LbAreas.Font = New System.Drawing.Font("Open Sans", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LbAreas.Location = New System.Drawing.Point(3, 324)
        Me.LbAreas.Margin = New System.Windows.Forms.Padding(3)
        Me.LbAreas.Name = "LbAreas"
        Me.LbAreas.Size = New System.Drawing.Size(55, 22)
        Me.LbAreas.TabIndex = 7
        Me.LbAreas.Text = "Areas"
        '
        'LbPalletAssignmentChanged
        '
        Me.LbPalletAssignmentChanged.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LbPalletAssignmentChanged.AutoSize = True
        Me.LbPalletAssignmentChanged.Font = New System.Drawing.Font("Open Sans", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LbPalletAssignmentChanged.ForeColor = System.Drawing.Color.Yellow
        Me.LbPalletAssignmentChanged.Location = New System.Drawing.Point(3, 624)
        Me.LbPalletAssignmentChanged.Margin = New System.Windows.Forms.Padding(3)
        Me.LbPalletAssignmentChanged.Name = "LbPalletAssignmentChanged"
        Me.LbPalletAssignmentChanged.Size = New System.Drawing.Size(485, 22)
        Me.LbPalletAssignmentChanged.TabIndex = 9
        Me.LbPalletAssignmentChanged.Text = "Pallet assignment has been changed. Please check your values."
        Me.LbPalletAssignmentChanged.Visible = False
        '
        'BtBack
        '
        Me.BtBack.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtBack.AutoSize = True
        Me.BtBack.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BtBack.DialogResult = System.Windows.Forms.DialogResult.Retry
        Me.BtBack.FlatAppearance.BorderColor = System.Drawing.Color.DodgerBlue
        Me.BtBack.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtBack.Font = New System.Drawing.Font("Open Sans", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtBack.Location = New System.Drawing.Point(838, 614)
        Me.BtBack.Name = "BtBack"
        Me.BtBack.Size = New System.Drawing.Size(39, 32)
        Me.BtBack.TabIndex = 10
        Me.BtBack.Text = "<<"
        Me.BtBack.UseVisualStyleBackColor = True
        Me.BtBack.Visible = False
        '
        'BtNext
        '
        Me.BtNext.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtNext.AutoSize = True
        Me.BtNext.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BtNext.FlatAppearance.BorderColor = System.Drawing.Color.Lime
        Me.BtNext.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtNext.Font = New System.Drawing.Font("Open Sans", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtNext.Location = New System.Drawing.Point(918, 614)
        Me.BtNext.Name = "BtNext"
        Me.BtNext.Size = New System.Drawing.Size(39, 32)
        Me.BtNext.TabIndex = 11
        Me.BtNext.Text = ">>"
        Me.BtNext.UseVisualStyleBackColor = True
        '
        'BtCancel
        '
        Me.BtCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtCancel.AutoSize = True
        Me.BtCancel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BtCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BtCancel.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(237, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(74, Byte), Integer))
        Me.BtCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtCancel.Font = New System.Drawing.Font("Open Sans", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtCancel.Location = New System.Drawing.Point(963, 614)
        Me.BtCancel.Name = "BtCancel"
        Me.BtCancel.Size = New System.Drawing.Size(94, 32)
        Me.BtCancel.TabIndex = 12
        Me.BtCancel.Text = "Abbrechen"
        Me.BtCancel.UseVisualStyleBackColor = True
        '
        'taskmenu
        '
        Me.taskmenu.BackColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(46, Byte), Integer), CType(CType(53, Byte), Integer))
        Me.taskmenu.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.taskmenu.Name = "taskmenu"
        Me.taskmenu.Size = New System.Drawing.Size(61, 4)
        '
        'Tlp1
        '
        Me.Tlp1.ColumnCount = 4
        Me.Tlp1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.Tlp1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.Tlp1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.Tlp1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 100.0!))
        Me.Tlp1.Controls.Add(Me.LbPalletAssignmentChanged, 0, 1)
        Me.Tlp1.Controls.Add(Me.BtBack, 1, 1)
        Me.Tlp1.Controls.Add(Me.BtNext, 2, 1)
        Me.Tlp1.Controls.Add(Me.BtCancel, 3, 1)
        Me.Tlp1.Controls.Add(Me.TlpConfigurePallet, 0, 0)
        Me.Tlp1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Tlp1.Location = New System.Drawing.Point(12, 6)
        Me.Tlp1.Name = "Tlp1"
        Me.Tlp1.RowCount = 2
        Me.Tlp1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.Tlp1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.Tlp1.Size = New System.Drawing.Size(1060, 649)
        Me.Tlp1.TabIndex = 1
        '
        'FrmVariablesMultiPallet
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 18.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(46, Byte), Integer), CType(CType(53, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1084, 661)
        Me.Controls.Add(Me.Tlp1)
        Me.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.White
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MinimumSize = New System.Drawing.Size(800, 500)
        Me.Name = "FrmVariablesMultiPallet"
        Me.Padding = New System.Windows.Forms.Padding(12, 6, 12, 6)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Palettenlauf einrichten"
        Me.TlpConfigurePallet.ResumeLayout(False)
        Me.TlpConfigurePallet.PerformLayout()
        CType(Me.PbPalletImage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanVar.ResumeLayout(False)
        Me.PanVar.PerformLayout()
        CType(Me.DgvVariables, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DgvAreas, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Tlp1.ResumeLayout(False)
        Me.Tlp1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
