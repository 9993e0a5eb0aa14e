<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmBeimPPAbbruch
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
        Me.FlpButtons = New System.Windows.Forms.FlowLayoutPanel()
        Me.BtRestart = New System.Windows.Forms.Button()
        Me.BtNext = New System.Windows.Forms.Button()
        Me.BtAbort = New System.Windows.Forms.Button()
        Me.FlpButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'FlpButtons
        '
        Me.FlpButtons.AutoSize = True
        Me.FlpButtons.Controls.Add(Me.BtRestart)
        Me.FlpButtons.Controls.Add(Me.BtNext)
        Me.FlpButtons.Controls.Add(Me.BtAbort)
        Me.FlpButtons.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FlpButtons.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        Me.FlpButtons.Location = New System.Drawing.Point(10, 10)
        Me.FlpButtons.Name = "FlpButtons"
        Me.FlpButtons.Size = New System.Drawing.Size(300, 138)
        Me.FlpButtons.TabIndex = 0
        Me.FlpButtons.WrapContents = False
        '
        'BtRestart
        '
        Me.BtRestart.BackColor = System.Drawing.Color.FromArgb(CType(CType(44, Byte), Integer), CType(CType(109, Byte), Integer), CType(CType(124, Byte), Integer))
        Me.BtRestart.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(151, Byte), Integer), CType(CType(186, Byte), Integer))
        Me.BtRestart.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtRestart.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtRestart.ForeColor = System.Drawing.Color.White
        Me.BtRestart.Location = New System.Drawing.Point(3, 3)
        Me.BtRestart.Name = "BtRestart"
        Me.BtRestart.Size = New System.Drawing.Size(294, 40)
        Me.BtRestart.TabIndex = 0
        Me.BtRestart.Text = "Restart"
        Me.BtRestart.UseVisualStyleBackColor = False
        '
        'BtNext
        '
        Me.BtNext.BackColor = System.Drawing.Color.FromArgb(CType(CType(44, Byte), Integer), CType(CType(109, Byte), Integer), CType(CType(124, Byte), Integer))
        Me.BtNext.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(151, Byte), Integer), CType(CType(186, Byte), Integer))
        Me.BtNext.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtNext.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtNext.ForeColor = System.Drawing.Color.White
        Me.BtNext.Location = New System.Drawing.Point(3, 49)
        Me.BtNext.Name = "BtNext"
        Me.BtNext.Size = New System.Drawing.Size(294, 40)
        Me.BtNext.TabIndex = 1
        Me.BtNext.Text = "Next routine"
        Me.BtNext.UseVisualStyleBackColor = False
        '
        'BtAbort
        '
        Me.BtAbort.BackColor = System.Drawing.Color.FromArgb(CType(CType(44, Byte), Integer), CType(CType(109, Byte), Integer), CType(CType(124, Byte), Integer))
        Me.BtAbort.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(151, Byte), Integer), CType(CType(186, Byte), Integer))
        Me.BtAbort.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtAbort.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtAbort.ForeColor = System.Drawing.Color.White
        Me.BtAbort.Location = New System.Drawing.Point(3, 95)
        Me.BtAbort.Name = "BtAbort"
        Me.BtAbort.Size = New System.Drawing.Size(294, 40)
        Me.BtAbort.TabIndex = 2
        Me.BtAbort.Text = "Abort"
        Me.BtAbort.UseVisualStyleBackColor = False
        '
        'FrmBeimPPAbbruch
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(81, Byte), Integer), CType(CType(92, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(320, 158)
        Me.ControlBox = False
        Me.Controls.Add(Me.FlpButtons)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmBeimPPAbbruch"
        Me.Padding = New System.Windows.Forms.Padding(10)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "PCDMIS-OI"
        Me.TopMost = True
        Me.FlpButtons.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents FlpButtons As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents BtRestart As System.Windows.Forms.Button
    Friend WithEvents BtNext As System.Windows.Forms.Button
    Friend WithEvents BtAbort As System.Windows.Forms.Button
End Class
