<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmAnzeigeBildPalette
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
    'Das Bearbeiten ist mit dem Code-Editor nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.pic_Anzeige = New System.Windows.Forms.PictureBox()
        Me.BtnZurueck = New System.Windows.Forms.Button()
        Me.LblCurrentHdrText = New System.Windows.Forms.Label()
        Me.panz = New System.Windows.Forms.PictureBox()
        Me.Timer1Anzeigebildpalette = New System.Windows.Forms.Timer(Me.components)
        CType(Me.pic_Anzeige, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.panz, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pic_Anzeige
        '
        Me.pic_Anzeige.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pic_Anzeige.BackColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(46, Byte), Integer), CType(CType(53, Byte), Integer))
        Me.pic_Anzeige.Location = New System.Drawing.Point(12, 14)
        Me.pic_Anzeige.Name = "pic_Anzeige"
        Me.pic_Anzeige.Size = New System.Drawing.Size(903, 651)
        Me.pic_Anzeige.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pic_Anzeige.TabIndex = 2
        Me.pic_Anzeige.TabStop = False
        '
        'BtnZurueck
        '
        Me.BtnZurueck.Location = New System.Drawing.Point(12, 14)
        Me.BtnZurueck.Name = "BtnZurueck"
        Me.BtnZurueck.Size = New System.Drawing.Size(75, 30)
        Me.BtnZurueck.TabIndex = 0
        Me.BtnZurueck.Text = "<<"
        Me.BtnZurueck.UseVisualStyleBackColor = True
        Me.BtnZurueck.Visible = False
        '
        'LblCurrentHdrText
        '
        Me.LblCurrentHdrText.AutoSize = True
        Me.LblCurrentHdrText.Location = New System.Drawing.Point(100, 14)
        Me.LblCurrentHdrText.Name = "LblCurrentHdrText"
        Me.LblCurrentHdrText.Size = New System.Drawing.Size(0, 15)
        Me.LblCurrentHdrText.TabIndex = 3
        Me.LblCurrentHdrText.Visible = False
        '
        'panz
        '
        Me.panz.Location = New System.Drawing.Point(12, 14)
        Me.panz.Name = "panz"
        Me.panz.Size = New System.Drawing.Size(16, 16)
        Me.panz.TabIndex = 5
        Me.panz.TabStop = False
        Me.panz.Visible = False
        '
        'Timer1Anzeigebildpalette
        '
        Me.Timer1Anzeigebildpalette.Interval = 1000
        '
        'frmAnzeigeBildPalette
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(46, Byte), Integer), CType(CType(53, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(927, 678)
        Me.Controls.Add(Me.BtnZurueck)
        Me.Controls.Add(Me.LblCurrentHdrText)
        Me.Controls.Add(Me.panz)
        Me.Controls.Add(Me.pic_Anzeige)
        Me.Font = New System.Drawing.Font("Open Sans", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAnzeigeBildPalette"
        Me.Text = "frmAnzeigeBildPalette"
        Me.TopMost = True
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.pic_Anzeige, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.panz, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents pic_Anzeige As System.Windows.Forms.PictureBox
    Friend WithEvents BtnZurueck As System.Windows.Forms.Button
    Friend WithEvents LblCurrentHdrText As System.Windows.Forms.Label
    Friend WithEvents panz As System.Windows.Forms.PictureBox
    Friend WithEvents Timer1Anzeigebildpalette As System.Windows.Forms.Timer
End Class
