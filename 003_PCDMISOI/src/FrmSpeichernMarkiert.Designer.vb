<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmSpeichernMarkiert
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
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.grp_AuswachSpeichern = New System.Windows.Forms.GroupBox()
        Me.lbl_BildPfad = New System.Windows.Forms.Label()
        Me.but_BildZuweisen = New System.Windows.Forms.Button()
        Me.MessauftragSpeichern = New System.Windows.Forms.SaveFileDialog()
        Me.BildAuswahl = New System.Windows.Forms.OpenFileDialog()
        Me.RbSelectedOnly = New PCDMIS_OI.CustControl.CustRadioButton()
        Me.RbAll = New PCDMIS_OI.CustControl.CustRadioButton()
        Me.grp_AuswachSpeichern.SuspendLayout()
        Me.SuspendLayout()
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OK_Button.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OK_Button.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(98, Byte), Integer), CType(CType(156, Byte), Integer), CType(CType(86, Byte), Integer))
        Me.OK_Button.FlatAppearance.BorderSize = 2
        Me.OK_Button.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.OK_Button.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OK_Button.Location = New System.Drawing.Point(362, 194)
        Me.OK_Button.Margin = New System.Windows.Forms.Padding(6)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(105, 32)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(237, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(74, Byte), Integer))
        Me.Cancel_Button.FlatAppearance.BorderSize = 2
        Me.Cancel_Button.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Cancel_Button.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cancel_Button.Location = New System.Drawing.Point(479, 194)
        Me.Cancel_Button.Margin = New System.Windows.Forms.Padding(6, 6, 10, 6)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(103, 32)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Abbrechen"
        '
        'grp_AuswachSpeichern
        '
        Me.grp_AuswachSpeichern.Controls.Add(Me.RbSelectedOnly)
        Me.grp_AuswachSpeichern.Controls.Add(Me.RbAll)
        Me.grp_AuswachSpeichern.Controls.Add(Me.lbl_BildPfad)
        Me.grp_AuswachSpeichern.Controls.Add(Me.but_BildZuweisen)
        Me.grp_AuswachSpeichern.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grp_AuswachSpeichern.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.grp_AuswachSpeichern.Font = New System.Drawing.Font("Open Sans", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grp_AuswachSpeichern.ForeColor = System.Drawing.Color.White
        Me.grp_AuswachSpeichern.Location = New System.Drawing.Point(10, 10)
        Me.grp_AuswachSpeichern.Margin = New System.Windows.Forms.Padding(4)
        Me.grp_AuswachSpeichern.Name = "grp_AuswachSpeichern"
        Me.grp_AuswachSpeichern.Padding = New System.Windows.Forms.Padding(4)
        Me.grp_AuswachSpeichern.Size = New System.Drawing.Size(572, 168)
        Me.grp_AuswachSpeichern.TabIndex = 1
        Me.grp_AuswachSpeichern.TabStop = False
        Me.grp_AuswachSpeichern.Text = "Auswahl speichern"
        '
        'lbl_BildPfad
        '
        Me.lbl_BildPfad.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_BildPfad.Location = New System.Drawing.Point(10, 96)
        Me.lbl_BildPfad.Margin = New System.Windows.Forms.Padding(3, 12, 3, 3)
        Me.lbl_BildPfad.Name = "lbl_BildPfad"
        Me.lbl_BildPfad.Size = New System.Drawing.Size(555, 65)
        Me.lbl_BildPfad.TabIndex = 3
        '
        'but_BildZuweisen
        '
        Me.but_BildZuweisen.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.but_BildZuweisen.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(98, Byte), Integer), CType(CType(156, Byte), Integer), CType(CType(86, Byte), Integer))
        Me.but_BildZuweisen.FlatAppearance.BorderSize = 2
        Me.but_BildZuweisen.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.but_BildZuweisen.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.but_BildZuweisen.Location = New System.Drawing.Point(352, 29)
        Me.but_BildZuweisen.Name = "but_BildZuweisen"
        Me.but_BildZuweisen.Size = New System.Drawing.Size(213, 52)
        Me.but_BildZuweisen.TabIndex = 2
        Me.but_BildZuweisen.Text = "Bildauswahl"
        Me.but_BildZuweisen.UseVisualStyleBackColor = True
        '
        'BildAuswahl
        '
        Me.BildAuswahl.FileName = "OpenFileDialog"
        Me.BildAuswahl.Multiselect = True
        '
        'RbSelectedOnly
        '
        Me.RbSelectedOnly.AutoSize = True
        Me.RbSelectedOnly.CheckedColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(151, Byte), Integer), CType(CType(186, Byte), Integer))
        Me.RbSelectedOnly.DisabledBackColor = System.Drawing.Color.FromArgb(CType(CType(26, Byte), Integer), CType(CType(63, Byte), Integer), CType(CType(74, Byte), Integer))
        Me.RbSelectedOnly.DisabledForeColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(119, Byte), Integer), CType(CType(123, Byte), Integer))
        Me.RbSelectedOnly.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RbSelectedOnly.Location = New System.Drawing.Point(10, 59)
        Me.RbSelectedOnly.Margin = New System.Windows.Forms.Padding(6)
        Me.RbSelectedOnly.MinimumSize = New System.Drawing.Size(0, 21)
        Me.RbSelectedOnly.Name = "RbSelectedOnly"
        Me.RbSelectedOnly.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.RbSelectedOnly.Size = New System.Drawing.Size(120, 22)
        Me.RbSelectedOnly.TabIndex = 4
        Me.RbSelectedOnly.Text = "Nur markierte"
        Me.RbSelectedOnly.UnCheckedColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(81, Byte), Integer), CType(CType(95, Byte), Integer))
        Me.RbSelectedOnly.UseVisualStyleBackColor = True
        '
        'RbAll
        '
        Me.RbAll.AutoSize = True
        Me.RbAll.Checked = True
        Me.RbAll.CheckedColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(151, Byte), Integer), CType(CType(186, Byte), Integer))
        Me.RbAll.DisabledBackColor = System.Drawing.Color.FromArgb(CType(CType(26, Byte), Integer), CType(CType(63, Byte), Integer), CType(CType(74, Byte), Integer))
        Me.RbAll.DisabledForeColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(119, Byte), Integer), CType(CType(123, Byte), Integer))
        Me.RbAll.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RbAll.Location = New System.Drawing.Point(10, 29)
        Me.RbAll.Margin = New System.Windows.Forms.Padding(6)
        Me.RbAll.MinimumSize = New System.Drawing.Size(0, 21)
        Me.RbAll.Name = "RbAll"
        Me.RbAll.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.RbAll.Size = New System.Drawing.Size(57, 22)
        Me.RbAll.TabIndex = 4
        Me.RbAll.TabStop = True
        Me.RbAll.Text = "Alle"
        Me.RbAll.UnCheckedColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(81, Byte), Integer), CType(CType(95, Byte), Integer))
        Me.RbAll.UseVisualStyleBackColor = True
        '
        'FrmSpeichernMarkiert
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 18.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(46, Byte), Integer), CType(CType(53, Byte), Integer))
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(592, 238)
        Me.Controls.Add(Me.Cancel_Button)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.grp_AuswachSpeichern)
        Me.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.White
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmSpeichernMarkiert"
        Me.Padding = New System.Windows.Forms.Padding(10, 10, 10, 60)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Liste speichern"
        Me.TopMost = True
        Me.grp_AuswachSpeichern.ResumeLayout(False)
        Me.grp_AuswachSpeichern.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents grp_AuswachSpeichern As System.Windows.Forms.GroupBox
    Friend WithEvents MessauftragSpeichern As System.Windows.Forms.SaveFileDialog
    Friend WithEvents BildAuswahl As System.Windows.Forms.OpenFileDialog
    Friend WithEvents but_BildZuweisen As System.Windows.Forms.Button
    Friend WithEvents lbl_BildPfad As System.Windows.Forms.Label
    Friend WithEvents RbSelectedOnly As CustControl.CustRadioButton
    Friend WithEvents RbAll As CustControl.CustRadioButton
End Class
