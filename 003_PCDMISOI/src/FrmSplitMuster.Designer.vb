<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmSplitMuster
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmSplitMuster))
        Me.DgvVariablen = New System.Windows.Forms.DataGridView()
        Me.TbVariablenCount = New PCDMIS_OI.CustControl.CustomTextBox()
        Me.LblVariablenCount = New System.Windows.Forms.Label()
        Me.TbTrennzeichen = New PCDMIS_OI.CustControl.CustomTextBox()
        Me.LblTrennzeichen = New System.Windows.Forms.Label()
        Me.BtOk = New System.Windows.Forms.Button()
        Me.BtCancel = New System.Windows.Forms.Button()
        Me.RbByLength = New PCDMIS_OI.CustControl.CustRadioButton()
        Me.RbByChars = New PCDMIS_OI.CustControl.CustRadioButton()
        Me.Tlp1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Pan1 = New System.Windows.Forms.Panel()
        Me.Tlp2 = New System.Windows.Forms.TableLayoutPanel()
        Me.LbOriginalCode = New System.Windows.Forms.Label()
        Me.LbCalculatedCode = New System.Windows.Forms.Label()
        Me.CbOriginalCode = New PCDMIS_OI.CustControl.CustomTextBox()
        Me.TbCalculatedCode = New PCDMIS_OI.CustControl.CustomTextBox()
        CType(Me.DgvVariablen, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Tlp1.SuspendLayout()
        Me.Pan1.SuspendLayout()
        Me.Tlp2.SuspendLayout()
        Me.SuspendLayout()
        '
        'DgvVariablen
        '
        Me.DgvVariablen.AllowUserToAddRows = False
        Me.DgvVariablen.AllowUserToDeleteRows = False
        Me.DgvVariablen.AllowUserToResizeColumns = False
        Me.DgvVariablen.AllowUserToResizeRows = False
        Me.DgvVariablen.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.DgvVariablen.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.Tlp2.SetColumnSpan(Me.DgvVariablen, 4)
        Me.DgvVariablen.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DgvVariablen.Location = New System.Drawing.Point(3, 65)
        Me.DgvVariablen.Name = "DgvVariablen"
        Me.DgvVariablen.RowHeadersVisible = False
        Me.DgvVariablen.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.DgvVariablen.Size = New System.Drawing.Size(570, 295)
        Me.DgvVariablen.TabIndex = 6
        '
        'TbVariablenCount
        '
        Me.TbVariablenCount.BackColor = System.Drawing.Color.FromArgb(CType(CType(63, Byte), Integer), CType(CType(83, Byte), Integer), CType(CType(90, Byte), Integer))
        Me.TbVariablenCount.BorderColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(151, Byte), Integer), CType(CType(186, Byte), Integer))
        Me.TbVariablenCount.BorderDisabledColor = System.Drawing.Color.FromArgb(CType(CType(27, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.TbVariablenCount.BorderSize = 1
        Me.TbVariablenCount.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TbVariablenCount.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TbVariablenCount.ForeColor = System.Drawing.Color.White
        Me.TbVariablenCount.Hint = Nothing
        Me.TbVariablenCount.Location = New System.Drawing.Point(241, 18)
        Me.TbVariablenCount.Margin = New System.Windows.Forms.Padding(3, 18, 3, 3)
        Me.TbVariablenCount.Name = "TbVariablenCount"
        Me.TbVariablenCount.Size = New System.Drawing.Size(42, 25)
        Me.TbVariablenCount.TabIndex = 5
        Me.TbVariablenCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'LblVariablenCount
        '
        Me.LblVariablenCount.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LblVariablenCount.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblVariablenCount.Location = New System.Drawing.Point(112, 21)
        Me.LblVariablenCount.Margin = New System.Windows.Forms.Padding(3, 21, 3, 3)
        Me.LblVariablenCount.Name = "LblVariablenCount"
        Me.LblVariablenCount.Size = New System.Drawing.Size(123, 15)
        Me.LblVariablenCount.TabIndex = 4
        Me.LblVariablenCount.Text = "VariablenAnzahl"
        '
        'TbTrennzeichen
        '
        Me.TbTrennzeichen.BackColor = System.Drawing.Color.FromArgb(CType(CType(63, Byte), Integer), CType(CType(83, Byte), Integer), CType(CType(90, Byte), Integer))
        Me.TbTrennzeichen.BorderColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(151, Byte), Integer), CType(CType(186, Byte), Integer))
        Me.TbTrennzeichen.BorderDisabledColor = System.Drawing.Color.FromArgb(CType(CType(27, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.TbTrennzeichen.BorderSize = 1
        Me.TbTrennzeichen.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TbTrennzeichen.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TbTrennzeichen.ForeColor = System.Drawing.Color.White
        Me.TbTrennzeichen.Hint = Nothing
        Me.TbTrennzeichen.Location = New System.Drawing.Point(529, 18)
        Me.TbTrennzeichen.Margin = New System.Windows.Forms.Padding(3, 18, 3, 3)
        Me.TbTrennzeichen.Name = "TbTrennzeichen"
        Me.TbTrennzeichen.Size = New System.Drawing.Size(42, 25)
        Me.TbTrennzeichen.TabIndex = 3
        Me.TbTrennzeichen.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'LblTrennzeichen
        '
        Me.LblTrennzeichen.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LblTrennzeichen.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblTrennzeichen.Location = New System.Drawing.Point(423, 21)
        Me.LblTrennzeichen.Margin = New System.Windows.Forms.Padding(3, 21, 3, 3)
        Me.LblTrennzeichen.Name = "LblTrennzeichen"
        Me.LblTrennzeichen.Size = New System.Drawing.Size(100, 15)
        Me.LblTrennzeichen.TabIndex = 2
        Me.LblTrennzeichen.Text = "Trennzeichen"
        '
        'BtOk
        '
        Me.BtOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtOk.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(98, Byte), Integer), CType(CType(156, Byte), Integer), CType(CType(86, Byte), Integer))
        Me.BtOk.FlatAppearance.BorderSize = 2
        Me.BtOk.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtOk.Font = New System.Drawing.Font("Open Sans Semibold", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtOk.Location = New System.Drawing.Point(553, 395)
        Me.BtOk.Name = "BtOk"
        Me.BtOk.Size = New System.Drawing.Size(130, 29)
        Me.BtOk.TabIndex = 1
        Me.BtOk.Text = "Ok"
        Me.BtOk.UseVisualStyleBackColor = True
        '
        'BtCancel
        '
        Me.BtCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtCancel.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(237, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(74, Byte), Integer))
        Me.BtCancel.FlatAppearance.BorderSize = 2
        Me.BtCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtCancel.Font = New System.Drawing.Font("Open Sans Semibold", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtCancel.Location = New System.Drawing.Point(689, 395)
        Me.BtCancel.Name = "BtCancel"
        Me.BtCancel.Size = New System.Drawing.Size(130, 29)
        Me.BtCancel.TabIndex = 7
        Me.BtCancel.Text = "Abbrechen"
        Me.BtCancel.UseVisualStyleBackColor = True
        '
        'RbByLength
        '
        Me.RbByLength.AutoSize = True
        Me.RbByLength.CheckedColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(151, Byte), Integer), CType(CType(186, Byte), Integer))
        Me.RbByLength.DisabledBackColor = System.Drawing.Color.FromArgb(CType(CType(26, Byte), Integer), CType(CType(63, Byte), Integer), CType(CType(74, Byte), Integer))
        Me.RbByLength.DisabledCheckedBackColor = System.Drawing.Color.FromArgb(CType(CType(14, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(127, Byte), Integer))
        Me.RbByLength.DisabledForeColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(119, Byte), Integer), CType(CType(123, Byte), Integer))
        Me.RbByLength.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RbByLength.Location = New System.Drawing.Point(3, 31)
        Me.RbByLength.MinimumSize = New System.Drawing.Size(0, 21)
        Me.RbByLength.Name = "RbByLength"
        Me.RbByLength.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.RbByLength.Size = New System.Drawing.Size(110, 22)
        Me.RbByLength.TabIndex = 50
        Me.RbByLength.Text = "NachLaenge"
        Me.RbByLength.UnCheckedColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(81, Byte), Integer), CType(CType(95, Byte), Integer))
        Me.RbByLength.UseVisualStyleBackColor = True
        '
        'RbByChars
        '
        Me.RbByChars.AutoSize = True
        Me.RbByChars.Checked = True
        Me.RbByChars.CheckedColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(151, Byte), Integer), CType(CType(186, Byte), Integer))
        Me.RbByChars.DisabledBackColor = System.Drawing.Color.FromArgb(CType(CType(26, Byte), Integer), CType(CType(63, Byte), Integer), CType(CType(74, Byte), Integer))
        Me.RbByChars.DisabledCheckedBackColor = System.Drawing.Color.FromArgb(CType(CType(14, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(127, Byte), Integer))
        Me.RbByChars.DisabledForeColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(119, Byte), Integer), CType(CType(123, Byte), Integer))
        Me.RbByChars.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RbByChars.Location = New System.Drawing.Point(3, 3)
        Me.RbByChars.MinimumSize = New System.Drawing.Size(0, 21)
        Me.RbByChars.Name = "RbByChars"
        Me.RbByChars.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.RbByChars.Size = New System.Drawing.Size(147, 22)
        Me.RbByChars.TabIndex = 49
        Me.RbByChars.TabStop = True
        Me.RbByChars.Text = "NachTrennzeichen"
        Me.RbByChars.UnCheckedColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(81, Byte), Integer), CType(CType(95, Byte), Integer))
        Me.RbByChars.UseVisualStyleBackColor = True
        '
        'Tlp1
        '
        Me.Tlp1.ColumnCount = 2
        Me.Tlp1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 230.0!))
        Me.Tlp1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.Tlp1.Controls.Add(Me.Pan1, 0, 0)
        Me.Tlp1.Controls.Add(Me.Tlp2, 1, 0)
        Me.Tlp1.Controls.Add(Me.LbOriginalCode, 0, 2)
        Me.Tlp1.Controls.Add(Me.LbCalculatedCode, 0, 3)
        Me.Tlp1.Controls.Add(Me.CbOriginalCode, 1, 2)
        Me.Tlp1.Controls.Add(Me.TbCalculatedCode, 1, 3)
        Me.Tlp1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Tlp1.Location = New System.Drawing.Point(10, 10)
        Me.Tlp1.Name = "Tlp1"
        Me.Tlp1.RowCount = 4
        Me.Tlp1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 65.0!))
        Me.Tlp1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.Tlp1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 5.0!))
        Me.Tlp1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 5.0!))
        Me.Tlp1.Size = New System.Drawing.Size(812, 379)
        Me.Tlp1.TabIndex = 9
        '
        'Pan1
        '
        Me.Pan1.Controls.Add(Me.RbByLength)
        Me.Pan1.Controls.Add(Me.RbByChars)
        Me.Pan1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Pan1.Location = New System.Drawing.Point(3, 3)
        Me.Pan1.Name = "Pan1"
        Me.Pan1.Size = New System.Drawing.Size(224, 59)
        Me.Pan1.TabIndex = 11
        '
        'Tlp2
        '
        Me.Tlp2.ColumnCount = 4
        Me.Tlp2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.Tlp2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 50.0!))
        Me.Tlp2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.Tlp2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 50.0!))
        Me.Tlp2.Controls.Add(Me.TbTrennzeichen, 3, 0)
        Me.Tlp2.Controls.Add(Me.LblTrennzeichen, 2, 0)
        Me.Tlp2.Controls.Add(Me.DgvVariablen, 0, 1)
        Me.Tlp2.Controls.Add(Me.LblVariablenCount, 0, 0)
        Me.Tlp2.Controls.Add(Me.TbVariablenCount, 1, 0)
        Me.Tlp2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Tlp2.Location = New System.Drawing.Point(233, 3)
        Me.Tlp2.Name = "Tlp2"
        Me.Tlp2.RowCount = 2
        Me.Tlp1.SetRowSpan(Me.Tlp2, 2)
        Me.Tlp2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 62.0!))
        Me.Tlp2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.Tlp2.Size = New System.Drawing.Size(576, 363)
        Me.Tlp2.TabIndex = 10
        '
        'LbOriginalCode
        '
        Me.LbOriginalCode.AutoSize = True
        Me.LbOriginalCode.Location = New System.Drawing.Point(6, 381)
        Me.LbOriginalCode.Margin = New System.Windows.Forms.Padding(6, 12, 6, 6)
        Me.LbOriginalCode.Name = "LbOriginalCode"
        Me.LbOriginalCode.Size = New System.Drawing.Size(140, 1)
        Me.LbOriginalCode.TabIndex = 12
        Me.LbOriginalCode.Text = "Original barcode example"
        Me.LbOriginalCode.Visible = False
        '
        'LbCalculatedCode
        '
        Me.LbCalculatedCode.AutoSize = True
        Me.LbCalculatedCode.Location = New System.Drawing.Point(6, 386)
        Me.LbCalculatedCode.Margin = New System.Windows.Forms.Padding(6, 12, 6, 6)
        Me.LbCalculatedCode.Name = "LbCalculatedCode"
        Me.LbCalculatedCode.Size = New System.Drawing.Size(115, 1)
        Me.LbCalculatedCode.TabIndex = 12
        Me.LbCalculatedCode.Text = "Calculated start code"
        Me.LbCalculatedCode.Visible = False
        '
        'CbOriginalCode
        '
        Me.CbOriginalCode.BackColor = System.Drawing.Color.FromArgb(CType(CType(63, Byte), Integer), CType(CType(83, Byte), Integer), CType(CType(90, Byte), Integer))
        Me.CbOriginalCode.BorderColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(151, Byte), Integer), CType(CType(186, Byte), Integer))
        Me.CbOriginalCode.BorderDisabledColor = System.Drawing.Color.FromArgb(CType(CType(27, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.CbOriginalCode.BorderSize = 1
        Me.CbOriginalCode.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.CbOriginalCode.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CbOriginalCode.ForeColor = System.Drawing.Color.White
        Me.CbOriginalCode.Hint = Nothing
        Me.CbOriginalCode.Location = New System.Drawing.Point(236, 375)
        Me.CbOriginalCode.Margin = New System.Windows.Forms.Padding(6)
        Me.CbOriginalCode.Name = "CbOriginalCode"
        Me.CbOriginalCode.Size = New System.Drawing.Size(570, 22)
        Me.CbOriginalCode.TabIndex = 13
        Me.CbOriginalCode.Visible = False
        '
        'TbCalculatedCode
        '
        Me.TbCalculatedCode.BackColor = System.Drawing.Color.FromArgb(CType(CType(27, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.TbCalculatedCode.BorderColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(151, Byte), Integer), CType(CType(186, Byte), Integer))
        Me.TbCalculatedCode.BorderDisabledColor = System.Drawing.Color.FromArgb(CType(CType(27, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.TbCalculatedCode.BorderSize = 1
        Me.TbCalculatedCode.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TbCalculatedCode.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TbCalculatedCode.ForeColor = System.Drawing.Color.White
        Me.TbCalculatedCode.Hint = Nothing
        Me.TbCalculatedCode.Location = New System.Drawing.Point(236, 380)
        Me.TbCalculatedCode.Margin = New System.Windows.Forms.Padding(6)
        Me.TbCalculatedCode.Name = "TbCalculatedCode"
        Me.TbCalculatedCode.ReadOnly = True
        Me.TbCalculatedCode.Size = New System.Drawing.Size(570, 22)
        Me.TbCalculatedCode.TabIndex = 13
        Me.TbCalculatedCode.Visible = False
        '
        'FrmSplitMuster
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(46, Byte), Integer), CType(CType(53, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(825, 434)
        Me.Controls.Add(Me.Tlp1)
        Me.Controls.Add(Me.BtCancel)
        Me.Controls.Add(Me.BtOk)
        Me.Font = New System.Drawing.Font("Open Sans", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.White
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(600, 250)
        Me.Name = "FrmSplitMuster"
        Me.Padding = New System.Windows.Forms.Padding(10, 10, 3, 45)
        Me.Text = "frmSplitMuster"
        Me.TopMost = True
        CType(Me.DgvVariablen, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Tlp1.ResumeLayout(False)
        Me.Tlp1.PerformLayout()
        Me.Pan1.ResumeLayout(False)
        Me.Pan1.PerformLayout()
        Me.Tlp2.ResumeLayout(False)
        Me.Tlp2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LblTrennzeichen As Label
    Friend WithEvents LblVariablenCount As Label
    Friend WithEvents DgvVariablen As DataGridView
    Friend WithEvents BtOk As Button
    Friend WithEvents BtCancel As Button
    Friend WithEvents RbByLength As CustControl.CustRadioButton
    Friend WithEvents RbByChars As CustControl.CustRadioButton
    Friend WithEvents Tlp1 As TableLayoutPanel
    Friend WithEvents Tlp2 As TableLayoutPanel
    Friend WithEvents Pan1 As Panel
    Friend WithEvents LbOriginalCode As Label
    Friend WithEvents LbCalculatedCode As Label
    Friend WithEvents TbTrennzeichen As CustControl.CustomTextBox
    Friend WithEvents TbVariablenCount As CustControl.CustomTextBox
    Friend WithEvents CbOriginalCode As CustControl.CustomTextBox
    Friend WithEvents TbCalculatedCode As CustControl.CustomTextBox
End Class
