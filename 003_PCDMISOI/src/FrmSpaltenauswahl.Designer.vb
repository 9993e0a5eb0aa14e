<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FrmSpaltenauswahl
   Inherits Form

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
   Private components As System.ComponentModel.IContainer

   'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
   'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
   'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
   <System.Diagnostics.DebuggerStepThrough()>
   Private Sub InitializeComponent()

      Me.CbPlaces = New PCDMIS_OI.CustControl.CustomComboBox()
      Me.BtOk = New System.Windows.Forms.Button()
      Me.SuspendLayout()
      '
      'CbPlaces
      '
      Me.CbPlaces.ArrowColor = System.Drawing.Color.White
      Me.CbPlaces.BackColor = System.Drawing.Color.FromArgb(CType(CType(63, Byte), Integer), CType(CType(83, Byte), Integer), CType(CType(90, Byte), Integer))
      Me.CbPlaces.BorderColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(151, Byte), Integer), CType(CType(186, Byte), Integer))
      Me.CbPlaces.BorderFocusColor = System.Drawing.Color.FromArgb(CType(CType(27, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(68, Byte), Integer))
      Me.CbPlaces.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
      Me.CbPlaces.EnableMouseScroll = True
      Me.CbPlaces.FlatStyle = System.Windows.Forms.FlatStyle.Flat
      Me.CbPlaces.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.CbPlaces.ForeColor = System.Drawing.Color.White
      Me.CbPlaces.FormattingEnabled = True
      Me.CbPlaces.Location = New System.Drawing.Point(13, 13)
      Me.CbPlaces.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
      Me.CbPlaces.Name = "CbPlaces"
      Me.CbPlaces.Size = New System.Drawing.Size(187, 26)
      Me.CbPlaces.TabIndex = 0
      '
      'BtOk
      '
      Me.BtOk.DialogResult = System.Windows.Forms.DialogResult.OK
      Me.BtOk.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(98, Byte), Integer), CType(CType(156, Byte), Integer), CType(CType(86, Byte), Integer))
      Me.BtOk.FlatStyle = System.Windows.Forms.FlatStyle.Flat
      Me.BtOk.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.BtOk.ForeColor = System.Drawing.Color.White
      Me.BtOk.Location = New System.Drawing.Point(208, 13)
      Me.BtOk.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
      Me.BtOk.Name = "BtOk"
      Me.BtOk.Size = New System.Drawing.Size(40, 26)
      Me.BtOk.TabIndex = 1
      Me.BtOk.Text = ">>"
      Me.BtOk.UseVisualStyleBackColor = True
      '
      'FrmSpaltenauswahl
      '
      Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 18.0!)
      Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
      Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(46, Byte), Integer), CType(CType(53, Byte), Integer))
      Me.ClientSize = New System.Drawing.Size(260, 51)
      Me.Controls.Add(Me.BtOk)
      Me.Controls.Add(Me.CbPlaces)
      Me.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.ForeColor = System.Drawing.Color.White
      Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
      Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
      Me.Name = "FrmSpaltenauswahl"
      Me.Text = "frm_Spaltenauswahl"
      Me.TopMost = True
      Me.ResumeLayout(False)

   End Sub

   Friend WithEvents BtOk As Button
   Friend WithEvents CbPlaces As CustControl.CustomComboBox
End Class
