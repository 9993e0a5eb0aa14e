<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmChangePath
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmChangePath))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.LbOldPath = New System.Windows.Forms.Label()
        Me.LbNewPath = New System.Windows.Forms.Label()
        Me.TbOldPath = New PCDMIS_OI.CustControl.CustomTextBox()
        Me.TbNewPath = New PCDMIS_OI.CustControl.CustomTextBox()
        Me.BtOldPath = New System.Windows.Forms.Button()
        Me.BtNewPath = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.BtOk = New System.Windows.Forms.Button()
        Me.BtCancel = New System.Windows.Forms.Button()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 3
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 30.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 70.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 43.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.LbOldPath, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.LbNewPath, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.TbOldPath, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.TbNewPath, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.BtOldPath, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.BtNewPath, 2, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel1, 0, 2)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(9, 30)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 3
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(653, 302)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'LbOldPath
        '
        Me.LbOldPath.AutoSize = True
        Me.LbOldPath.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LbOldPath.Location = New System.Drawing.Point(7, 7)
        Me.LbOldPath.Margin = New System.Windows.Forms.Padding(7, 7, 7, 3)
        Me.LbOldPath.Name = "LbOldPath"
        Me.LbOldPath.Size = New System.Drawing.Size(56, 16)
        Me.LbOldPath.TabIndex = 1
        Me.LbOldPath.Text = "Old path"
        '
        'LbNewPath
        '
        Me.LbNewPath.AutoSize = True
        Me.LbNewPath.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LbNewPath.Location = New System.Drawing.Point(7, 37)
        Me.LbNewPath.Margin = New System.Windows.Forms.Padding(7, 7, 7, 3)
        Me.LbNewPath.Name = "LbNewPath"
        Me.LbNewPath.Size = New System.Drawing.Size(61, 16)
        Me.LbNewPath.TabIndex = 1
        Me.LbNewPath.Text = "New path"
        '
        'TbOldPath
        '
        Me.TbOldPath.BackColor = System.Drawing.Color.FromArgb(CType(CType(27, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.TbOldPath.BorderColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(151, Byte), Integer), CType(CType(186, Byte), Integer))
        Me.TbOldPath.BorderDisabledColor = System.Drawing.Color.FromArgb(CType(CType(27, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.TbOldPath.BorderSize = 1
        Me.TbOldPath.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TbOldPath.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TbOldPath.ForeColor = System.Drawing.Color.White
        Me.TbOldPath.Hint = Nothing
        Me.TbOldPath.Location = New System.Drawing.Point(186, 3)
        Me.TbOldPath.Name = "TbOldPath"
        Me.TbOldPath.Size = New System.Drawing.Size(421, 25)
        Me.TbOldPath.TabIndex = 2
        '
        'TbNewPath
        '
        Me.TbNewPath.BackColor = System.Drawing.Color.FromArgb(CType(CType(27, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.TbNewPath.BorderColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(151, Byte), Integer), CType(CType(186, Byte), Integer))
        Me.TbNewPath.BorderDisabledColor = System.Drawing.Color.FromArgb(CType(CType(27, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.TbNewPath.BorderSize = 1
        Me.TbNewPath.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TbNewPath.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TbNewPath.ForeColor = System.Drawing.Color.White
        Me.TbNewPath.Hint = Nothing
        Me.TbNewPath.Location = New System.Drawing.Point(186, 33)
        Me.TbNewPath.Name = "TbNewPath"
        Me.TbNewPath.Size = New System.Drawing.Size(421, 25)
        Me.TbNewPath.TabIndex = 2
        '
        'BtOldPath
        '
        Me.BtOldPath.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtOldPath.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(151, Byte), Integer), CType(CType(186, Byte), Integer))
        Me.BtOldPath.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtOldPath.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.BtOldPath.Location = New System.Drawing.Point(623, 3)
        Me.BtOldPath.Name = "BtOldPath"
        Me.BtOldPath.Size = New System.Drawing.Size(27, 24)
        Me.BtOldPath.TabIndex = 7
        Me.BtOldPath.TabStop = False
        Me.BtOldPath.Text = "..."
        Me.BtOldPath.UseVisualStyleBackColor = True
        '
        'BtNewPath
        '
        Me.BtNewPath.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtNewPath.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(151, Byte), Integer), CType(CType(186, Byte), Integer))
        Me.BtNewPath.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtNewPath.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.BtNewPath.Location = New System.Drawing.Point(623, 33)
        Me.BtNewPath.Name = "BtNewPath"
        Me.BtNewPath.Size = New System.Drawing.Size(27, 24)
        Me.BtNewPath.TabIndex = 7
        Me.BtNewPath.TabStop = False
        Me.BtNewPath.Text = "..."
        Me.BtNewPath.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.Panel1, 3)
        Me.Panel1.Controls.Add(Me.BtOk)
        Me.Panel1.Controls.Add(Me.BtCancel)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(3, 63)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(647, 236)
        Me.Panel1.TabIndex = 10
        '
        'BtOk
        '
        Me.BtOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtOk.AutoSize = True
        Me.BtOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.BtOk.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(151, Byte), Integer), CType(CType(186, Byte), Integer))
        Me.BtOk.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtOk.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtOk.ForeColor = System.Drawing.Color.White
        Me.BtOk.Location = New System.Drawing.Point(435, 202)
        Me.BtOk.Margin = New System.Windows.Forms.Padding(4)
        Me.BtOk.Name = "BtOk"
        Me.BtOk.Size = New System.Drawing.Size(100, 30)
        Me.BtOk.TabIndex = 9
        Me.BtOk.Text = "Ok"
        Me.BtOk.UseVisualStyleBackColor = True
        '
        'BtCancel
        '
        Me.BtCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtCancel.AutoSize = True
        Me.BtCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BtCancel.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(151, Byte), Integer), CType(CType(186, Byte), Integer))
        Me.BtCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtCancel.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtCancel.ForeColor = System.Drawing.Color.White
        Me.BtCancel.Location = New System.Drawing.Point(543, 202)
        Me.BtCancel.Margin = New System.Windows.Forms.Padding(4)
        Me.BtCancel.Name = "BtCancel"
        Me.BtCancel.Size = New System.Drawing.Size(100, 30)
        Me.BtCancel.TabIndex = 9
        Me.BtCancel.Text = "Cancel"
        Me.BtCancel.UseVisualStyleBackColor = True
        '
        'FrmChangePath
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 18.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(46, Byte), Integer), CType(CType(53, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(671, 341)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.White
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "FrmChangePath"
        Me.Padding = New System.Windows.Forms.Padding(9, 30, 9, 9)
        Me.Text = "Change routine path"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents LbOldPath As Label
    Friend WithEvents LbNewPath As Label
    Friend WithEvents TbOldPath As CustControl.CustomTextBox
    Friend WithEvents TbNewPath As CustControl.CustomTextBox
    Friend WithEvents BtOldPath As Button
    Friend WithEvents BtNewPath As Button
    Friend WithEvents BtOk As Button
    Friend WithEvents BtCancel As Button
    Friend WithEvents Panel1 As Panel
End Class
