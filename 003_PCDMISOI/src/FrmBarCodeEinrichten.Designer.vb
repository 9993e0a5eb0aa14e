<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmBarCodeEinrichten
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
        Me.BtOk = New System.Windows.Forms.Button()
        Me.TlpStartCode = New System.Windows.Forms.TableLayoutPanel()
        Me.TbStartCodeInput = New PCDMIS_OI.CustControl.CustomTextBox()
        Me.TogStartCode = New PCDMIS_OI.CustControl.CustomToggleButton()
        Me.PanTbStartCode = New PCDMIS_OI.CustControl.CustomPanel()
        Me.LbStartCode = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.TlpStartCode.SuspendLayout()
        Me.PanTbStartCode.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'BtOk
        '
        Me.BtOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.BtOk.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(151, Byte), Integer), CType(CType(186, Byte), Integer))
        Me.BtOk.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtOk.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtOk.Location = New System.Drawing.Point(286, 46)
        Me.BtOk.Margin = New System.Windows.Forms.Padding(3, 6, 3, 3)
        Me.BtOk.Name = "BtOk"
        Me.BtOk.Size = New System.Drawing.Size(41, 27)
        Me.BtOk.TabIndex = 3
        Me.BtOk.Text = ">>"
        Me.BtOk.UseVisualStyleBackColor = True
        '
        'TlpStartCode
        '
        Me.TlpStartCode.ColumnCount = 2
        Me.TlpStartCode.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TlpStartCode.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 50.0!))
        Me.TlpStartCode.Controls.Add(Me.TbStartCodeInput, 0, 0)
        Me.TlpStartCode.Controls.Add(Me.BtOk, 1, 1)
        Me.TlpStartCode.Controls.Add(Me.TogStartCode, 1, 0)
        Me.TlpStartCode.Controls.Add(Me.PanTbStartCode, 0, 1)
        Me.TlpStartCode.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TlpStartCode.Location = New System.Drawing.Point(0, 0)
        Me.TlpStartCode.Name = "TlpStartCode"
        Me.TlpStartCode.RowCount = 2
        Me.TlpStartCode.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.TlpStartCode.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.TlpStartCode.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TlpStartCode.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TlpStartCode.Size = New System.Drawing.Size(330, 79)
        Me.TlpStartCode.TabIndex = 0
        '
        'TbStartCodeInput
        '
        Me.TbStartCodeInput.BackColor = System.Drawing.Color.FromArgb(CType(CType(27, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.TbStartCodeInput.BorderColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(151, Byte), Integer), CType(CType(186, Byte), Integer))
        Me.TbStartCodeInput.BorderDisabledColor = System.Drawing.Color.FromArgb(CType(CType(27, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.TbStartCodeInput.BorderSize = 1
        Me.TbStartCodeInput.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TbStartCodeInput.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TbStartCodeInput.Font = New System.Drawing.Font("Open Sans", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TbStartCodeInput.ForeColor = System.Drawing.Color.White
        Me.TbStartCodeInput.Hint = Nothing
        Me.TbStartCodeInput.Location = New System.Drawing.Point(3, 3)
        Me.TbStartCodeInput.Multiline = True
        Me.TbStartCodeInput.Name = "TbStartCodeInput"
        Me.TbStartCodeInput.Size = New System.Drawing.Size(274, 34)
        Me.TbStartCodeInput.TabIndex = 0
        '
        'TogStartCode
        '
        Me.TogStartCode.AutoSize = True
        Me.TogStartCode.Location = New System.Drawing.Point(289, 11)
        Me.TogStartCode.Margin = New System.Windows.Forms.Padding(9, 11, 9, 9)
        Me.TogStartCode.MinimumSize = New System.Drawing.Size(36, 18)
        Me.TogStartCode.Name = "TogStartCode"
        Me.TogStartCode.OffBackColor = System.Drawing.Color.FromArgb(CType(CType(44, Byte), Integer), CType(CType(109, Byte), Integer), CType(CType(124, Byte), Integer))
        Me.TogStartCode.OffToggleColor = System.Drawing.Color.White
        Me.TogStartCode.OnBackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(151, Byte), Integer), CType(CType(186, Byte), Integer))
        Me.TogStartCode.OnToggleColor = System.Drawing.Color.White
        Me.TogStartCode.Size = New System.Drawing.Size(36, 18)
        Me.TogStartCode.TabIndex = 1
        Me.TogStartCode.TabStop = False
        Me.TogStartCode.Text = ""
        Me.TogStartCode.UseVisualStyleBackColor = True
        '
        'PanTbStartCode
        '
        Me.PanTbStartCode.BorderColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(151, Byte), Integer), CType(CType(186, Byte), Integer))
        Me.PanTbStartCode.BorderSize = 1
        Me.PanTbStartCode.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanTbStartCode.Controls.Add(Me.LbStartCode)
        Me.PanTbStartCode.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanTbStartCode.Location = New System.Drawing.Point(2, 42)
        Me.PanTbStartCode.Margin = New System.Windows.Forms.Padding(2)
        Me.PanTbStartCode.Name = "PanTbStartCode"
        Me.PanTbStartCode.Size = New System.Drawing.Size(276, 36)
        Me.PanTbStartCode.TabIndex = 2
        '
        'LbStartCode
        '
        Me.LbStartCode.AutoSize = True
        Me.LbStartCode.Font = New System.Drawing.Font("Open Sans", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LbStartCode.Location = New System.Drawing.Point(2, 3)
        Me.LbStartCode.Margin = New System.Windows.Forms.Padding(2, 3, 3, 3)
        Me.LbStartCode.Name = "LbStartCode"
        Me.LbStartCode.Size = New System.Drawing.Size(27, 26)
        Me.LbStartCode.TabIndex = 0
        Me.LbStartCode.Text = "..."
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.TlpStartCode)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(1, 1)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(332, 81)
        Me.Panel1.TabIndex = 4
        '
        'FrmBarCodeEinrichten
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(46, Byte), Integer), CType(CType(53, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(334, 83)
        Me.Controls.Add(Me.Panel1)
        Me.Font = New System.Drawing.Font("Open Sans", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.White
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmBarCodeEinrichten"
        Me.Padding = New System.Windows.Forms.Padding(1)
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Startcode Einrichten"
        Me.TopMost = True
        Me.TlpStartCode.ResumeLayout(False)
        Me.TlpStartCode.PerformLayout()
        Me.PanTbStartCode.ResumeLayout(False)
        Me.PanTbStartCode.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BtOk As Button
    Friend WithEvents TlpStartCode As TableLayoutPanel
    Friend WithEvents Panel1 As Panel
    Friend WithEvents TogStartCode As CustControl.CustomToggleButton
    Friend WithEvents TbStartCodeInput As CustControl.CustomTextBox
    Friend WithEvents PanTbStartCode As CustControl.CustomPanel
    Friend WithEvents LbStartCode As Label
End Class
