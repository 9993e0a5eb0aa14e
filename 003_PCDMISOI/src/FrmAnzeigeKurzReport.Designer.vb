<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmAnzeigeKurzReport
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmAnzeigeKurzReport))
        Me.dgvAuflistung = New System.Windows.Forms.DataGridView()
        Me.Programmname = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Gut = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Kritisch = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Schlecht = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.dgvAuflistung, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgvAuflistung
        '
        Me.dgvAuflistung.AllowUserToAddRows = False
        Me.dgvAuflistung.AllowUserToDeleteRows = False
        Me.dgvAuflistung.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.dgvAuflistung.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(56, Byte), Integer), CType(CType(63, Byte), Integer))
        Me.dgvAuflistung.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgvAuflistung.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.None
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(56, Byte), Integer), CType(CType(63, Byte), Integer))
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Open Sans", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.Color.White
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvAuflistung.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.dgvAuflistung.ColumnHeadersHeight = 40
        Me.dgvAuflistung.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dgvAuflistung.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Programmname, Me.Gut, Me.Kritisch, Me.Schlecht})
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(56, Byte), Integer), CType(CType(63, Byte), Integer))
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Open Sans", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.Color.White
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvAuflistung.DefaultCellStyle = DataGridViewCellStyle2
        Me.dgvAuflistung.EnableHeadersVisualStyles = False
        Me.dgvAuflistung.Location = New System.Drawing.Point(21, 21)
        Me.dgvAuflistung.Margin = New System.Windows.Forms.Padding(12)
        Me.dgvAuflistung.Name = "dgvAuflistung"
        Me.dgvAuflistung.ReadOnly = True
        Me.dgvAuflistung.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.None
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle3.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(56, Byte), Integer), CType(CType(63, Byte), Integer))
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Open Sans", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.Color.White
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvAuflistung.RowHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.dgvAuflistung.RowHeadersWidth = 60
        DataGridViewCellStyle4.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(56, Byte), Integer), CType(CType(63, Byte), Integer))
        DataGridViewCellStyle4.ForeColor = System.Drawing.Color.White
        Me.dgvAuflistung.RowsDefaultCellStyle = DataGridViewCellStyle4
        Me.dgvAuflistung.RowTemplate.DefaultCellStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(56, Byte), Integer), CType(CType(63, Byte), Integer))
        Me.dgvAuflistung.RowTemplate.DefaultCellStyle.ForeColor = System.Drawing.Color.White
        Me.dgvAuflistung.RowTemplate.Height = 40
        Me.dgvAuflistung.Size = New System.Drawing.Size(561, 216)
        Me.dgvAuflistung.TabIndex = 0
        '
        'Programmname
        '
        Me.Programmname.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.Programmname.HeaderText = "Programmname"
        Me.Programmname.Name = "Programmname"
        Me.Programmname.ReadOnly = True
        Me.Programmname.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Gut
        '
        Me.Gut.HeaderText = "Gut"
        Me.Gut.Name = "Gut"
        Me.Gut.ReadOnly = True
        Me.Gut.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Kritisch
        '
        Me.Kritisch.HeaderText = "Kritisch"
        Me.Kritisch.Name = "Kritisch"
        Me.Kritisch.ReadOnly = True
        Me.Kritisch.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Schlecht
        '
        Me.Schlecht.HeaderText = "Schlecht"
        Me.Schlecht.Name = "Schlecht"
        Me.Schlecht.ReadOnly = True
        Me.Schlecht.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'frmAnzeigeKurzReport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(46, Byte), Integer), CType(CType(53, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(603, 258)
        Me.Controls.Add(Me.dgvAuflistung)
        Me.Font = New System.Drawing.Font("Open Sans", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.White
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAnzeigeKurzReport"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = """"
        Me.TopMost = True
        CType(Me.dgvAuflistung, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents dgvAuflistung As System.Windows.Forms.DataGridView
    Friend WithEvents Programmname As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Gut As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Kritisch As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Schlecht As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
