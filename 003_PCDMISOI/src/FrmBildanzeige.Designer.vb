<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmBildanzeige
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmBildanzeige))
        Me.pic_Anzeige = New System.Windows.Forms.PictureBox()
        Me.but_Weiter = New System.Windows.Forms.Button()
        Me.but_Abbrechen = New System.Windows.Forms.Button()
        Me.TimerFormSchliessenUndMessungStarten = New System.Windows.Forms.Timer(Me.components)
        Me.butZurVorrichtungsansichtGehen = New System.Windows.Forms.Button()
        CType(Me.pic_Anzeige, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pic_Anzeige
        '
        Me.pic_Anzeige.BackColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(46, Byte), Integer), CType(CType(53, Byte), Integer))
        Me.pic_Anzeige.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pic_Anzeige.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pic_Anzeige.Location = New System.Drawing.Point(50, 50)
        Me.pic_Anzeige.Name = "pic_Anzeige"
        Me.pic_Anzeige.Size = New System.Drawing.Size(602, 321)
        Me.pic_Anzeige.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pic_Anzeige.TabIndex = 0
        Me.pic_Anzeige.TabStop = False
        '
        'but_Weiter
        '
        Me.but_Weiter.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.but_Weiter.AutoSize = True
        Me.but_Weiter.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.but_Weiter.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.but_Weiter.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.but_Weiter.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.but_Weiter.FlatAppearance.BorderSize = 2
        Me.but_Weiter.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.but_Weiter.Font = New System.Drawing.Font("Open Sans", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.but_Weiter.Location = New System.Drawing.Point(611, 398)
        Me.but_Weiter.Margin = New System.Windows.Forms.Padding(6)
        Me.but_Weiter.Name = "but_Weiter"
        Me.but_Weiter.Size = New System.Drawing.Size(41, 34)
        Me.but_Weiter.TabIndex = 1
        Me.but_Weiter.Text = ">>"
        Me.but_Weiter.UseVisualStyleBackColor = False
        Me.but_Weiter.Visible = False
        '
        'but_Abbrechen
        '
        Me.but_Abbrechen.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.but_Abbrechen.AutoSize = True
        Me.but_Abbrechen.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.but_Abbrechen.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.but_Abbrechen.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.but_Abbrechen.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.but_Abbrechen.FlatAppearance.BorderSize = 2
        Me.but_Abbrechen.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.but_Abbrechen.Font = New System.Drawing.Font("Open Sans", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.but_Abbrechen.Location = New System.Drawing.Point(306, 398)
        Me.but_Abbrechen.Margin = New System.Windows.Forms.Padding(6)
        Me.but_Abbrechen.Name = "but_Abbrechen"
        Me.but_Abbrechen.Size = New System.Drawing.Size(104, 34)
        Me.but_Abbrechen.TabIndex = 2
        Me.but_Abbrechen.Text = "Abbrechen"
        Me.but_Abbrechen.UseVisualStyleBackColor = False
        Me.but_Abbrechen.Visible = False
        '
        'TimerFormSchliessenUndMessungStarten
        '
        '
        'butZurVorrichtungsansichtGehen
        '
        Me.butZurVorrichtungsansichtGehen.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butZurVorrichtungsansichtGehen.AutoSize = True
        Me.butZurVorrichtungsansichtGehen.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.butZurVorrichtungsansichtGehen.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.butZurVorrichtungsansichtGehen.DialogResult = System.Windows.Forms.DialogResult.Retry
        Me.butZurVorrichtungsansichtGehen.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.butZurVorrichtungsansichtGehen.FlatAppearance.BorderSize = 2
        Me.butZurVorrichtungsansichtGehen.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.butZurVorrichtungsansichtGehen.Font = New System.Drawing.Font("Open Sans", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butZurVorrichtungsansichtGehen.Location = New System.Drawing.Point(422, 398)
        Me.butZurVorrichtungsansichtGehen.Margin = New System.Windows.Forms.Padding(6)
        Me.butZurVorrichtungsansichtGehen.Name = "butZurVorrichtungsansichtGehen"
        Me.butZurVorrichtungsansichtGehen.Size = New System.Drawing.Size(177, 34)
        Me.butZurVorrichtungsansichtGehen.TabIndex = 3
        Me.butZurVorrichtungsansichtGehen.Text = "Vorrichtungsansicht"
        Me.butZurVorrichtungsansichtGehen.UseVisualStyleBackColor = False
        Me.butZurVorrichtungsansichtGehen.Visible = False
        '
        'FrmBildanzeige
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(46, Byte), Integer), CType(CType(53, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(702, 451)
        Me.Controls.Add(Me.butZurVorrichtungsansichtGehen)
        Me.Controls.Add(Me.but_Abbrechen)
        Me.Controls.Add(Me.but_Weiter)
        Me.Controls.Add(Me.pic_Anzeige)
        Me.Font = New System.Drawing.Font("Open Sans", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(700, 400)
        Me.Name = "FrmBildanzeige"
        Me.Padding = New System.Windows.Forms.Padding(50, 50, 50, 80)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Bildanzeige"
        Me.TopMost = True
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.pic_Anzeige, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents pic_Anzeige As System.Windows.Forms.PictureBox
    Friend WithEvents but_Weiter As System.Windows.Forms.Button
    Friend WithEvents but_Abbrechen As System.Windows.Forms.Button
    Friend WithEvents TimerFormSchliessenUndMessungStarten As Timer
    Friend WithEvents butZurVorrichtungsansichtGehen As Button
End Class
