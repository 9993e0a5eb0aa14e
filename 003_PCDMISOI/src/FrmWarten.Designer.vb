<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmWarten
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
        Me.LblWarten = New System.Windows.Forms.Label()
        Me.PbWarten = New System.Windows.Forms.ProgressBar()
        Me.SuspendLayout()
        '
        'LblWarten
        '
        Me.LblWarten.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LblWarten.Font = New System.Drawing.Font("Open Sans", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblWarten.ForeColor = System.Drawing.Color.White
        Me.LblWarten.Location = New System.Drawing.Point(10, 10)
        Me.LblWarten.Name = "LblWarten"
        Me.LblWarten.Size = New System.Drawing.Size(300, 58)
        Me.LblWarten.TabIndex = 0
        Me.LblWarten.Text = "Bitte warten ..."
        Me.LblWarten.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PbWarten
        '
        Me.PbWarten.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PbWarten.Location = New System.Drawing.Point(10, 68)
        Me.PbWarten.MarqueeAnimationSpeed = 30
        Me.PbWarten.Name = "PbWarten"
        Me.PbWarten.Size = New System.Drawing.Size(300, 12)
        Me.PbWarten.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        Me.PbWarten.TabIndex = 1
        '
        'FrmWarten
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(81, Byte), Integer), CType(CType(92, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(320, 90)
        Me.ControlBox = False
        Me.Controls.Add(Me.LblWarten)
        Me.Controls.Add(Me.PbWarten)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmWarten"
        Me.Padding = New System.Windows.Forms.Padding(10)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "FrmWarten"
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents LblWarten As System.Windows.Forms.Label
    Friend WithEvents PbWarten As System.Windows.Forms.ProgressBar
End Class
