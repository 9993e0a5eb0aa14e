Partial Public Class FrmEinstellungen
    Inherits System.Windows.Forms.Form

    'Wichtig für den Designer
    'Verwenden Sie zum Ändern nicht den Code-Editor. Verwenden Sie den Designer.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart2()
        Me.ChUsePagePallet.Margin = New System.Windows.Forms.Padding(6, 3, 3, 3)
        Me.ChUsePagePallet.Name = "ChUsePagePallet"
        Me.ChUsePagePallet.Size = New System.Drawing.Size(84, 22)
        Me.ChUsePagePallet.TabIndex = 41
        Me.ChUsePagePallet.Tag = ""
        Me.ChUsePagePallet.Text = "Pallet run"
        Me.ChUsePagePallet.UseVisualStyleBackColor = True
        '
        'ChUsePageMulti
        '
        Me.ChUsePageMulti.AutoSize = True
        Me.ChUsePageMulti.Checked = True
        Me.ChUsePageMulti.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChUsePageMulti.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChUsePageMulti.ForeColor = System.Drawing.Color.White
        Me.ChUsePageMulti.Location = New System.Drawing.Point(9, 55)
        Me.ChUsePageMulti.Margin = New System.Windows.Forms.Padding(6, 3, 3, 3)
        Me.ChUsePageMulti.Name = "ChUsePageMulti"
        Me.ChUsePageMulti.Size = New System.Drawing.Size(100, 22)
        Me.ChUsePageMulti.TabIndex = 40
        Me.ChUsePageMulti.Tag = ""
        Me.ChUsePageMulti.Text = "Multiple run"
        Me.ChUsePageMulti.UseVisualStyleBackColor = True
        '
        'ChUsePageSingle
        '
        Me.ChUsePageSingle.AutoSize = True
        Me.ChUsePageSingle.Checked = True
        Me.ChUsePageSingle.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChUsePageSingle.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChUsePageSingle.ForeColor = System.Drawing.Color.White
        Me.ChUsePageSingle.Location = New System.Drawing.Point(9, 27)
        Me.ChUsePageSingle.Margin = New System.Windows.Forms.Padding(6, 3, 3, 3)
        Me.ChUsePageSingle.Name = "ChUsePageSingle"
        Me.ChUsePageSingle.Size = New System.Drawing.Size(86, 22)
        Me.ChUsePageSingle.TabIndex = 39
        Me.ChUsePageSingle.Tag = ""
        Me.ChUsePageSingle.Text = "Single run"
        Me.ChUsePageSingle.UseVisualStyleBackColor = True
        '
        'chk_AufBarCodeFokusSetzen
        '
        Me.chk_AufBarCodeFokusSetzen.AutoSize = True
        Me.chk_AufBarCodeFokusSetzen.Checked = True
        Me.chk_AufBarCodeFokusSetzen.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chk_AufBarCodeFokusSetzen.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chk_AufBarCodeFokusSetzen.ForeColor = System.Drawing.Color.White
        Me.chk_AufBarCodeFokusSetzen.Location = New System.Drawing.Point(9, 27)
        Me.chk_AufBarCodeFokusSetzen.Margin = New System.Windows.Forms.Padding(6, 3, 3, 3)
        Me.chk_AufBarCodeFokusSetzen.Name = "chk_AufBarCodeFokusSetzen"
        Me.chk_AufBarCodeFokusSetzen.Size = New System.Drawing.Size(327, 22)
        Me.chk_AufBarCodeFokusSetzen.TabIndex = 22
        Me.chk_AufBarCodeFokusSetzen.Text = "Fokus immer nach jedem Lauf auf Bar Code setzen"
        Me.chk_AufBarCodeFokusSetzen.UseVisualStyleBackColor = True
        '
        'chk_BestaetigungBeiPPStartMitBCOhneBestaetigungMehrfachlauf
        '
        Me.chk_BestaetigungBeiPPStartMitBCOhneBestaetigungMehrfachlauf.AutoSize = True
        Me.chk_BestaetigungBeiPPStartMitBCOhneBestaetigungMehrfachlauf.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chk_BestaetigungBeiPPStartMitBCOhneBestaetigungMehrfachlauf.ForeColor = System.Drawing.Color.White
        Me.chk_BestaetigungBeiPPStartMitBCOhneBestaetigungMehrfachlauf.Location = New System.Drawing.Point(9, 108)
        Me.chk_BestaetigungBeiPPStartMitBCOhneBestaetigungMehrfachlauf.Name = "chk_BestaetigungBeiPPStartMitBCOhneBestaetigungMehrfachlauf"
        Me.chk_BestaetigungBeiPPStartMitBCOhneBestaetigungMehrfachlauf.Size = New System.Drawing.Size(338, 22)
        Me.chk_BestaetigungBeiPPStartMitBCOhneBestaetigungMehrfachlauf.TabIndex = 3
        Me.chk_BestaetigungBeiPPStartMitBCOhneBestaetigungMehrfachlauf.Text = "Programmstart mit Bar Code leser ohne Bestätigung"
        Me.chk_BestaetigungBeiPPStartMitBCOhneBestaetigungMehrfachlauf.UseVisualStyleBackColor = True
        '
        'lbl_S2
        '
        Me.lbl_S2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_S2.AutoSize = True
        Me.lbl_S2.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_S2.ForeColor = System.Drawing.Color.White
        Me.lbl_S2.Location = New System.Drawing.Point(551, 57)
        Me.lbl_S2.Name = "lbl_S2"
        Me.lbl_S2.Size = New System.Drawing.Size(22, 18)
        Me.lbl_S2.TabIndex = 25
        Me.lbl_S2.Text = "(s)"
        '
        'lbl_s
        '
        Me.lbl_s.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_s.AutoSize = True
        Me.lbl_s.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_s.ForeColor = System.Drawing.Color.White
        Me.lbl_s.Location = New System.Drawing.Point(551, 142)
        Me.lbl_s.Name = "lbl_s"
        Me.lbl_s.Size = New System.Drawing.Size(22, 18)
        Me.lbl_s.TabIndex = 30
        Me.lbl_s.Text = "(s)"
        '
        'chk_BildBeiBCAnzeigen
        '
        Me.chk_BildBeiBCAnzeigen.AutoSize = True
        Me.chk_BildBeiBCAnzeigen.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chk_BildBeiBCAnzeigen.ForeColor = System.Drawing.Color.White
        Me.chk_BildBeiBCAnzeigen.Location = New System.Drawing.Point(9, 111)
        Me.chk_BildBeiBCAnzeigen.Margin = New System.Windows.Forms.Padding(6, 3, 3, 3)
        Me.chk_BildBeiBCAnzeigen.Name = "chk_BildBeiBCAnzeigen"
        Me.chk_BildBeiBCAnzeigen.Size = New System.Drawing.Size(274, 22)
        Me.chk_BildBeiBCAnzeigen.TabIndex = 27
        Me.chk_BildBeiBCAnzeigen.Text = "Bild beim Start mit Barcodeleser Anzeigen"
        Me.chk_BildBeiBCAnzeigen.UseVisualStyleBackColor = True
        '
        'txtVerzoegerungszeitBeiBCStart
        '
        Me.txtVerzoegerungszeitBeiBCStart.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtVerzoegerungszeitBeiBCStart.BackColor = System.Drawing.Color.FromArgb(CType(CType(63, Byte), Integer), CType(CType(83, Byte), Integer), CType(CType(90, Byte), Integer))
        Me.txtVerzoegerungszeitBeiBCStart.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtVerzoegerungszeitBeiBCStart.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtVerzoegerungszeitBeiBCStart.ForeColor = System.Drawing.Color.White
        Me.txtVerzoegerungszeitBeiBCStart.Location = New System.Drawing.Point(499, 57)
        Me.txtVerzoegerungszeitBeiBCStart.Name = "txtVerzoegerungszeitBeiBCStart"
        Me.txtVerzoegerungszeitBeiBCStart.Size = New System.Drawing.Size(46, 18)
        Me.txtVerzoegerungszeitBeiBCStart.TabIndex = 24
        Me.txtVerzoegerungszeitBeiBCStart.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tbx_AnzeigeDauerBeiBarcodestart
        '
        Me.tbx_AnzeigeDauerBeiBarcodestart.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbx_AnzeigeDauerBeiBarcodestart.BackColor = System.Drawing.Color.FromArgb(CType(CType(63, Byte), Integer), CType(CType(83, Byte), Integer), CType(CType(90, Byte), Integer))
        Me.tbx_AnzeigeDauerBeiBarcodestart.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.tbx_AnzeigeDauerBeiBarcodestart.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbx_AnzeigeDauerBeiBarcodestart.ForeColor = System.Drawing.Color.White
        Me.tbx_AnzeigeDauerBeiBarcodestart.Location = New System.Drawing.Point(499, 141)
        Me.tbx_AnzeigeDauerBeiBarcodestart.Name = "tbx_AnzeigeDauerBeiBarcodestart"
        Me.tbx_AnzeigeDauerBeiBarcodestart.Size = New System.Drawing.Size(46, 18)
        Me.tbx_AnzeigeDauerBeiBarcodestart.TabIndex = 29
        Me.tbx_AnzeigeDauerBeiBarcodestart.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblVerzoegerungszeitBeiBCStart
        '
        Me.lblVerzoegerungszeitBeiBCStart.AutoSize = True
        Me.lblVerzoegerungszeitBeiBCStart.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVerzoegerungszeitBeiBCStart.ForeColor = System.Drawing.Color.White
        Me.lblVerzoegerungszeitBeiBCStart.Location = New System.Drawing.Point(6, 55)
        Me.lblVerzoegerungszeitBeiBCStart.Margin = New System.Windows.Forms.Padding(3)
        Me.lblVerzoegerungszeitBeiBCStart.Name = "lblVerzoegerungszeitBeiBCStart"
        Me.lblVerzoegerungszeitBeiBCStart.Size = New System.Drawing.Size(372, 18)
        Me.lblVerzoegerungszeitBeiBCStart.TabIndex = 23
        Me.lblVerzoegerungszeitBeiBCStart.Text = "Verzoegerungszeit beim Programmstart mit Barcode Scanner"
        Me.lblVerzoegerungszeitBeiBCStart.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_VerzuegerungszeitStartBarcode
        '
        Me.lbl_VerzuegerungszeitStartBarcode.AutoSize = True
        Me.lbl_VerzuegerungszeitStartBarcode.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_VerzuegerungszeitStartBarcode.ForeColor = System.Drawing.Color.White
        Me.lbl_VerzuegerungszeitStartBarcode.Location = New System.Drawing.Point(24, 139)
        Me.lbl_VerzuegerungszeitStartBarcode.Margin = New System.Windows.Forms.Padding(21, 3, 3, 3)
        Me.lbl_VerzuegerungszeitStartBarcode.Name = "lbl_VerzuegerungszeitStartBarcode"
        Me.lbl_VerzuegerungszeitStartBarcode.Size = New System.Drawing.Size(308, 18)
        Me.lbl_VerzuegerungszeitStartBarcode.TabIndex = 28
        Me.lbl_VerzuegerungszeitStartBarcode.Text = "Dauer der Bildanzeige nach Start mit BarcodeLeser"
        Me.lbl_VerzuegerungszeitStartBarcode.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chk_BarCodeImmerWaehlbar
        '
        Me.chk_BarCodeImmerWaehlbar.AutoSize = True
        Me.chk_BarCodeImmerWaehlbar.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chk_BarCodeImmerWaehlbar.ForeColor = System.Drawing.Color.White
        Me.chk_BarCodeImmerWaehlbar.Location = New System.Drawing.Point(9, 83)
        Me.chk_BarCodeImmerWaehlbar.Margin = New System.Windows.Forms.Padding(6, 3, 3, 3)
        Me.chk_BarCodeImmerWaehlbar.Name = "chk_BarCodeImmerWaehlbar"
        Me.chk_BarCodeImmerWaehlbar.Size = New System.Drawing.Size(176, 22)
        Me.chk_BarCodeImmerWaehlbar.TabIndex = 26
        Me.chk_BarCodeImmerWaehlbar.Text = "Bar Code immer Wählbar"
        Me.chk_BarCodeImmerWaehlbar.UseVisualStyleBackColor = True
        '
        'chkMehrfachlauf
        '
        Me.chkMehrfachlauf.AutoSize = True
        Me.chkMehrfachlauf.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkMehrfachlauf.ForeColor = System.Drawing.Color.White
        Me.chkMehrfachlauf.Location = New System.Drawing.Point(9, 28)
        Me.chkMehrfachlauf.Name = "chkMehrfachlauf"
        Me.chkMehrfachlauf.Size = New System.Drawing.Size(106, 22)
        Me.chkMehrfachlauf.TabIndex = 1
        Me.chkMehrfachlauf.Text = "Mehrfachlauf"
        Me.chkMehrfachlauf.UseVisualStyleBackColor = True
        '
        'chkEinzelllauf
        '
        Me.chkEinzelllauf.AutoSize = True
        Me.chkEinzelllauf.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkEinzelllauf.ForeColor = System.Drawing.Color.White
        Me.chkEinzelllauf.Location = New System.Drawing.Point(9, 28)
        Me.chkEinzelllauf.Name = "chkEinzelllauf"
        Me.chkEinzelllauf.Size = New System.Drawing.Size(86, 22)
        Me.chkEinzelllauf.TabIndex = 1
        Me.chkEinzelllauf.Text = "Einzelllauf"
        Me.chkEinzelllauf.UseVisualStyleBackColor = True
        '
        'grpBarcode
        '
        Me.grpBarcode.Controls.Add(Me.TbBarcodeStartFile)
        Me.grpBarcode.Controls.Add(Me.chkActivateLastStatus)
        Me.grpBarcode.Controls.Add(Me.chkStartBarcodeReadingByHand)
        Me.grpBarcode.Controls.Add(Me.butSetFile)
        Me.grpBarcode.Controls.Add(Me.chkReadBarcodeFromFile)
        Me.grpBarcode.Controls.Add(Me.butTrennmusterDefinieren)
        Me.grpBarcode.Controls.Add(Me.lblVerzoegerungszeitBeiBCStart)
        Me.grpBarcode.Controls.Add(Me.ChkUseSplittPattern)
        Me.grpBarcode.Controls.Add(Me.chk_BarCodeImmerWaehlbar)
        Me.grpBarcode.Controls.Add(Me.lbl_VerzuegerungszeitStartBarcode)
        Me.grpBarcode.Controls.Add(Me.tbx_AnzeigeDauerBeiBarcodestart)
        Me.grpBarcode.Controls.Add(Me.txtVerzoegerungszeitBeiBCStart)
        Me.grpBarcode.Controls.Add(Me.chk_BildBeiBCAnzeigen)
        Me.grpBarcode.Controls.Add(Me.chk_AufBarCodeFokusSetzen)
        Me.grpBarcode.Controls.Add(Me.lbl_s)
        Me.grpBarcode.Controls.Add(Me.lbl_S2)
        Me.grpBarcode.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpBarcode.Font = New System.Drawing.Font("Open Sans", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpBarcode.ForeColor = System.Drawing.Color.White
        Me.grpBarcode.Location = New System.Drawing.Point(588, 3)
        Me.grpBarcode.Name = "grpBarcode"
        Me.grpBarcode.Size = New System.Drawing.Size(579, 456)
        Me.grpBarcode.TabIndex = 22
        Me.grpBarcode.TabStop = False
        Me.grpBarcode.Text = "Barcode"
        '
        'TbBarcodeStartFile
        '
        Me.TbBarcodeStartFile.BackColor = System.Drawing.Color.FromArgb(CType(CType(27, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.TbBarcodeStartFile.BorderColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(151, Byte), Integer), CType(CType(186, Byte), Integer))
        Me.TbBarcodeStartFile.BorderDisabledColor = System.Drawing.Color.FromArgb(CType(CType(63, Byte), Integer), CType(CType(83, Byte), Integer), CType(CType(90, Byte), Integer))
        Me.TbBarcodeStartFile.BorderSize = 1
        Me.TbBarcodeStartFile.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TbBarcodeStartFile.Font = New System.Drawing.Font("Open Sans", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TbBarcodeStartFile.ForeColor = System.Drawing.Color.White
        Me.TbBarcodeStartFile.Hint = Nothing
        Me.TbBarcodeStartFile.Location = New System.Drawing.Point(28, 345)
        Me.TbBarcodeStartFile.Margin = New System.Windows.Forms.Padding(24, 3, 3, 3)
        Me.TbBarcodeStartFile.Name = "TbBarcodeStartFile"
        Me.TbBarcodeStartFile.Size = New System.Drawing.Size(545, 24)
        Me.TbBarcodeStartFile.TabIndex = 35
        '
        'chkActivateLastStatus
        '
        Me.chkActivateLastStatus.AutoSize = True
        Me.chkActivateLastStatus.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkActivateLastStatus.ForeColor = System.Drawing.Color.White
        Me.chkActivateLastStatus.Location = New System.Drawing.Point(24, 375)
        Me.chkActivateLastStatus.Margin = New System.Windows.Forms.Padding(21, 3, 3, 3)
        Me.chkActivateLastStatus.Name = "chkActivateLastStatus"
        Me.chkActivateLastStatus.Size = New System.Drawing.Size(267, 22)
        Me.chkActivateLastStatus.TabIndex = 36
        Me.chkActivateLastStatus.Text = "Aktiviere letzten BC Status automatisch_"
        Me.chkActivateLastStatus.UseVisualStyleBackColor = True
        '
        'chkStartBarcodeReadingByHand
        '
        Me.chkStartBarcodeReadingByHand.AutoSize = True
        Me.chkStartBarcodeReadingByHand.Enabled = False
        Me.chkStartBarcodeReadingByHand.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkStartBarcodeReadingByHand.ForeColor = System.Drawing.Color.White
        Me.chkStartBarcodeReadingByHand.Location = New System.Drawing.Point(24, 403)
        Me.chkStartBarcodeReadingByHand.Margin = New System.Windows.Forms.Padding(21, 3, 3, 3)
        Me.chkStartBarcodeReadingByHand.Name = "chkStartBarcodeReadingByHand"
        Me.chkStartBarcodeReadingByHand.Size = New System.Drawing.Size(222, 22)
        Me.chkStartBarcodeReadingByHand.TabIndex = 37
        Me.chkStartBarcodeReadingByHand.Text = "Start Bar Code Reading by hand_"
        Me.chkStartBarcodeReadingByHand.UseVisualStyleBackColor = True
        '
        'butSetFile
        '
        Me.butSetFile.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butSetFile.Enabled = False
        Me.butSetFile.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(98, Byte), Integer), CType(CType(156, Byte), Integer), CType(CType(86, Byte), Integer))
        Me.butSetFile.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.butSetFile.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butSetFile.ForeColor = System.Drawing.Color.White
        Me.butSetFile.Location = New System.Drawing.Point(429, 308)
        Me.butSetFile.Margin = New System.Windows.Forms.Padding(3, 9, 3, 3)
        Me.butSetFile.Name = "butSetFile"
        Me.butSetFile.Size = New System.Drawing.Size(143, 31)
        Me.butSetFile.TabIndex = 34
        Me.butSetFile.Text = "Set File_"
        Me.butSetFile.UseVisualStyleBackColor = True
        '
        'chkReadBarcodeFromFile
        '
        Me.chkReadBarcodeFromFile.AutoSize = True
        Me.chkReadBarcodeFromFile.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkReadBarcodeFromFile.ForeColor = System.Drawing.Color.White
        Me.chkReadBarcodeFromFile.Location = New System.Drawing.Point(9, 313)
        Me.chkReadBarcodeFromFile.Margin = New System.Windows.Forms.Padding(6, 3, 3, 3)
        Me.chkReadBarcodeFromFile.Name = "chkReadBarcodeFromFile"
        Me.chkReadBarcodeFromFile.Size = New System.Drawing.Size(164, 22)
        Me.chkReadBarcodeFromFile.TabIndex = 33
        Me.chkReadBarcodeFromFile.Text = "ReadBarcodeFromFile_"
        Me.chkReadBarcodeFromFile.UseVisualStyleBackColor = True
        '
        'butTrennmusterDefinieren
        '
        Me.butTrennmusterDefinieren.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butTrennmusterDefinieren.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(98, Byte), Integer), CType(CType(156, Byte), Integer), CType(CType(86, Byte), Integer))
        Me.butTrennmusterDefinieren.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.butTrennmusterDefinieren.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butTrennmusterDefinieren.ForeColor = System.Drawing.Color.White
        Me.butTrennmusterDefinieren.Location = New System.Drawing.Point(429, 235)
        Me.butTrennmusterDefinieren.Margin = New System.Windows.Forms.Padding(3, 9, 3, 3)
        Me.butTrennmusterDefinieren.Name = "butTrennmusterDefinieren"
        Me.butTrennmusterDefinieren.Size = New System.Drawing.Size(143, 31)
        Me.butTrennmusterDefinieren.TabIndex = 32
        Me.butTrennmusterDefinieren.Text = "MusterDefinieren_"
        Me.butTrennmusterDefinieren.UseVisualStyleBackColor = True
        '
        'ChkUseSplittPattern
        '
        Me.ChkUseSplittPattern.AutoSize = True
        Me.ChkUseSplittPattern.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkUseSplittPattern.ForeColor = System.Drawing.Color.White
        Me.ChkUseSplittPattern.Location = New System.Drawing.Point(9, 240)
        Me.ChkUseSplittPattern.Margin = New System.Windows.Forms.Padding(6, 3, 3, 3)
        Me.ChkUseSplittPattern.Name = "ChkUseSplittPattern"
        Me.ChkUseSplittPattern.Size = New System.Drawing.Size(175, 22)
        Me.ChkUseSplittPattern.TabIndex = 31
        Me.ChkUseSplittPattern.Text = "Trennmuster verwenden"
        Me.ChkUseSplittPattern.UseVisualStyleBackColor = True
        '
        'tabsEinstellungen
        '
        Me.TlpSettings.SetColumnSpan(Me.tabsEinstellungen, 6)
        Me.tabsEinstellungen.Controls.Add(Me.tabAllgemein)
        Me.tabsEinstellungen.Controls.Add(Me.TabPcd)
        Me.tabsEinstellungen.Controls.Add(Me.tabEinzellauf)
        Me.tabsEinstellungen.Controls.Add(Me.tabMehrfachlauf)
        Me.tabsEinstellungen.Controls.Add(Me.tabPalettenlauf)
        Me.tabsEinstellungen.Controls.Add(Me.TabAddOns)
        Me.tabsEinstellungen.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabsEinstellungen.DrawMode = System.Windows.Forms.TabDrawMode.OwnerDrawFixed
        Me.tabsEinstellungen.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tabsEinstellungen.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.tabsEinstellungen.ItemSize = New System.Drawing.Size(180, 25)
        Me.tabsEinstellungen.Location = New System.Drawing.Point(0, 35)
        Me.tabsEinstellungen.Margin = New System.Windows.Forms.Padding(0)
        Me.tabsEinstellungen.Name = "tabsEinstellungen"
        Me.tabsEinstellungen.Padding = New System.Drawing.Point(0, 0)
        Me.tabsEinstellungen.SelectedIndex = 0
        Me.tabsEinstellungen.Size = New System.Drawing.Size(1184, 671)
        Me.tabsEinstellungen.SizeMode = System.Windows.Forms.TabSizeMode.Fixed
        Me.tabsEinstellungen.TabIndex = 26
        '
        'tabAllgemein
        '
        Me.tabAllgemein.BackColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(46, Byte), Integer), CType(CType(53, Byte), Integer))
        Me.tabAllgemein.Controls.Add(Me.TlpGeneral)
        Me.tabAllgemein.Font = New System.Drawing.Font("Open Sans", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tabAllgemein.ForeColor = System.Drawing.Color.White
        Me.tabAllgemein.Location = New System.Drawing.Point(4, 29)
        Me.tabAllgemein.Name = "tabAllgemein"
        Me.tabAllgemein.Padding = New System.Windows.Forms.Padding(3)
        Me.tabAllgemein.Size = New System.Drawing.Size(1176, 638)
        Me.tabAllgemein.TabIndex = 0
        Me.tabAllgemein.Text = "Allgemein"
        '
        'TlpGeneral
        '
        Me.TlpGeneral.ColumnCount = 2
        Me.TlpGeneral.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TlpGeneral.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TlpGeneral.Controls.Add(Me.GbSettingsLocation, 0, 1)
        Me.TlpGeneral.Controls.Add(Me.grb_Anwendung, 0, 0)
        Me.TlpGeneral.Controls.Add(Me.grpBarcode, 1, 0)
        Me.TlpGeneral.Controls.Add(Me.GbUseOptions, 1, 1)
        Me.TlpGeneral.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TlpGeneral.Location = New System.Drawing.Point(3, 3)
        Me.TlpGeneral.Name = "TlpGeneral"
        Me.TlpGeneral.RowCount = 2
        Me.TlpGeneral.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TlpGeneral.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 170.0!))
        Me.TlpGeneral.Size = New System.Drawing.Size(1170, 632)
        Me.TlpGeneral.TabIndex = 48
        '
        'GbUseOptions
        '
        Me.GbUseOptions.Controls.Add(Me.ChUsePageAddOns)
        Me.GbUseOptions.Controls.Add(Me.ChUsePageSingle)
        Me.GbUseOptions.Controls.Add(Me.ChUsePagePallet)
        Me.GbUseOptions.Controls.Add(Me.ChUsePageMulti)
        Me.GbUseOptions.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GbUseOptions.Font = New System.Drawing.Font("Open Sans", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GbUseOptions.ForeColor = System.Drawing.Color.White
        Me.GbUseOptions.Location = New System.Drawing.Point(588, 465)
        Me.GbUseOptions.Name = "GbUseOptions"
        Me.GbUseOptions.Size = New System.Drawing.Size(579, 164)
        Me.GbUseOptions.TabIndex = 38
        Me.GbUseOptions.TabStop = False
        Me.GbUseOptions.Text = "Enable/disable options"
        '
        'TabPcd
        '
        Me.TabPcd.BackColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(46, Byte), Integer), CType(CType(53, Byte), Integer))
        Me.TabPcd.Controls.Add(Me.PanPcd)
        Me.TabPcd.Font = New System.Drawing.Font("Open Sans", 12.0!)
        Me.TabPcd.Location = New System.Drawing.Point(4, 29)
        Me.TabPcd.Name = "TabPcd"
        Me.TabPcd.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPcd.Size = New System.Drawing.Size(1176, 638)
        Me.TabPcd.TabIndex = 5
        Me.TabPcd.Text = "PC-DMIS"
        '
        'PanPcd
        '
        Me.PanPcd.Controls.Add(Me.grb_PCDMIS)
        Me.PanPcd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanPcd.Location = New System.Drawing.Point(3, 3)
        Me.PanPcd.Name = "PanPcd"
        Me.PanPcd.Padding = New System.Windows.Forms.Padding(3)
        Me.PanPcd.Size = New System.Drawing.Size(1170, 632)
        Me.PanPcd.TabIndex = 0
        '
        'grb_PCDMIS
        '
        Me.grb_PCDMIS.Controls.Add(Me.chkZuletztVerwendeteVariablenwertFuerJedesProgrammVorschlagen)
        Me.grb_PCDMIS.Controls.Add(Me.ChbProbeValidation)
        Me.grb_PCDMIS.Controls.Add(Me.chk_PPLogdateiSchreiben)
        Me.grb_PCDMIS.Controls.Add(Me.Tlp1)
        Me.grb_PCDMIS.Controls.Add(Me.PanName)
        Me.grb_PCDMIS.Controls.Add(Me.chk_ProgrammkopieAnlegen)
        Me.grb_PCDMIS.Controls.Add(Me.Chk_PcdAutoStart)
        Me.grb_PCDMIS.Controls.Add(Me.chk_Unsichtbar)
        Me.grb_PCDMIS.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grb_PCDMIS.Font = New System.Drawing.Font("Open Sans", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grb_PCDMIS.ForeColor = System.Drawing.Color.White
        Me.grb_PCDMIS.Location = New System.Drawing.Point(3, 3)
        Me.grb_PCDMIS.Name = "grb_PCDMIS"
        Me.grb_PCDMIS.Size = New System.Drawing.Size(1164, 626)
        Me.grb_PCDMIS.TabIndex = 0
        Me.grb_PCDMIS.TabStop = False
        Me.grb_PCDMIS.Text = "PC-DMIS"
        '
        'chkZuletztVerwendeteVariablenwertFuerJedesProgrammVorschlagen
        '
        Me.chkZuletztVerwendeteVariablenwertFuerJedesProgrammVorschlagen.AutoSize = True
        Me.chkZuletztVerwendeteVariablenwertFuerJedesProgrammVorschlagen.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkZuletztVerwendeteVariablenwertFuerJedesProgrammVorschlagen.ForeColor = System.Drawing.Color.White
        Me.chkZuletztVerwendeteVariablenwertFuerJedesProgrammVorschlagen.Location = New System.Drawing.Point(9, 139)
        Me.chkZuletztVerwendeteVariablenwertFuerJedesProgrammVorschlagen.Margin = New System.Windows.Forms.Padding(6, 3, 3, 3)
        Me.chkZuletztVerwendeteVariablenwertFuerJedesProgrammVorschlagen.Name = "chkZuletztVerwendeteVariablenwertFuerJedesProgrammVorschlagen"
        Me.chkZuletztVerwendeteVariablenwertFuerJedesProgrammVorschlagen.Size = New System.Drawing.Size(436, 22)
        Me.chkZuletztVerwendeteVariablenwertFuerJedesProgrammVorschlagen.TabIndex = 4
        Me.chkZuletztVerwendeteVariablenwertFuerJedesProgrammVorschlagen.Text = "Zuletzt Verwendete Variablenwert Fuer Jedes Programm Vorschlagen"
        Me.chkZuletztVerwendeteVariablenwertFuerJedesProgrammVorschlagen.UseVisualStyleBackColor = True
        '
        'ChbProbeValidation
        '
        Me.ChbProbeValidation.AutoSize = True
        Me.ChbProbeValidation.Checked = True
        Me.ChbProbeValidation.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChbProbeValidation.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChbProbeValidation.ForeColor = System.Drawing.Color.White
        Me.ChbProbeValidation.Location = New System.Drawing.Point(9, 111)
        Me.ChbProbeValidation.Margin = New System.Windows.Forms.Padding(6, 3, 3, 3)
        Me.ChbProbeValidation.Name = "ChbProbeValidation"
        Me.ChbProbeValidation.Size = New System.Drawing.Size(146, 22)
        Me.ChbProbeValidation.TabIndex = 3
        Me.ChbProbeValidation.Text = "Tasterüberwachung"
        Me.ChbProbeValidation.UseVisualStyleBackColor = True
        '
        'chk_PPLogdateiSchreiben
        '
        Me.chk_PPLogdateiSchreiben.AutoSize = True
        Me.chk_PPLogdateiSchreiben.Checked = True
        Me.chk_PPLogdateiSchreiben.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chk_PPLogdateiSchreiben.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chk_PPLogdateiSchreiben.ForeColor = System.Drawing.Color.White
        Me.chk_PPLogdateiSchreiben.Location = New System.Drawing.Point(9, 83)
        Me.chk_PPLogdateiSchreiben.Margin = New System.Windows.Forms.Padding(6, 3, 3, 3)
        Me.chk_PPLogdateiSchreiben.Name = "chk_PPLogdateiSchreiben"
        Me.chk_PPLogdateiSchreiben.Size = New System.Drawing.Size(118, 22)
        Me.chk_PPLogdateiSchreiben.TabIndex = 3
        Me.chk_PPLogdateiSchreiben.Text = "Logdatei für pp"
        Me.chk_PPLogdateiSchreiben.UseVisualStyleBackColor = True
        '
        'Tlp1
        '
        Me.Tlp1.ColumnCount = 3
        Me.Tlp1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.Tlp1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.Tlp1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 165.0!))
        Me.Tlp1.Controls.Add(Me.lblWarningLimit, 0, 0)
        Me.Tlp1.Controls.Add(Me.lblShutDownCounter, 0, 1)
        Me.Tlp1.Controls.Add(Me.lblTimes2, 2, 2)
        Me.Tlp1.Controls.Add(Me.lblWarningLimitUnit, 2, 0)
        Me.Tlp1.Controls.Add(Me.lblTimes, 2, 1)
        Me.Tlp1.Controls.Add(Me.lblWaitTimeOnStartPCDMIS, 0, 2)
        Me.Tlp1.Controls.Add(Me.tbxWarningLimit, 1, 0)
        Me.Tlp1.Controls.Add(Me.tbxWaitTimeOnStartPCDMIS, 1, 2)
        Me.Tlp1.Controls.Add(Me.tbxShutDownCounter, 1, 1)
        Me.Tlp1.Controls.Add(Me.LbCancelTraceField, 0, 3)
        Me.Tlp1.Controls.Add(Me.TbCancelTraceField, 1, 3)
        Me.Tlp1.Location = New System.Drawing.Point(6, 167)
        Me.Tlp1.Name = "Tlp1"
        Me.Tlp1.RowCount = 4
        Me.Tlp1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.Tlp1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.Tlp1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.Tlp1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.Tlp1.Size = New System.Drawing.Size(673, 120)
        Me.Tlp1.TabIndex = 70
        '
        'lblWarningLimit
        '
        Me.lblWarningLimit.AutoSize = True
        Me.lblWarningLimit.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWarningLimit.ForeColor = System.Drawing.Color.White
        Me.lblWarningLimit.Location = New System.Drawing.Point(3, 3)
        Me.lblWarningLimit.Margin = New System.Windows.Forms.Padding(3)
        Me.lblWarningLimit.Name = "lblWarningLimit"
        Me.lblWarningLimit.Size = New System.Drawing.Size(93, 18)
        Me.lblWarningLimit.TabIndex = 5
        Me.lblWarningLimit.Text = "Warning limit_"
        '
        'lblShutDownCounter
        '
        Me.lblShutDownCounter.AutoSize = True
        Me.lblShutDownCounter.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblShutDownCounter.ForeColor = System.Drawing.Color.White
        Me.lblShutDownCounter.Location = New System.Drawing.Point(3, 33)
        Me.lblShutDownCounter.Margin = New System.Windows.Forms.Padding(3)
        Me.lblShutDownCounter.Name = "lblShutDownCounter"
        Me.lblShutDownCounter.Size = New System.Drawing.Size(132, 18)
        Me.lblShutDownCounter.TabIndex = 8
        Me.lblShutDownCounter.Text = "Shut Down Counter_"
        '
        'lblTimes2
        '
        Me.lblTimes2.AutoSize = True
        Me.lblTimes2.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTimes2.ForeColor = System.Drawing.Color.White
        Me.lblTimes2.Location = New System.Drawing.Point(511, 63)
        Me.lblTimes2.Margin = New System.Windows.Forms.Padding(3)
        Me.lblTimes2.Name = "lblTimes2"
        Me.lblTimes2.Size = New System.Drawing.Size(22, 18)
        Me.lblTimes2.TabIndex = 13
        Me.lblTimes2.Text = "(s)"
        '
        'lblWarningLimitUnit
        '
        Me.lblWarningLimitUnit.AutoSize = True
        Me.lblWarningLimitUnit.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWarningLimitUnit.ForeColor = System.Drawing.Color.White
        Me.lblWarningLimitUnit.Location = New System.Drawing.Point(511, 3)
        Me.lblWarningLimitUnit.Margin = New System.Windows.Forms.Padding(3)
        Me.lblWarningLimitUnit.Name = "lblWarningLimitUnit"
        Me.lblWarningLimitUnit.Size = New System.Drawing.Size(19, 18)
        Me.lblWarningLimitUnit.TabIndex = 7
        Me.lblWarningLimitUnit.Text = "%"
        '
        'lblTimes
        '
        Me.lblTimes.AutoSize = True
        Me.lblTimes.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTimes.ForeColor = System.Drawing.Color.White
        Me.lblTimes.Location = New System.Drawing.Point(511, 33)
        Me.lblTimes.Margin = New System.Windows.Forms.Padding(3)
        Me.lblTimes.Name = "lblTimes"
        Me.lblTimes.Size = New System.Drawing.Size(22, 18)
        Me.lblTimes.TabIndex = 10
        Me.lblTimes.Text = "X_"
        '
        'lblWaitTimeOnStartPCDMIS
        '
        Me.lblWaitTimeOnStartPCDMIS.AutoSize = True
        Me.lblWaitTimeOnStartPCDMIS.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWaitTimeOnStartPCDMIS.ForeColor = System.Drawing.Color.White
        Me.lblWaitTimeOnStartPCDMIS.Location = New System.Drawing.Point(3, 63)
        Me.lblWaitTimeOnStartPCDMIS.Margin = New System.Windows.Forms.Padding(3)
        Me.lblWaitTimeOnStartPCDMIS.Name = "lblWaitTimeOnStartPCDMIS"
        Me.lblWaitTimeOnStartPCDMIS.Size = New System.Drawing.Size(165, 18)
        Me.lblWaitTimeOnStartPCDMIS.TabIndex = 11
        Me.lblWaitTimeOnStartPCDMIS.Text = "WaitTimeOnStartPCDMIS_"
        '
        'tbxWarningLimit
        '
        Me.tbxWarningLimit.BackColor = System.Drawing.Color.FromArgb(CType(CType(63, Byte), Integer), CType(CType(83, Byte), Integer), CType(CType(90, Byte), Integer))
        Me.tbxWarningLimit.BorderColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(151, Byte), Integer), CType(CType(186, Byte), Integer))
        Me.tbxWarningLimit.BorderDisabledColor = System.Drawing.Color.FromArgb(CType(CType(27, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.tbxWarningLimit.BorderSize = 1
        Me.tbxWarningLimit.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.tbxWarningLimit.Font = New System.Drawing.Font("Open Sans", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbxWarningLimit.ForeColor = System.Drawing.Color.White
        Me.tbxWarningLimit.Hint = "100"
        Me.tbxWarningLimit.Location = New System.Drawing.Point(431, 3)
        Me.tbxWarningLimit.Name = "tbxWarningLimit"
        Me.tbxWarningLimit.Size = New System.Drawing.Size(74, 21)
        Me.tbxWarningLimit.TabIndex = 6
        Me.tbxWarningLimit.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tbxWaitTimeOnStartPCDMIS
        '
        Me.tbxWaitTimeOnStartPCDMIS.BackColor = System.Drawing.Color.FromArgb(CType(CType(63, Byte), Integer), CType(CType(83, Byte), Integer), CType(CType(90, Byte), Integer))
        Me.tbxWaitTimeOnStartPCDMIS.BorderColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(151, Byte), Integer), CType(CType(186, Byte), Integer))
        Me.tbxWaitTimeOnStartPCDMIS.BorderDisabledColor = System.Drawing.Color.FromArgb(CType(CType(27, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.tbxWaitTimeOnStartPCDMIS.BorderSize = 1
        Me.tbxWaitTimeOnStartPCDMIS.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.tbxWaitTimeOnStartPCDMIS.Font = New System.Drawing.Font("Open Sans", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbxWaitTimeOnStartPCDMIS.ForeColor = System.Drawing.Color.White
        Me.tbxWaitTimeOnStartPCDMIS.Hint = Nothing
        Me.tbxWaitTimeOnStartPCDMIS.Location = New System.Drawing.Point(431, 63)
        Me.tbxWaitTimeOnStartPCDMIS.Name = "tbxWaitTimeOnStartPCDMIS"
        Me.tbxWaitTimeOnStartPCDMIS.Size = New System.Drawing.Size(74, 21)
        Me.tbxWaitTimeOnStartPCDMIS.TabIndex = 12
        Me.tbxWaitTimeOnStartPCDMIS.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tbxShutDownCounter
        '
        Me.tbxShutDownCounter.BackColor = System.Drawing.Color.FromArgb(CType(CType(63, Byte), Integer), CType(CType(83, Byte), Integer), CType(CType(90, Byte), Integer))
        Me.tbxShutDownCounter.BorderColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(151, Byte), Integer), CType(CType(186, Byte), Integer))
        Me.tbxShutDownCounter.BorderDisabledColor = System.Drawing.Color.FromArgb(CType(CType(27, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.tbxShutDownCounter.BorderSize = 1
        Me.tbxShutDownCounter.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.tbxShutDownCounter.Font = New System.Drawing.Font("Open Sans", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbxShutDownCounter.ForeColor = System.Drawing.Color.White
        Me.tbxShutDownCounter.Hint = Nothing
        Me.tbxShutDownCounter.Location = New System.Drawing.Point(431, 33)
        Me.tbxShutDownCounter.Name = "tbxShutDownCounter"
        Me.tbxShutDownCounter.Size = New System.Drawing.Size(74, 21)
        Me.tbxShutDownCounter.TabIndex = 9
        Me.tbxShutDownCounter.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'LbCancelTraceField
        '
        Me.LbCancelTraceField.AutoSize = True
        Me.LbCancelTraceField.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LbCancelTraceField.ForeColor = System.Drawing.Color.White
        Me.LbCancelTraceField.Location = New System.Drawing.Point(3, 93)
        Me.LbCancelTraceField.Margin = New System.Windows.Forms.Padding(3)
        Me.LbCancelTraceField.Name = "LbCancelTraceField"
        Me.LbCancelTraceField.Size = New System.Drawing.Size(265, 18)
        Me.LbCancelTraceField.TabIndex = 14
        Me.LbCancelTraceField.Text = "Tracefield name for cancel of measurement"
        '
        'TbCancelTraceField
        '
        Me.TbCancelTraceField.BackColor = System.Drawing.Color.FromArgb(CType(CType(63, Byte), Integer), CType(CType(83, Byte), Integer), CType(CType(90, Byte), Integer))
        Me.TbCancelTraceField.BorderColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(151, Byte), Integer), CType(CType(186, Byte), Integer))
        Me.TbCancelTraceField.BorderDisabledColor = System.Drawing.Color.FromArgb(CType(CType(27, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.TbCancelTraceField.BorderSize = 1
        Me.TbCancelTraceField.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Tlp1.SetColumnSpan(Me.TbCancelTraceField, 2)
        Me.TbCancelTraceField.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TbCancelTraceField.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TbCancelTraceField.ForeColor = System.Drawing.Color.White
        Me.TbCancelTraceField.Hint = Nothing
        Me.TbCancelTraceField.Location = New System.Drawing.Point(431, 93)
        Me.TbCancelTraceField.Name = "TbCancelTraceField"
        Me.TbCancelTraceField.Size = New System.Drawing.Size(239, 18)
        Me.TbCancelTraceField.TabIndex = 15
        '
        'PanName
        '
        Me.PanName.Controls.Add(Me.TbRoutineKopiePath)
        Me.PanName.Controls.Add(Me.tlpName)
        Me.PanName.Controls.Add(Me.chk_ProgrammHauptAuswaehlen)
        Me.PanName.Controls.Add(Me.but_PfadSaetzen)
        Me.PanName.Location = New System.Drawing.Point(21, 321)
        Me.PanName.Margin = New System.Windows.Forms.Padding(18, 3, 3, 3)
        Me.PanName.Name = "PanName"
        Me.PanName.Size = New System.Drawing.Size(658, 122)
        Me.PanName.TabIndex = 69
        '
        'TbRoutineKopiePath
        '
        Me.TbRoutineKopiePath.BackColor = System.Drawing.Color.FromArgb(CType(CType(27, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.TbRoutineKopiePath.BorderColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(151, Byte), Integer), CType(CType(186, Byte), Integer))
        Me.TbRoutineKopiePath.BorderDisabledColor = System.Drawing.Color.FromArgb(CType(CType(63, Byte), Integer), CType(CType(83, Byte), Integer), CType(CType(90, Byte), Integer))
        Me.TbRoutineKopiePath.BorderSize = 1
        Me.TbRoutineKopiePath.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TbRoutineKopiePath.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TbRoutineKopiePath.ForeColor = System.Drawing.Color.White
        Me.TbRoutineKopiePath.Hint = "Routine path"
        Me.TbRoutineKopiePath.Location = New System.Drawing.Point(21, 46)
        Me.TbRoutineKopiePath.Margin = New System.Windows.Forms.Padding(21, 9, 3, 3)
        Me.TbRoutineKopiePath.Name = "TbRoutineKopiePath"
        Me.TbRoutineKopiePath.ReadOnly = True
        Me.TbRoutineKopiePath.Size = New System.Drawing.Size(634, 25)
        Me.TbRoutineKopiePath.TabIndex = 19
        '
        'tlpName
        '
        Me.tlpName.ColumnCount = 7
        Me.tlpName.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlpName.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 15.0!))
        Me.tlpName.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlpName.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 15.0!))
        Me.tlpName.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlpName.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 15.0!))
        Me.tlpName.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlpName.Controls.Add(Me.cbx_Name_1, 0, 0)
        Me.tlpName.Controls.Add(Me.cbx_Name_2, 2, 0)
        Me.tlpName.Controls.Add(Me.cbx_Name_3, 4, 0)
        Me.tlpName.Controls.Add(Me.cbx_Name_4, 6, 0)
        Me.tlpName.Controls.Add(Me.lbl_Bs_1, 1, 0)
        Me.tlpName.Controls.Add(Me.lbl_Bs_2, 3, 0)
        Me.tlpName.Controls.Add(Me.lbl_Bs_3, 5, 0)
        Me.tlpName.Location = New System.Drawing.Point(3, 83)
        Me.tlpName.Margin = New System.Windows.Forms.Padding(3, 15, 3, 3)
        Me.tlpName.Name = "tlpName"
        Me.tlpName.RowCount = 1
        Me.tlpName.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpName.Size = New System.Drawing.Size(652, 33)
        Me.tlpName.TabIndex = 70
        '
        'cbx_Name_1
        '
        Me.cbx_Name_1.ArrowColor = System.Drawing.Color.White
        Me.cbx_Name_1.BackColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(46, Byte), Integer), CType(CType(53, Byte), Integer))
        Me.cbx_Name_1.BorderColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(151, Byte), Integer), CType(CType(186, Byte), Integer))
        Me.cbx_Name_1.BorderFocusColor = System.Drawing.Color.FromArgb(CType(CType(27, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.cbx_Name_1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cbx_Name_1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbx_Name_1.EnableMouseScroll = True
        Me.cbx_Name_1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cbx_Name_1.Font = New System.Drawing.Font("Open Sans", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbx_Name_1.ForeColor = System.Drawing.Color.White
        Me.cbx_Name_1.FormattingEnabled = True
        Me.cbx_Name_1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.cbx_Name_1.Location = New System.Drawing.Point(3, 3)
        Me.cbx_Name_1.Name = "cbx_Name_1"
        Me.cbx_Name_1.Size = New System.Drawing.Size(145, 25)
        Me.cbx_Name_1.TabIndex = 20
        '
        'cbx_Name_2
        '
        Me.cbx_Name_2.ArrowColor = System.Drawing.Color.White
        Me.cbx_Name_2.BackColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(46, Byte), Integer), CType(CType(53, Byte), Integer))
        Me.cbx_Name_2.BorderColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(151, Byte), Integer), CType(CType(186, Byte), Integer))
        Me.cbx_Name_2.BorderFocusColor = System.Drawing.Color.FromArgb(CType(CType(27, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.cbx_Name_2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cbx_Name_2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbx_Name_2.EnableMouseScroll = True
        Me.cbx_Name_2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cbx_Name_2.Font = New System.Drawing.Font("Open Sans", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbx_Name_2.ForeColor = System.Drawing.Color.White
        Me.cbx_Name_2.FormattingEnabled = True
        Me.cbx_Name_2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.cbx_Name_2.Location = New System.Drawing.Point(169, 3)
        Me.cbx_Name_2.Name = "cbx_Name_2"
        Me.cbx_Name_2.Size = New System.Drawing.Size(145, 25)
        Me.cbx_Name_2.TabIndex = 22
        '
        'cbx_Name_3
        '
        Me.cbx_Name_3.ArrowColor = System.Drawing.Color.White
        Me.cbx_Name_3.BackColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(46, Byte), Integer), CType(CType(53, Byte), Integer))
        Me.cbx_Name_3.BorderColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(151, Byte), Integer), CType(CType(186, Byte), Integer))
        Me.cbx_Name_3.BorderFocusColor = System.Drawing.Color.FromArgb(CType(CType(27, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.cbx_Name_3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cbx_Name_3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbx_Name_3.EnableMouseScroll = True
        Me.cbx_Name_3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cbx_Name_3.Font = New System.Drawing.Font("Open Sans", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbx_Name_3.ForeColor = System.Drawing.Color.White
        Me.cbx_Name_3.FormattingEnabled = True
        Me.cbx_Name_3.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.cbx_Name_3.Location = New System.Drawing.Point(335, 3)
        Me.cbx_Name_3.Name = "cbx_Name_3"
        Me.cbx_Name_3.Size = New System.Drawing.Size(145, 25)
        Me.cbx_Name_3.TabIndex = 24
        '
        'cbx_Name_4
        '
        Me.cbx_Name_4.ArrowColor = System.Drawing.Color.White
        Me.cbx_Name_4.BackColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(46, Byte), Integer), CType(CType(53, Byte), Integer))
        Me.cbx_Name_4.BorderColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(151, Byte), Integer), CType(CType(186, Byte), Integer))
        Me.cbx_Name_4.BorderFocusColor = System.Drawing.Color.FromArgb(CType(CType(27, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.cbx_Name_4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cbx_Name_4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbx_Name_4.EnableMouseScroll = True
        Me.cbx_Name_4.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cbx_Name_4.Font = New System.Drawing.Font("Open Sans", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbx_Name_4.ForeColor = System.Drawing.Color.White
        Me.cbx_Name_4.FormattingEnabled = True
        Me.cbx_Name_4.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.cbx_Name_4.Location = New System.Drawing.Point(501, 3)
        Me.cbx_Name_4.Name = "cbx_Name_4"
        Me.cbx_Name_4.Size = New System.Drawing.Size(148, 25)
        Me.cbx_Name_4.TabIndex = 26
        '
        'lbl_Bs_1
        '
        Me.lbl_Bs_1.Font = New System.Drawing.Font("Open Sans", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Bs_1.Location = New System.Drawing.Point(154, 3)
        Me.lbl_Bs_1.Margin = New System.Windows.Forms.Padding(3)
        Me.lbl_Bs_1.Name = "lbl_Bs_1"
        Me.lbl_Bs_1.Size = New System.Drawing.Size(9, 25)
        Me.lbl_Bs_1.TabIndex = 54
        Me.lbl_Bs_1.Text = "\"
        Me.lbl_Bs_1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbl_Bs_2
        '
        Me.lbl_Bs_2.Font = New System.Drawing.Font("Open Sans", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Bs_2.Location = New System.Drawing.Point(320, 3)
        Me.lbl_Bs_2.Margin = New System.Windows.Forms.Padding(3)
        Me.lbl_Bs_2.Name = "lbl_Bs_2"
        Me.lbl_Bs_2.Size = New System.Drawing.Size(9, 25)
        Me.lbl_Bs_2.TabIndex = 23
        Me.lbl_Bs_2.Text = "\"
        Me.lbl_Bs_2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbl_Bs_3
        '
        Me.lbl_Bs_3.Font = New System.Drawing.Font("Open Sans", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Bs_3.Location = New System.Drawing.Point(486, 3)
        Me.lbl_Bs_3.Margin = New System.Windows.Forms.Padding(3)
        Me.lbl_Bs_3.Name = "lbl_Bs_3"
        Me.lbl_Bs_3.Size = New System.Drawing.Size(9, 25)
        Me.lbl_Bs_3.TabIndex = 25
        Me.lbl_Bs_3.Text = "\"
        Me.lbl_Bs_3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'chk_ProgrammHauptAuswaehlen
        '
        Me.chk_ProgrammHauptAuswaehlen.AutoSize = True
        Me.chk_ProgrammHauptAuswaehlen.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chk_ProgrammHauptAuswaehlen.ForeColor = System.Drawing.Color.White
        Me.chk_ProgrammHauptAuswaehlen.Location = New System.Drawing.Point(3, 3)
        Me.chk_ProgrammHauptAuswaehlen.Name = "chk_ProgrammHauptAuswaehlen"
        Me.chk_ProgrammHauptAuswaehlen.Size = New System.Drawing.Size(142, 22)
        Me.chk_ProgrammHauptAuswaehlen.TabIndex = 17
        Me.chk_ProgrammHauptAuswaehlen.Text = "Hauptpfad variabel"
        Me.chk_ProgrammHauptAuswaehlen.UseVisualStyleBackColor = True
        '
        'but_PfadSaetzen
        '
        Me.but_PfadSaetzen.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.but_PfadSaetzen.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(98, Byte), Integer), CType(CType(156, Byte), Integer), CType(CType(86, Byte), Integer))
        Me.but_PfadSaetzen.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.but_PfadSaetzen.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.but_PfadSaetzen.ForeColor = System.Drawing.Color.White
        Me.but_PfadSaetzen.Location = New System.Drawing.Point(492, 3)
        Me.but_PfadSaetzen.Name = "but_PfadSaetzen"
        Me.but_PfadSaetzen.Size = New System.Drawing.Size(163, 31)
        Me.but_PfadSaetzen.TabIndex = 18
        Me.but_PfadSaetzen.Text = "Speicherpfad setzen_"
        Me.but_PfadSaetzen.UseVisualStyleBackColor = True
        '
        'chk_ProgrammkopieAnlegen
        '
        Me.chk_ProgrammkopieAnlegen.AutoSize = True
        Me.chk_ProgrammkopieAnlegen.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chk_ProgrammkopieAnlegen.ForeColor = System.Drawing.Color.White
        Me.chk_ProgrammkopieAnlegen.Location = New System.Drawing.Point(9, 293)
        Me.chk_ProgrammkopieAnlegen.Margin = New System.Windows.Forms.Padding(6, 3, 3, 3)
        Me.chk_ProgrammkopieAnlegen.Name = "chk_ProgrammkopieAnlegen"
        Me.chk_ProgrammkopieAnlegen.Size = New System.Drawing.Size(275, 22)
        Me.chk_ProgrammkopieAnlegen.TabIndex = 16
        Me.chk_ProgrammkopieAnlegen.Text = "Programmkopie nach jedem Lauf anlegen"
        Me.chk_ProgrammkopieAnlegen.UseVisualStyleBackColor = True
        '
        'Chk_PcdAutoStart
        '
        Me.Chk_PcdAutoStart.AutoSize = True
        Me.Chk_PcdAutoStart.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Chk_PcdAutoStart.ForeColor = System.Drawing.Color.White
        Me.Chk_PcdAutoStart.Location = New System.Drawing.Point(9, 27)
        Me.Chk_PcdAutoStart.Margin = New System.Windows.Forms.Padding(6, 3, 3, 3)
        Me.Chk_PcdAutoStart.Name = "Chk_PcdAutoStart"
        Me.Chk_PcdAutoStart.Size = New System.Drawing.Size(149, 22)
        Me.Chk_PcdAutoStart.TabIndex = 1
        Me.Chk_PcdAutoStart.Text = "Automatisch starten"
        Me.Chk_PcdAutoStart.UseVisualStyleBackColor = True
        '
        'chk_Unsichtbar
        '
        Me.chk_Unsichtbar.AutoSize = True
        Me.chk_Unsichtbar.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chk_Unsichtbar.ForeColor = System.Drawing.Color.White
        Me.chk_Unsichtbar.Location = New System.Drawing.Point(9, 55)
        Me.chk_Unsichtbar.Margin = New System.Windows.Forms.Padding(6, 3, 3, 3)
        Me.chk_Unsichtbar.Name = "chk_Unsichtbar"
        Me.chk_Unsichtbar.Size = New System.Drawing.Size(92, 22)
        Me.chk_Unsichtbar.TabIndex = 2
        Me.chk_Unsichtbar.Text = "Unsichtbar"
        Me.chk_Unsichtbar.UseVisualStyleBackColor = True
        '
        'tabEinzellauf
        '
        Me.tabEinzellauf.BackColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(46, Byte), Integer), CType(CType(53, Byte), Integer))
        Me.tabEinzellauf.Controls.Add(Me.PanSingle)
        Me.tabEinzellauf.Font = New System.Drawing.Font("Open Sans", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tabEinzellauf.ForeColor = System.Drawing.Color.White
        Me.tabEinzellauf.Location = New System.Drawing.Point(4, 29)
        Me.tabEinzellauf.Name = "tabEinzellauf"
        Me.tabEinzellauf.Padding = New System.Windows.Forms.Padding(3)
        Me.tabEinzellauf.Size = New System.Drawing.Size(1176, 638)
        Me.tabEinzellauf.TabIndex = 1
        Me.tabEinzellauf.Text = "Einzellauf"
        '
        'PanSingle
        '
        Me.PanSingle.Controls.Add(Me.grpEinzellauf)
        Me.PanSingle.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanSingle.Location = New System.Drawing.Point(3, 3)
        Me.PanSingle.Name = "PanSingle"
        Me.PanSingle.Padding = New System.Windows.Forms.Padding(3)
        Me.PanSingle.Size = New System.Drawing.Size(1170, 632)
        Me.PanSingle.TabIndex = 20
        '
        'grpEinzellauf
        '
        Me.grpEinzellauf.Controls.Add(Me.chkBestaetigungBeiPPStartManuellOhneBestaetigungEinfachlauf)
        Me.grpEinzellauf.Controls.Add(Me.grb_LaufEinzell)
        Me.grpEinzellauf.Controls.Add(Me.chkEinzelllauf)
        Me.grpEinzellauf.Controls.Add(Me.LblConfirmMeasSingle)
        Me.grpEinzellauf.Controls.Add(Me.chkBestaetigungBeiPPStartMitBCOhneBestaetigungEinfachlauf)
        Me.grpEinzellauf.Controls.Add(Me.lblStartProgrammNameEinfachlauf)
        Me.grpEinzellauf.Controls.Add(Me.chkNachEinscannenImmerEinProgrammStartenEinfachlauf)
        Me.grpEinzellauf.Controls.Add(Me.chkNachProgrammStartRemotePanelAktivierenEinfachlauf)
        Me.grpEinzellauf.Controls.Add(Me.butProgrammSetzenEinfachlauf)
        Me.grpEinzellauf.Controls.Add(Me.chkSaveCloseProgramOptionEverytime)
        Me.grpEinzellauf.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpEinzellauf.Location = New System.Drawing.Point(3, 3)
        Me.grpEinzellauf.Name = "grpEinzellauf"
        Me.grpEinzellauf.Size = New System.Drawing.Size(1164, 626)
        Me.grpEinzellauf.TabIndex = 0
        Me.grpEinzellauf.TabStop = False
        '
        'chkBestaetigungBeiPPStartManuellOhneBestaetigungEinfachlauf
        '
        Me.chkBestaetigungBeiPPStartManuellOhneBestaetigungEinfachlauf.AutoSize = True
        Me.chkBestaetigungBeiPPStartManuellOhneBestaetigungEinfachlauf.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkBestaetigungBeiPPStartManuellOhneBestaetigungEinfachlauf.ForeColor = System.Drawing.Color.White
        Me.chkBestaetigungBeiPPStartManuellOhneBestaetigungEinfachlauf.Location = New System.Drawing.Point(24, 108)
        Me.chkBestaetigungBeiPPStartManuellOhneBestaetigungEinfachlauf.Margin = New System.Windows.Forms.Padding(21, 3, 3, 3)
        Me.chkBestaetigungBeiPPStartManuellOhneBestaetigungEinfachlauf.Name = "chkBestaetigungBeiPPStartManuellOhneBestaetigungEinfachlauf"
    End Sub

End Class
