<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FrmAnzeigeKurzReport
    Inherits System.Windows.Forms.Form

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

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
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
        Me.dgvAuflistung.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvAuflistung.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(56, Byte), Integer), CType(CType(63, Byte), Integer))
        Me.dgvAuflistung.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgvAuflistung.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.None
        DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle11.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(56, Byte), Integer), CType(CType(63, Byte), Integer))
        DataGridViewCellStyle11.Font = New System.Drawing.Font("Open Sans", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle11.ForeColor = System.Drawing.Color.White
        DataGridViewCellStyle11.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle11.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle11.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvAuflistung.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle11
        Me.dgvAuflistung.ColumnHeadersHeight = 40
        Me.dgvAuflistung.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dgvAuflistung.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Programmname, Me.Gut, Me.Kritisch, Me.Schlecht})
        DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle12.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(56, Byte), Integer), CType(CType(63, Byte), Integer))
        DataGridViewCellStyle12.Font = New System.Drawing.Font("Open Sans", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle12.ForeColor = System.Drawing.Color.White
        DataGridViewCellStyle12.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle12.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle12.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvAuflistung.DefaultCellStyle = DataGridViewCellStyle12
        Me.dgvAuflistung.EnableHeadersVisualStyles = False
        Me.dgvAuflistung.Location = New System.Drawing.Point(21, 21)
        Me.dgvAuflistung.Margin = New System.Windows.Forms.Padding(12)
        Me.dgvAuflistung.Name = "dgvAuflistung"
        Me.dgvAuflistung.ReadOnly = True
        Me.dgvAuflistung.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.None
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle9.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(56, Byte), Integer), CType(CType(63, Byte), Integer))
        DataGridViewCellStyle9.Font = New System.Drawing.Font("Open Sans", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle9.ForeColor = System.Drawing.Color.White
        DataGridViewCellStyle9.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle9.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle9.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvAuflistung.RowHeadersDefaultCellStyle = DataGridViewCellStyle9
        Me.dgvAuflistung.RowHeadersWidth = 60
        DataGridViewCellStyle10.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(56, Byte), Integer), CType(CType(63, Byte), Integer))
        DataGridViewCellStyle10.ForeColor = System.Drawing.Color.White
        Me.dgvAuflistung.RowsDefaultCellStyle = DataGridViewCellStyle10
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

End Class
