Partial Class FrmEinstellungen
    Inherits System.Windows.Forms.Form

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart4()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmEinstellungen))
        Me.chk_ParameterEingabemoeglichkeitBeiPalettenlaufSperren.Size = New System.Drawing.Size(287, 22)
        Me.chk_ParameterEingabemoeglichkeitBeiPalettenlaufSperren.TabIndex = 9
        Me.chk_ParameterEingabemoeglichkeitBeiPalettenlaufSperren.Text = "EingabemoeglichkeitBeiPalettenlaufSperren"
        Me.chk_ParameterEingabemoeglichkeitBeiPalettenlaufSperren.UseVisualStyleBackColor = True
        Me.chk_BestaetigungBeiPPStartMitBCOhneBestaetigungPalettenlauf.AutoSize = True
        Me.chk_BestaetigungBeiPPStartMitBCOhneBestaetigungPalettenlauf.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chk_BestaetigungBeiPPStartMitBCOhneBestaetigungPalettenlauf.ForeColor = System.Drawing.Color.White
        Me.chk_BestaetigungBeiPPStartMitBCOhneBestaetigungPalettenlauf.Location = New System.Drawing.Point(24, 108)
        Me.chk_BestaetigungBeiPPStartMitBCOhneBestaetigungPalettenlauf.Margin = New System.Windows.Forms.Padding(21, 3, 3, 3)
        Me.chk_BestaetigungBeiPPStartMitBCOhneBestaetigungPalettenlauf.Name = "chk_BestaetigungBeiPPStartMitBCOhneBestaetigungPalettenlauf"
        Me.chk_BestaetigungBeiPPStartMitBCOhneBestaetigungPalettenlauf.Size = New System.Drawing.Size(200, 22)
        Me.chk_BestaetigungBeiPPStartMitBCOhneBestaetigungPalettenlauf.TabIndex = 4
        Me.chk_BestaetigungBeiPPStartMitBCOhneBestaetigungPalettenlauf.Text = "geladen mit Barcode Scanner"
        Me.chk_BestaetigungBeiPPStartMitBCOhneBestaetigungPalettenlauf.UseVisualStyleBackColor = True
        Me.TabAddOns.BackColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(46, Byte), Integer), CType(CType(53, Byte), Integer))
        Me.TabAddOns.Controls.Add(Me.PanAddOns)
        Me.TabAddOns.Font = New System.Drawing.Font("Open Sans", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabAddOns.ForeColor = System.Drawing.Color.White
        Me.TabAddOns.Location = New System.Drawing.Point(4, 29)
        Me.TabAddOns.Name = "TabAddOns"
        Me.TabAddOns.Padding = New System.Windows.Forms.Padding(3)
        Me.TabAddOns.Size = New System.Drawing.Size(1176, 638)
        Me.TabAddOns.TabIndex = 4
        Me.TabAddOns.Text = "Add Ons_"
        Me.PanAddOns.Controls.Add(Me.GrpUseAddOns)
        Me.PanAddOns.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanAddOns.Location = New System.Drawing.Point(3, 3)
        Me.PanAddOns.Name = "PanAddOns"
        Me.PanAddOns.Padding = New System.Windows.Forms.Padding(3)
        Me.PanAddOns.Size = New System.Drawing.Size(1170, 632)
        Me.PanAddOns.TabIndex = 2
        Me.GrpUseAddOns.Controls.Add(Me.ChkUseAddOnAfterClosingOfPictureForm)
        Me.GrpUseAddOns.Controls.Add(Me.DgvUseAddOnAfterClosingOfPictureForm)
        Me.GrpUseAddOns.Controls.Add(Me.chkUseAddOnAfterPartProgramWasOpen)
        Me.GrpUseAddOns.Controls.Add(Me.chkUseAddOnStartOfOperatorInterface)
        Me.GrpUseAddOns.Controls.Add(Me.chkUseAddOnAfterCreatingFileForSettingsByPalletRun)
        Me.GrpUseAddOns.Controls.Add(Me.chkUseAddOnAfterReceivedDataFromBarCodeReaderForTheTextBox)
        Me.GrpUseAddOns.Controls.Add(Me.chkUseAddOnAfterReceivedDataFromBarCodeReader)
        Me.GrpUseAddOns.Controls.Add(Me.dgvUseAddOnAfterPartProgramWasOpen)
        Me.GrpUseAddOns.Controls.Add(Me.dgvUseAddOnStartOfOperatorInterface)
        Me.GrpUseAddOns.Controls.Add(Me.dgvUseAddOnAfterCreatingFileForSettingsByPalletRun)
        Me.GrpUseAddOns.Controls.Add(Me.chkUseAddOnBeforeProgramStart)
        Me.GrpUseAddOns.Controls.Add(Me.dgvUseAddOnAfterReceivedDataFromBarCodeReaderForTheTextBox)
        Me.GrpUseAddOns.Controls.Add(Me.dgvUseAddOnBeforeProgramStart)
        Me.GrpUseAddOns.Controls.Add(Me.dgvUseAddOnAfterReceivedDataFromBarCodeReader)
        Me.GrpUseAddOns.Controls.Add(Me.chkUseAddOnBeforeProgramClose)
        Me.GrpUseAddOns.Controls.Add(Me.dgvUseAddOnBeforeProgramClose)
        Me.GrpUseAddOns.Controls.Add(Me.chkUseAddOnIfProgramClosed)
        Me.GrpUseAddOns.Controls.Add(Me.dgvUseAddOnIfProgramClosed)
        Me.GrpUseAddOns.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GrpUseAddOns.Font = New System.Drawing.Font("Open Sans", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GrpUseAddOns.ForeColor = System.Drawing.Color.White
        Me.GrpUseAddOns.Location = New System.Drawing.Point(3, 3)
        Me.GrpUseAddOns.Name = "GrpUseAddOns"
        Me.GrpUseAddOns.Size = New System.Drawing.Size(1164, 626)
        Me.GrpUseAddOns.TabIndex = 0
        Me.GrpUseAddOns.TabStop = False
        Me.GrpUseAddOns.Text = "AddOns_"
        Me.ChkUseAddOnAfterClosingOfPictureForm.AutoSize = True
        Me.ChkUseAddOnAfterClosingOfPictureForm.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkUseAddOnAfterClosingOfPictureForm.ForeColor = System.Drawing.Color.White
        Me.ChkUseAddOnAfterClosingOfPictureForm.Location = New System.Drawing.Point(12, 525)
        Me.ChkUseAddOnAfterClosingOfPictureForm.Margin = New System.Windows.Forms.Padding(12, 3, 3, 3)
        Me.ChkUseAddOnAfterClosingOfPictureForm.Name = "ChkUseAddOnAfterClosingOfPictureForm"
        Me.ChkUseAddOnAfterClosingOfPictureForm.Size = New System.Drawing.Size(203, 22)
        Me.ChkUseAddOnAfterClosingOfPictureForm.TabIndex = 9
        Me.ChkUseAddOnAfterClosingOfPictureForm.Text = "After Closing of Picture Form_"
        Me.ChkUseAddOnAfterClosingOfPictureForm.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.ChkUseAddOnAfterClosingOfPictureForm.UseVisualStyleBackColor = True
        Me.DgvUseAddOnAfterClosingOfPictureForm.AllowUserToAddRows = False
        Me.DgvUseAddOnAfterClosingOfPictureForm.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DgvUseAddOnAfterClosingOfPictureForm.BackgroundColor = System.Drawing.Color.Gray
        Me.DgvUseAddOnAfterClosingOfPictureForm.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.DgvUseAddOnAfterClosingOfPictureForm.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DgvUseAddOnAfterClosingOfPictureForm.ColumnHeadersVisible = False
        Me.DgvUseAddOnAfterClosingOfPictureForm.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn9})
        Me.DgvUseAddOnAfterClosingOfPictureForm.Location = New System.Drawing.Point(856, 525)
        Me.DgvUseAddOnAfterClosingOfPictureForm.Name = "DgvUseAddOnAfterClosingOfPictureForm"
        Me.DgvUseAddOnAfterClosingOfPictureForm.Size = New System.Drawing.Size(302, 54)
        Me.DgvUseAddOnAfterClosingOfPictureForm.TabIndex = 18
        Me.DataGridViewTextBoxColumn9.HeaderText = "Add Ons List"
        Me.DataGridViewTextBoxColumn9.Name = "DataGridViewTextBoxColumn9"
        Me.chkUseAddOnAfterPartProgramWasOpen.AutoSize = True
        Me.chkUseAddOnAfterPartProgramWasOpen.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkUseAddOnAfterPartProgramWasOpen.ForeColor = System.Drawing.Color.White
        Me.chkUseAddOnAfterPartProgramWasOpen.Location = New System.Drawing.Point(12, 465)
        Me.chkUseAddOnAfterPartProgramWasOpen.Margin = New System.Windows.Forms.Padding(12, 3, 3, 3)
        Me.chkUseAddOnAfterPartProgramWasOpen.Name = "chkUseAddOnAfterPartProgramWasOpen"
        Me.chkUseAddOnAfterPartProgramWasOpen.Size = New System.Drawing.Size(209, 22)
        Me.chkUseAddOnAfterPartProgramWasOpen.TabIndex = 8
        Me.chkUseAddOnAfterPartProgramWasOpen.Text = "After Part Program Was Open_"
        Me.chkUseAddOnAfterPartProgramWasOpen.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.chkUseAddOnAfterPartProgramWasOpen.UseVisualStyleBackColor = True
        Me.chkUseAddOnStartOfOperatorInterface.AutoSize = True
        Me.chkUseAddOnStartOfOperatorInterface.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkUseAddOnStartOfOperatorInterface.ForeColor = System.Drawing.Color.White
        Me.chkUseAddOnStartOfOperatorInterface.Location = New System.Drawing.Point(12, 45)
        Me.chkUseAddOnStartOfOperatorInterface.Margin = New System.Windows.Forms.Padding(12, 3, 3, 3)
        Me.chkUseAddOnStartOfOperatorInterface.Name = "chkUseAddOnStartOfOperatorInterface"
        Me.chkUseAddOnStartOfOperatorInterface.Size = New System.Drawing.Size(197, 22)
        Me.chkUseAddOnStartOfOperatorInterface.TabIndex = 1
        Me.chkUseAddOnStartOfOperatorInterface.Text = "Bei Operator Interface Start_"
        Me.chkUseAddOnStartOfOperatorInterface.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.chkUseAddOnStartOfOperatorInterface.UseVisualStyleBackColor = True
        Me.chkUseAddOnAfterCreatingFileForSettingsByPalletRun.AutoSize = True
        Me.chkUseAddOnAfterCreatingFileForSettingsByPalletRun.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkUseAddOnAfterCreatingFileForSettingsByPalletRun.ForeColor = System.Drawing.Color.White
        Me.chkUseAddOnAfterCreatingFileForSettingsByPalletRun.Location = New System.Drawing.Point(12, 405)
        Me.chkUseAddOnAfterCreatingFileForSettingsByPalletRun.Margin = New System.Windows.Forms.Padding(12, 3, 3, 3)
        Me.chkUseAddOnAfterCreatingFileForSettingsByPalletRun.Name = "chkUseAddOnAfterCreatingFileForSettingsByPalletRun"
        Me.chkUseAddOnAfterCreatingFileForSettingsByPalletRun.Size = New System.Drawing.Size(382, 22)
        Me.chkUseAddOnAfterCreatingFileForSettingsByPalletRun.TabIndex = 7
        Me.chkUseAddOnAfterCreatingFileForSettingsByPalletRun.Text = "After Received Data From Bar Code Reader for the text box_"
        Me.chkUseAddOnAfterCreatingFileForSettingsByPalletRun.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.chkUseAddOnAfterCreatingFileForSettingsByPalletRun.UseVisualStyleBackColor = True
        Me.chkUseAddOnAfterReceivedDataFromBarCodeReaderForTheTextBox.AutoSize = True
        Me.chkUseAddOnAfterReceivedDataFromBarCodeReaderForTheTextBox.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkUseAddOnAfterReceivedDataFromBarCodeReaderForTheTextBox.ForeColor = System.Drawing.Color.White
        Me.chkUseAddOnAfterReceivedDataFromBarCodeReaderForTheTextBox.Location = New System.Drawing.Point(12, 345)
        Me.chkUseAddOnAfterReceivedDataFromBarCodeReaderForTheTextBox.Margin = New System.Windows.Forms.Padding(12, 3, 3, 3)
        Me.chkUseAddOnAfterReceivedDataFromBarCodeReaderForTheTextBox.Name = "chkUseAddOnAfterReceivedDataFromBarCodeReaderForTheTextBox"
        Me.chkUseAddOnAfterReceivedDataFromBarCodeReaderForTheTextBox.Size = New System.Drawing.Size(382, 22)
        Me.chkUseAddOnAfterReceivedDataFromBarCodeReaderForTheTextBox.TabIndex = 6
        Me.chkUseAddOnAfterReceivedDataFromBarCodeReaderForTheTextBox.Text = "After Received Data From Bar Code Reader for the text box_"
        Me.chkUseAddOnAfterReceivedDataFromBarCodeReaderForTheTextBox.UseVisualStyleBackColor = True
        Me.chkUseAddOnAfterReceivedDataFromBarCodeReader.AutoSize = True
        Me.chkUseAddOnAfterReceivedDataFromBarCodeReader.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkUseAddOnAfterReceivedDataFromBarCodeReader.ForeColor = System.Drawing.Color.White
        Me.chkUseAddOnAfterReceivedDataFromBarCodeReader.Location = New System.Drawing.Point(12, 285)
        Me.chkUseAddOnAfterReceivedDataFromBarCodeReader.Margin = New System.Windows.Forms.Padding(12, 3, 3, 3)
        Me.chkUseAddOnAfterReceivedDataFromBarCodeReader.Name = "chkUseAddOnAfterReceivedDataFromBarCodeReader"
        Me.chkUseAddOnAfterReceivedDataFromBarCodeReader.Size = New System.Drawing.Size(286, 22)
        Me.chkUseAddOnAfterReceivedDataFromBarCodeReader.TabIndex = 5
        Me.chkUseAddOnAfterReceivedDataFromBarCodeReader.Text = "After Received Data From Bar Code Reader_"
        Me.chkUseAddOnAfterReceivedDataFromBarCodeReader.UseVisualStyleBackColor = True
        Me.dgvUseAddOnAfterPartProgramWasOpen.AllowUserToAddRows = False
        Me.dgvUseAddOnAfterPartProgramWasOpen.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvUseAddOnAfterPartProgramWasOpen.BackgroundColor = System.Drawing.Color.Gray
        Me.dgvUseAddOnAfterPartProgramWasOpen.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgvUseAddOnAfterPartProgramWasOpen.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvUseAddOnAfterPartProgramWasOpen.ColumnHeadersVisible = False
        Me.dgvUseAddOnAfterPartProgramWasOpen.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn8})
        Me.dgvUseAddOnAfterPartProgramWasOpen.Location = New System.Drawing.Point(856, 465)
        Me.dgvUseAddOnAfterPartProgramWasOpen.Name = "dgvUseAddOnAfterPartProgramWasOpen"
        Me.dgvUseAddOnAfterPartProgramWasOpen.Size = New System.Drawing.Size(302, 54)
        Me.dgvUseAddOnAfterPartProgramWasOpen.TabIndex = 17
        Me.DataGridViewTextBoxColumn8.HeaderText = "Add Ons List"
        Me.DataGridViewTextBoxColumn8.Name = "DataGridViewTextBoxColumn8"
        Me.dgvUseAddOnStartOfOperatorInterface.AllowUserToAddRows = False
        Me.dgvUseAddOnStartOfOperatorInterface.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvUseAddOnStartOfOperatorInterface.BackgroundColor = System.Drawing.Color.Gray
        Me.dgvUseAddOnStartOfOperatorInterface.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgvUseAddOnStartOfOperatorInterface.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvUseAddOnStartOfOperatorInterface.ColumnHeadersVisible = False
        Me.dgvUseAddOnStartOfOperatorInterface.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn7})
        Me.dgvUseAddOnStartOfOperatorInterface.Location = New System.Drawing.Point(856, 45)
        Me.dgvUseAddOnStartOfOperatorInterface.Name = "dgvUseAddOnStartOfOperatorInterface"
        Me.dgvUseAddOnStartOfOperatorInterface.Size = New System.Drawing.Size(302, 54)
        Me.dgvUseAddOnStartOfOperatorInterface.TabIndex = 10
        Me.DataGridViewTextBoxColumn7.HeaderText = "Add Ons List"
        Me.DataGridViewTextBoxColumn7.Name = "DataGridViewTextBoxColumn7"
        Me.dgvUseAddOnAfterCreatingFileForSettingsByPalletRun.AllowUserToAddRows = False
        Me.dgvUseAddOnAfterCreatingFileForSettingsByPalletRun.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvUseAddOnAfterCreatingFileForSettingsByPalletRun.BackgroundColor = System.Drawing.Color.Gray
        Me.dgvUseAddOnAfterCreatingFileForSettingsByPalletRun.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgvUseAddOnAfterCreatingFileForSettingsByPalletRun.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvUseAddOnAfterCreatingFileForSettingsByPalletRun.ColumnHeadersVisible = False
        Me.dgvUseAddOnAfterCreatingFileForSettingsByPalletRun.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn6})
        Me.dgvUseAddOnAfterCreatingFileForSettingsByPalletRun.Location = New System.Drawing.Point(856, 405)
        Me.dgvUseAddOnAfterCreatingFileForSettingsByPalletRun.Name = "dgvUseAddOnAfterCreatingFileForSettingsByPalletRun"
        Me.dgvUseAddOnAfterCreatingFileForSettingsByPalletRun.Size = New System.Drawing.Size(302, 54)
        Me.dgvUseAddOnAfterCreatingFileForSettingsByPalletRun.TabIndex = 16
        Me.DataGridViewTextBoxColumn6.HeaderText = "Add Ons List"
        Me.DataGridViewTextBoxColumn6.Name = "DataGridViewTextBoxColumn6"
        Me.chkUseAddOnBeforeProgramStart.AutoSize = True
        Me.chkUseAddOnBeforeProgramStart.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkUseAddOnBeforeProgramStart.ForeColor = System.Drawing.Color.White
        Me.chkUseAddOnBeforeProgramStart.Location = New System.Drawing.Point(12, 105)
        Me.chkUseAddOnBeforeProgramStart.Margin = New System.Windows.Forms.Padding(12, 3, 3, 3)
        Me.chkUseAddOnBeforeProgramStart.Name = "chkUseAddOnBeforeProgramStart"
        Me.chkUseAddOnBeforeProgramStart.Size = New System.Drawing.Size(171, 22)
        Me.chkUseAddOnBeforeProgramStart.TabIndex = 2
        Me.chkUseAddOnBeforeProgramStart.Text = "Before Programm Start_"
        Me.chkUseAddOnBeforeProgramStart.UseVisualStyleBackColor = True
        Me.dgvUseAddOnAfterReceivedDataFromBarCodeReaderForTheTextBox.AllowUserToAddRows = False
        Me.dgvUseAddOnAfterReceivedDataFromBarCodeReaderForTheTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvUseAddOnAfterReceivedDataFromBarCodeReaderForTheTextBox.BackgroundColor = System.Drawing.Color.Gray
        Me.dgvUseAddOnAfterReceivedDataFromBarCodeReaderForTheTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgvUseAddOnAfterReceivedDataFromBarCodeReaderForTheTextBox.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvUseAddOnAfterReceivedDataFromBarCodeReaderForTheTextBox.ColumnHeadersVisible = False
        Me.dgvUseAddOnAfterReceivedDataFromBarCodeReaderForTheTextBox.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn2})
        Me.dgvUseAddOnAfterReceivedDataFromBarCodeReaderForTheTextBox.Location = New System.Drawing.Point(856, 345)
        Me.dgvUseAddOnAfterReceivedDataFromBarCodeReaderForTheTextBox.Name = "dgvUseAddOnAfterReceivedDataFromBarCodeReaderForTheTextBox"
        Me.dgvUseAddOnAfterReceivedDataFromBarCodeReaderForTheTextBox.Size = New System.Drawing.Size(302, 54)
        Me.dgvUseAddOnAfterReceivedDataFromBarCodeReaderForTheTextBox.TabIndex = 15
        Me.DataGridViewTextBoxColumn2.HeaderText = "Add Ons List"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.dgvUseAddOnBeforeProgramStart.AllowUserToAddRows = False
        Me.dgvUseAddOnBeforeProgramStart.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvUseAddOnBeforeProgramStart.BackgroundColor = System.Drawing.Color.Gray
        Me.dgvUseAddOnBeforeProgramStart.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgvUseAddOnBeforeProgramStart.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvUseAddOnBeforeProgramStart.ColumnHeadersVisible = False
        Me.dgvUseAddOnBeforeProgramStart.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn3})
        Me.dgvUseAddOnBeforeProgramStart.Location = New System.Drawing.Point(856, 105)
        Me.dgvUseAddOnBeforeProgramStart.Name = "dgvUseAddOnBeforeProgramStart"
        Me.dgvUseAddOnBeforeProgramStart.Size = New System.Drawing.Size(302, 54)
        Me.dgvUseAddOnBeforeProgramStart.TabIndex = 11
        Me.DataGridViewTextBoxColumn3.HeaderText = "Add Ons List"
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.dgvUseAddOnAfterReceivedDataFromBarCodeReader.AllowUserToAddRows = False
        Me.dgvUseAddOnAfterReceivedDataFromBarCodeReader.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvUseAddOnAfterReceivedDataFromBarCodeReader.BackgroundColor = System.Drawing.Color.Gray
        Me.dgvUseAddOnAfterReceivedDataFromBarCodeReader.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgvUseAddOnAfterReceivedDataFromBarCodeReader.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvUseAddOnAfterReceivedDataFromBarCodeReader.ColumnHeadersVisible = False
        Me.dgvUseAddOnAfterReceivedDataFromBarCodeReader.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn1})
        Me.dgvUseAddOnAfterReceivedDataFromBarCodeReader.Location = New System.Drawing.Point(856, 285)
        Me.dgvUseAddOnAfterReceivedDataFromBarCodeReader.Name = "dgvUseAddOnAfterReceivedDataFromBarCodeReader"
        Me.dgvUseAddOnAfterReceivedDataFromBarCodeReader.Size = New System.Drawing.Size(302, 54)
        Me.dgvUseAddOnAfterReceivedDataFromBarCodeReader.TabIndex = 14
        Me.DataGridViewTextBoxColumn1.HeaderText = "Add Ons List"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.chkUseAddOnBeforeProgramClose.AutoSize = True
        Me.chkUseAddOnBeforeProgramClose.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkUseAddOnBeforeProgramClose.ForeColor = System.Drawing.Color.White
        Me.chkUseAddOnBeforeProgramClose.Location = New System.Drawing.Point(12, 165)
        Me.chkUseAddOnBeforeProgramClose.Margin = New System.Windows.Forms.Padding(12, 3, 3, 3)
        Me.chkUseAddOnBeforeProgramClose.Name = "chkUseAddOnBeforeProgramClose"
        Me.chkUseAddOnBeforeProgramClose.Size = New System.Drawing.Size(162, 22)
        Me.chkUseAddOnBeforeProgramClose.TabIndex = 3
        Me.chkUseAddOnBeforeProgramClose.Text = "Before Program Close_"
        Me.chkUseAddOnBeforeProgramClose.UseVisualStyleBackColor = True
        Me.dgvUseAddOnBeforeProgramClose.AllowUserToAddRows = False
        Me.dgvUseAddOnBeforeProgramClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvUseAddOnBeforeProgramClose.BackgroundColor = System.Drawing.Color.Gray
        Me.dgvUseAddOnBeforeProgramClose.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgvUseAddOnBeforeProgramClose.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvUseAddOnBeforeProgramClose.ColumnHeadersVisible = False
        Me.dgvUseAddOnBeforeProgramClose.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn4})
        Me.dgvUseAddOnBeforeProgramClose.Location = New System.Drawing.Point(856, 165)
        Me.dgvUseAddOnBeforeProgramClose.Name = "dgvUseAddOnBeforeProgramClose"
        Me.dgvUseAddOnBeforeProgramClose.Size = New System.Drawing.Size(302, 54)
        Me.dgvUseAddOnBeforeProgramClose.TabIndex = 12
        Me.DataGridViewTextBoxColumn4.HeaderText = "Add Ons List"
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.chkUseAddOnIfProgramClosed.AutoSize = True
        Me.chkUseAddOnIfProgramClosed.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkUseAddOnIfProgramClosed.ForeColor = System.Drawing.Color.White
        Me.chkUseAddOnIfProgramClosed.Location = New System.Drawing.Point(12, 225)
        Me.chkUseAddOnIfProgramClosed.Margin = New System.Windows.Forms.Padding(12, 3, 3, 3)
        Me.chkUseAddOnIfProgramClosed.Name = "chkUseAddOnIfProgramClosed"
        Me.chkUseAddOnIfProgramClosed.Size = New System.Drawing.Size(139, 22)
        Me.chkUseAddOnIfProgramClosed.TabIndex = 4
        Me.chkUseAddOnIfProgramClosed.Text = "If Program Closed_"
        Me.chkUseAddOnIfProgramClosed.UseVisualStyleBackColor = True
        Me.dgvUseAddOnIfProgramClosed.AllowUserToAddRows = False
        Me.dgvUseAddOnIfProgramClosed.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvUseAddOnIfProgramClosed.BackgroundColor = System.Drawing.Color.Gray
        Me.dgvUseAddOnIfProgramClosed.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgvUseAddOnIfProgramClosed.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvUseAddOnIfProgramClosed.ColumnHeadersVisible = False
        Me.dgvUseAddOnIfProgramClosed.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn5})
        Me.dgvUseAddOnIfProgramClosed.Location = New System.Drawing.Point(856, 225)
        Me.dgvUseAddOnIfProgramClosed.Name = "dgvUseAddOnIfProgramClosed"
        Me.dgvUseAddOnIfProgramClosed.Size = New System.Drawing.Size(302, 54)
        Me.dgvUseAddOnIfProgramClosed.TabIndex = 13
        Me.DataGridViewTextBoxColumn5.HeaderText = "Add Ons List"
        Me.DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5"
        Me.taskmenu.BackColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(46, Byte), Integer), CType(CType(53, Byte), Integer))
        Me.taskmenu.Name = "taskmenu"
        Me.taskmenu.Size = New System.Drawing.Size(61, 4)
        Me.SettingsToolTip.AutomaticDelay = 300
        Me.TlpSettings.ColumnCount = 6
        Me.TlpSettings.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.TlpSettings.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.TlpSettings.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.TlpSettings.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.TlpSettings.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.TlpSettings.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.TlpSettings.Controls.Add(Me.tabsEinstellungen, 0, 1)
        Me.TlpSettings.Controls.Add(Me.LblGeneral, 0, 0)
        Me.TlpSettings.Controls.Add(Me.LblPcDmis, 1, 0)
        Me.TlpSettings.Controls.Add(Me.LblSingle, 2, 0)
        Me.TlpSettings.Controls.Add(Me.LblMulti, 3, 0)
        Me.TlpSettings.Controls.Add(Me.LblPallet, 4, 0)
        Me.TlpSettings.Controls.Add(Me.LblAddOns, 5, 0)
        Me.TlpSettings.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TlpSettings.Location = New System.Drawing.Point(0, 0)
        Me.TlpSettings.Name = "TlpSettings"
        Me.TlpSettings.RowCount = 2
        Me.TlpSettings.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35.0!))
        Me.TlpSettings.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TlpSettings.Size = New System.Drawing.Size(1184, 706)
        Me.TlpSettings.TabIndex = 62
        Me.LblGeneral.AutoSize = True
        Me.LblGeneral.Font = New System.Drawing.Font("Open Sans", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblGeneral.ForeColor = System.Drawing.Color.DarkGray
        Me.LblGeneral.Location = New System.Drawing.Point(6, 6)
        Me.LblGeneral.Margin = New System.Windows.Forms.Padding(6)
        Me.LblGeneral.Name = "LblGeneral"
        Me.LblGeneral.Size = New System.Drawing.Size(63, 20)
        Me.LblGeneral.TabIndex = 27
        Me.LblGeneral.Text = "General"
        Me.LblPcDmis.AutoSize = True
        Me.LblPcDmis.Font = New System.Drawing.Font("Open Sans", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblPcDmis.ForeColor = System.Drawing.Color.DarkGray
        Me.LblPcDmis.Location = New System.Drawing.Point(203, 6)
        Me.LblPcDmis.Margin = New System.Windows.Forms.Padding(6)
        Me.LblPcDmis.Name = "LblPcDmis"
        Me.LblPcDmis.Size = New System.Drawing.Size(69, 20)
        Me.LblPcDmis.TabIndex = 27
        Me.LblPcDmis.Text = "PC-DMIS"
        Me.LblSingle.AutoSize = True
        Me.LblSingle.Font = New System.Drawing.Font("Open Sans", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblSingle.ForeColor = System.Drawing.Color.DarkGray
        Me.LblSingle.Location = New System.Drawing.Point(400, 6)
        Me.LblSingle.Margin = New System.Windows.Forms.Padding(6)
        Me.LblSingle.Name = "LblSingle"
        Me.LblSingle.Size = New System.Drawing.Size(78, 20)
        Me.LblSingle.TabIndex = 27
        Me.LblSingle.Text = "Single run"
        Me.LblMulti.AutoSize = True
        Me.LblMulti.Font = New System.Drawing.Font("Open Sans", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblMulti.ForeColor = System.Drawing.Color.DarkGray
        Me.LblMulti.Location = New System.Drawing.Point(597, 6)
        Me.LblMulti.Margin = New System.Windows.Forms.Padding(6)
        Me.LblMulti.Name = "LblMulti"
        Me.LblMulti.Size = New System.Drawing.Size(94, 20)
        Me.LblMulti.TabIndex = 27
        Me.LblMulti.Text = "Multiple run"
        Me.LblPallet.AutoSize = True
        Me.LblPallet.Font = New System.Drawing.Font("Open Sans", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblPallet.ForeColor = System.Drawing.Color.DarkGray
        Me.LblPallet.Location = New System.Drawing.Point(794, 6)
        Me.LblPallet.Margin = New System.Windows.Forms.Padding(6)
        Me.LblPallet.Name = "LblPallet"
        Me.LblPallet.Size = New System.Drawing.Size(75, 20)
        Me.LblPallet.TabIndex = 27
        Me.LblPallet.Text = "Pallet run"
        Me.LblAddOns.AutoSize = True
        Me.LblAddOns.Font = New System.Drawing.Font("Open Sans", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblAddOns.ForeColor = System.Drawing.Color.DarkGray
        Me.LblAddOns.Location = New System.Drawing.Point(991, 6)
        Me.LblAddOns.Margin = New System.Windows.Forms.Padding(6)
        Me.LblAddOns.Name = "LblAddOns"
        Me.LblAddOns.Size = New System.Drawing.Size(64, 20)
        Me.LblAddOns.TabIndex = 27
        Me.LblAddOns.Text = "AddOns"
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(46, Byte), Integer), CType(CType(53, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1184, 761)
        Me.Controls.Add(Me.TlpSettings)
        Me.Controls.Add(Me.but_Abbrechen)
        Me.Controls.Add(Me.but_Uebernehmen)
        Me.Font = New System.Drawing.Font("Open Sans", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.White
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(1200, 800)
        Me.Name = "FrmEinstellungen"
        Me.Padding = New System.Windows.Forms.Padding(0, 0, 0, 55)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Settings"
        Me.grb_LaufMehrfach.ResumeLayout(False)
        Me.grb_LaufMehrfach.PerformLayout()
        CType(Me.anz_AbgeschlossenMasseCrit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.anz_AbgeschlossenMasseOOT, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.anz_Abgeschlossen, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.anz_Markiert, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.anz_Demarkiert, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.anz_MessungLaeuft, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grb_Anwendung.ResumeLayout(False)
        Me.grb_Anwendung.PerformLayout()
        Me.GbSettingsLocation.ResumeLayout(False)
        Me.GbSettingsLocation.PerformLayout()
        Me.grpBarcode.ResumeLayout(False)
        Me.grpBarcode.PerformLayout()
        Me.tabsEinstellungen.ResumeLayout(False)
        Me.tabAllgemein.ResumeLayout(False)
        Me.TlpGeneral.ResumeLayout(False)
        Me.GbUseOptions.ResumeLayout(False)
        Me.GbUseOptions.PerformLayout()
        Me.TabPcd.ResumeLayout(False)
        Me.PanPcd.ResumeLayout(False)
        Me.grb_PCDMIS.ResumeLayout(False)
        Me.grb_PCDMIS.PerformLayout()
        Me.Tlp1.ResumeLayout(False)
        Me.Tlp1.PerformLayout()
        Me.PanName.ResumeLayout(False)
        Me.PanName.PerformLayout()
        Me.tlpName.ResumeLayout(False)
        Me.tabEinzellauf.ResumeLayout(False)
        Me.PanSingle.ResumeLayout(False)
        Me.grpEinzellauf.ResumeLayout(False)
        Me.grpEinzellauf.PerformLayout()
        Me.grb_LaufEinzell.ResumeLayout(False)
        Me.grb_LaufEinzell.PerformLayout()
        CType(Me.anz_AbgeschlossenMasseCritEinzel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.anz_AbgeschlossenMasseOOTEinzell, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.anz_AbgeschlossenEinzell, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabMehrfachlauf.ResumeLayout(False)
        Me.PanMulti.ResumeLayout(False)
        Me.grpMehrfachlauf.ResumeLayout(False)
        Me.grpMehrfachlauf.PerformLayout()
        Me.GrpAvailableClosingOptionsMulti.ResumeLayout(False)
        Me.GrpAvailableClosingOptionsMulti.PerformLayout()
        Me.grpStartoptionMehrfachlauf.ResumeLayout(False)
        Me.grpStartoptionMehrfachlauf.PerformLayout()
        Me.tabPalettenlauf.ResumeLayout(False)
        Me.PanPallet.ResumeLayout(False)
        Me.grpPalettenlauf.ResumeLayout(False)
        Me.grpPalettenlauf.PerformLayout()
        Me.GrpStartOffset.ResumeLayout(False)
        Me.GrpStartOffset.PerformLayout()
        CType(Me.DgvStartOffsets, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GrpAvailableClosingOptionsPallet.ResumeLayout(False)
        Me.GrpAvailableClosingOptionsPallet.PerformLayout()
        Me.grpStartoptionPalettenlauf.ResumeLayout(False)
        Me.grpStartoptionPalettenlauf.PerformLayout()
        Me.TabAddOns.ResumeLayout(False)
        Me.PanAddOns.ResumeLayout(False)
        Me.GrpUseAddOns.ResumeLayout(False)
        Me.GrpUseAddOns.PerformLayout()
        CType(Me.DgvUseAddOnAfterClosingOfPictureForm, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvUseAddOnAfterPartProgramWasOpen, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvUseAddOnStartOfOperatorInterface, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvUseAddOnAfterCreatingFileForSettingsByPalletRun, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvUseAddOnAfterReceivedDataFromBarCodeReaderForTheTextBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvUseAddOnBeforeProgramStart, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvUseAddOnAfterReceivedDataFromBarCodeReader, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvUseAddOnBeforeProgramClose, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvUseAddOnIfProgramClosed, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TlpSettings.ResumeLayout(False)
        Me.TlpSettings.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
