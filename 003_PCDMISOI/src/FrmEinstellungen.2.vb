Partial Public Class FrmEinstellungen
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart3()

        Me.chkBestaetigungBeiPPStartManuellOhneBestaetigungEinfachlauf.Size = New System.Drawing.Size(125, 22)

        Me.chkBestaetigungBeiPPStartManuellOhneBestaetigungEinfachlauf.TabIndex = 4
        Me.chkBestaetigungBeiPPStartManuellOhneBestaetigungEinfachlauf.Text = "geladen manuell"
        Me.chkBestaetigungBeiPPStartManuellOhneBestaetigungEinfachlauf.UseVisualStyleBackColor = True
        '
        'grb_LaufEinzell
        '
        Me.grb_LaufEinzell.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left
        Me.grb_LaufEinzell.Controls.Add(Me.anz_AbgeschlossenMasseCritEinzel)
        Me.grb_LaufEinzell.Controls.Add(Me.lbl_PPMessungAbgeschlossenMasseCritEinzel)
        Me.grb_LaufEinzell.Controls.Add(Me.anz_AbgeschlossenMasseOOTEinzell)
        Me.grb_LaufEinzell.Controls.Add(Me.lbl_PPMessungAbgeschlossenMasseOOTEinzell)
        Me.grb_LaufEinzell.Controls.Add(Me.lbl_PPMessungAbgeschlossenEinzell)
        Me.grb_LaufEinzell.Controls.Add(Me.anz_AbgeschlossenEinzell)
        Me.grb_LaufEinzell.Font = New System.Drawing.Font("Open Sans", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grb_LaufEinzell.ForeColor = System.Drawing.Color.White
        Me.grb_LaufEinzell.Location = New System.Drawing.Point(6, 503)
        Me.grb_LaufEinzell.Name = "grb_LaufEinzell"
        Me.grb_LaufEinzell.Size = New System.Drawing.Size(564, 117)
        Me.grb_LaufEinzell.TabIndex = 10
        Me.grb_LaufEinzell.TabStop = False
        Me.grb_LaufEinzell.Text = "Farbe - Einzellauf:"
        '
        'anz_AbgeschlossenMasseCritEinzel
        '
        Me.anz_AbgeschlossenMasseCritEinzel.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.anz_AbgeschlossenMasseCritEinzel.Location = New System.Drawing.Point(24, 55)
        Me.anz_AbgeschlossenMasseCritEinzel.Margin = New System.Windows.Forms.Padding(9, 3, 9, 3)
        Me.anz_AbgeschlossenMasseCritEinzel.Name = "anz_AbgeschlossenMasseCritEinzel"
        Me.anz_AbgeschlossenMasseCritEinzel.Size = New System.Drawing.Size(22, 22)
        Me.anz_AbgeschlossenMasseCritEinzel.TabIndex = 16
        Me.anz_AbgeschlossenMasseCritEinzel.TabStop = False
        '
        'lbl_PPMessungAbgeschlossenMasseCritEinzel
        '
        Me.lbl_PPMessungAbgeschlossenMasseCritEinzel.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.lbl_PPMessungAbgeschlossenMasseCritEinzel.AutoSize = True
        Me.lbl_PPMessungAbgeschlossenMasseCritEinzel.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_PPMessungAbgeschlossenMasseCritEinzel.ForeColor = System.Drawing.Color.White
        Me.lbl_PPMessungAbgeschlossenMasseCritEinzel.Location = New System.Drawing.Point(58, 59)
        Me.lbl_PPMessungAbgeschlossenMasseCritEinzel.Name = "lbl_PPMessungAbgeschlossenMasseCritEinzel"
        Me.lbl_PPMessungAbgeschlossenMasseCritEinzel.Size = New System.Drawing.Size(109, 18)
        Me.lbl_PPMessungAbgeschlossenMasseCritEinzel.TabIndex = 12
        Me.lbl_PPMessungAbgeschlossenMasseCritEinzel.Text = "Messung Kritisch"
        Me.lbl_PPMessungAbgeschlossenMasseCritEinzel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'anz_AbgeschlossenMasseOOTEinzell
        '
        Me.anz_AbgeschlossenMasseOOTEinzell.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.anz_AbgeschlossenMasseOOTEinzell.Location = New System.Drawing.Point(24, 83)
        Me.anz_AbgeschlossenMasseOOTEinzell.Margin = New System.Windows.Forms.Padding(9, 3, 9, 3)
        Me.anz_AbgeschlossenMasseOOTEinzell.Name = "anz_AbgeschlossenMasseOOTEinzell"
        Me.anz_AbgeschlossenMasseOOTEinzell.Size = New System.Drawing.Size(22, 22)
        Me.anz_AbgeschlossenMasseOOTEinzell.TabIndex = 14
        Me.anz_AbgeschlossenMasseOOTEinzell.TabStop = False
        '
        'lbl_PPMessungAbgeschlossenMasseOOTEinzell
        '
        Me.lbl_PPMessungAbgeschlossenMasseOOTEinzell.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.lbl_PPMessungAbgeschlossenMasseOOTEinzell.AutoSize = True
        Me.lbl_PPMessungAbgeschlossenMasseOOTEinzell.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_PPMessungAbgeschlossenMasseOOTEinzell.ForeColor = System.Drawing.Color.White
        Me.lbl_PPMessungAbgeschlossenMasseOOTEinzell.Location = New System.Drawing.Point(58, 87)
        Me.lbl_PPMessungAbgeschlossenMasseOOTEinzell.Name = "lbl_PPMessungAbgeschlossenMasseOOTEinzell"
        Me.lbl_PPMessungAbgeschlossenMasseOOTEinzell.Size = New System.Drawing.Size(89, 18)
        Me.lbl_PPMessungAbgeschlossenMasseOOTEinzell.TabIndex = 13
        Me.lbl_PPMessungAbgeschlossenMasseOOTEinzell.Text = "Messung NIO"
        Me.lbl_PPMessungAbgeschlossenMasseOOTEinzell.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_PPMessungAbgeschlossenEinzell
        '
        Me.lbl_PPMessungAbgeschlossenEinzell.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.lbl_PPMessungAbgeschlossenEinzell.AutoSize = True
        Me.lbl_PPMessungAbgeschlossenEinzell.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_PPMessungAbgeschlossenEinzell.ForeColor = System.Drawing.Color.White
        Me.lbl_PPMessungAbgeschlossenEinzell.Location = New System.Drawing.Point(58, 31)
        Me.lbl_PPMessungAbgeschlossenEinzell.Name = "lbl_PPMessungAbgeschlossenEinzell"
        Me.lbl_PPMessungAbgeschlossenEinzell.Size = New System.Drawing.Size(79, 18)
        Me.lbl_PPMessungAbgeschlossenEinzell.TabIndex = 11
        Me.lbl_PPMessungAbgeschlossenEinzell.Text = "Messung IO"
        Me.lbl_PPMessungAbgeschlossenEinzell.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'anz_AbgeschlossenEinzell
        '
        Me.anz_AbgeschlossenEinzell.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.anz_AbgeschlossenEinzell.Location = New System.Drawing.Point(24, 27)
        Me.anz_AbgeschlossenEinzell.Margin = New System.Windows.Forms.Padding(9, 3, 9, 3)
        Me.anz_AbgeschlossenEinzell.Name = "anz_AbgeschlossenEinzell"
        Me.anz_AbgeschlossenEinzell.Size = New System.Drawing.Size(22, 22)
        Me.anz_AbgeschlossenEinzell.TabIndex = 7
        Me.anz_AbgeschlossenEinzell.TabStop = False
        '
        'LblConfirmMeasSingle
        '
        Me.LblConfirmMeasSingle.AutoSize = True
        Me.LblConfirmMeasSingle.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblConfirmMeasSingle.Location = New System.Drawing.Point(6, 56)
        Me.LblConfirmMeasSingle.Margin = New System.Windows.Forms.Padding(3)
        Me.LblConfirmMeasSingle.Name = "LblConfirmMeasSingle"
        Me.LblConfirmMeasSingle.Size = New System.Drawing.Size(148, 18)
        Me.LblConfirmMeasSingle.TabIndex = 2
        Me.LblConfirmMeasSingle.Text = "Messauftrag bestätigen"
        '
        'chkBestaetigungBeiPPStartMitBCOhneBestaetigungEinfachlauf
        '
        Me.chkBestaetigungBeiPPStartMitBCOhneBestaetigungEinfachlauf.AutoSize = True
        Me.chkBestaetigungBeiPPStartMitBCOhneBestaetigungEinfachlauf.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkBestaetigungBeiPPStartMitBCOhneBestaetigungEinfachlauf.ForeColor = System.Drawing.Color.White
        Me.chkBestaetigungBeiPPStartMitBCOhneBestaetigungEinfachlauf.Location = New System.Drawing.Point(24, 80)
        Me.chkBestaetigungBeiPPStartMitBCOhneBestaetigungEinfachlauf.Margin = New System.Windows.Forms.Padding(21, 3, 3, 3)
        Me.chkBestaetigungBeiPPStartMitBCOhneBestaetigungEinfachlauf.Name = "chkBestaetigungBeiPPStartMitBCOhneBestaetigungEinfachlauf"
        Me.chkBestaetigungBeiPPStartMitBCOhneBestaetigungEinfachlauf.Size = New System.Drawing.Size(200, 22)
        Me.chkBestaetigungBeiPPStartMitBCOhneBestaetigungEinfachlauf.TabIndex = 3
        Me.chkBestaetigungBeiPPStartMitBCOhneBestaetigungEinfachlauf.Text = "geladen mit Barcode Scanner"
        Me.chkBestaetigungBeiPPStartMitBCOhneBestaetigungEinfachlauf.UseVisualStyleBackColor = True
        '
        'lblStartProgrammNameEinfachlauf
        '
        Me.lblStartProgrammNameEinfachlauf.AutoSize = True
        Me.lblStartProgrammNameEinfachlauf.BackColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(46, Byte), Integer), CType(CType(53, Byte), Integer))
        Me.lblStartProgrammNameEinfachlauf.Font = New System.Drawing.Font("Open Sans", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStartProgrammNameEinfachlauf.ForeColor = System.Drawing.Color.Silver
        Me.lblStartProgrammNameEinfachlauf.Location = New System.Drawing.Point(69, 226)
        Me.lblStartProgrammNameEinfachlauf.Margin = New System.Windows.Forms.Padding(3)
        Me.lblStartProgrammNameEinfachlauf.Name = "lblStartProgrammNameEinfachlauf"
        Me.lblStartProgrammNameEinfachlauf.Size = New System.Drawing.Size(17, 17)
        Me.lblStartProgrammNameEinfachlauf.TabIndex = 9
        Me.lblStartProgrammNameEinfachlauf.Text = "..."
        Me.lblStartProgrammNameEinfachlauf.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkNachEinscannenImmerEinProgrammStartenEinfachlauf
        '
        Me.chkNachEinscannenImmerEinProgrammStartenEinfachlauf.AutoSize = True
        Me.chkNachEinscannenImmerEinProgrammStartenEinfachlauf.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkNachEinscannenImmerEinProgrammStartenEinfachlauf.ForeColor = System.Drawing.Color.White
        Me.chkNachEinscannenImmerEinProgrammStartenEinfachlauf.Location = New System.Drawing.Point(9, 192)
        Me.chkNachEinscannenImmerEinProgrammStartenEinfachlauf.Name = "chkNachEinscannenImmerEinProgrammStartenEinfachlauf"
        Me.chkNachEinscannenImmerEinProgrammStartenEinfachlauf.Size = New System.Drawing.Size(298, 22)
        Me.chkNachEinscannenImmerEinProgrammStartenEinfachlauf.TabIndex = 7
        Me.chkNachEinscannenImmerEinProgrammStartenEinfachlauf.Text = "NachEinscannenImmerEinProgrammStarten_"
        Me.chkNachEinscannenImmerEinProgrammStartenEinfachlauf.UseVisualStyleBackColor = True
        '
        'chkNachProgrammStartRemotePanelAktivierenEinfachlauf
        '
        Me.chkNachProgrammStartRemotePanelAktivierenEinfachlauf.AutoSize = True
        Me.chkNachProgrammStartRemotePanelAktivierenEinfachlauf.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkNachProgrammStartRemotePanelAktivierenEinfachlauf.ForeColor = System.Drawing.Color.White
        Me.chkNachProgrammStartRemotePanelAktivierenEinfachlauf.Location = New System.Drawing.Point(9, 136)
        Me.chkNachProgrammStartRemotePanelAktivierenEinfachlauf.Name = "chkNachProgrammStartRemotePanelAktivierenEinfachlauf"
        Me.chkNachProgrammStartRemotePanelAktivierenEinfachlauf.Size = New System.Drawing.Size(356, 22)
        Me.chkNachProgrammStartRemotePanelAktivierenEinfachlauf.TabIndex = 5
        Me.chkNachProgrammStartRemotePanelAktivierenEinfachlauf.Text = "NachProgrammStartRemotePanelAktivierenEinfachlauf"
        Me.chkNachProgrammStartRemotePanelAktivierenEinfachlauf.UseVisualStyleBackColor = True
        '
        'butProgrammSetzenEinfachlauf
        '
        Me.butProgrammSetzenEinfachlauf.AutoSize = True
        Me.butProgrammSetzenEinfachlauf.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(98, Byte), Integer), CType(CType(156, Byte), Integer), CType(CType(86, Byte), Integer))
        Me.butProgrammSetzenEinfachlauf.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.butProgrammSetzenEinfachlauf.Font = New System.Drawing.Font("Open Sans", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butProgrammSetzenEinfachlauf.ForeColor = System.Drawing.Color.White
        Me.butProgrammSetzenEinfachlauf.Location = New System.Drawing.Point(21, 220)
        Me.butProgrammSetzenEinfachlauf.Margin = New System.Windows.Forms.Padding(21, 3, 3, 3)
        Me.butProgrammSetzenEinfachlauf.Name = "butProgrammSetzenEinfachlauf"
        Me.butProgrammSetzenEinfachlauf.Size = New System.Drawing.Size(42, 29)
        Me.butProgrammSetzenEinfachlauf.TabIndex = 8
        Me.butProgrammSetzenEinfachlauf.Text = "..."
        Me.butProgrammSetzenEinfachlauf.UseVisualStyleBackColor = True
        '
        'chkSaveCloseProgramOptionEverytime
        '
        Me.chkSaveCloseProgramOptionEverytime.AutoSize = True
        Me.chkSaveCloseProgramOptionEverytime.Checked = True
        Me.chkSaveCloseProgramOptionEverytime.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSaveCloseProgramOptionEverytime.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSaveCloseProgramOptionEverytime.ForeColor = System.Drawing.Color.White
        Me.chkSaveCloseProgramOptionEverytime.Location = New System.Drawing.Point(9, 164)
        Me.chkSaveCloseProgramOptionEverytime.Name = "chkSaveCloseProgramOptionEverytime"
        Me.chkSaveCloseProgramOptionEverytime.Size = New System.Drawing.Size(259, 22)
        Me.chkSaveCloseProgramOptionEverytime.TabIndex = 6
        Me.chkSaveCloseProgramOptionEverytime.Text = "Close Program Option Save Everytime_"
        Me.chkSaveCloseProgramOptionEverytime.UseVisualStyleBackColor = False
        '
        'tabMehrfachlauf
        '
        Me.tabMehrfachlauf.BackColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(46, Byte), Integer), CType(CType(53, Byte), Integer))
        Me.tabMehrfachlauf.Controls.Add(Me.PanMulti)
        Me.tabMehrfachlauf.Font = New System.Drawing.Font("Open Sans", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tabMehrfachlauf.ForeColor = System.Drawing.Color.White
        Me.tabMehrfachlauf.Location = New System.Drawing.Point(4, 29)
        Me.tabMehrfachlauf.Name = "tabMehrfachlauf"
        Me.tabMehrfachlauf.Padding = New System.Windows.Forms.Padding(3)
        Me.tabMehrfachlauf.Size = New System.Drawing.Size(1176, 638)
        Me.tabMehrfachlauf.TabIndex = 2
        Me.tabMehrfachlauf.Text = "Mehrfachlauf"
        '
        'PanMulti
        '
        Me.PanMulti.Controls.Add(Me.grpMehrfachlauf)
        Me.PanMulti.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanMulti.Location = New System.Drawing.Point(3, 3)
        Me.PanMulti.Name = "PanMulti"
        Me.PanMulti.Padding = New System.Windows.Forms.Padding(3)
        Me.PanMulti.Size = New System.Drawing.Size(1170, 632)
        Me.PanMulti.TabIndex = 20
        '
        'grpMehrfachlauf
        '
        Me.grpMehrfachlauf.Controls.Add(Me.rbtNurEinmal)
        Me.grpMehrfachlauf.Controls.Add(Me.rbtImmer)
        Me.grpMehrfachlauf.Controls.Add(Me.GrpAvailableClosingOptionsMulti)
        Me.grpMehrfachlauf.Controls.Add(Me.LblAttentionMoveWristMulti)
        Me.grpMehrfachlauf.Controls.Add(Me.chkMehrfachlauf)
        Me.grpMehrfachlauf.Controls.Add(Me.ChkMsgMoveWristMulti)
        Me.grpMehrfachlauf.Controls.Add(Me.chkNachProgrammStartRemotePanelAktivierenMehrfachlauf)
        Me.grpMehrfachlauf.Controls.Add(Me.grb_LaufMehrfach)
        Me.grpMehrfachlauf.Controls.Add(Me.grpStartoptionMehrfachlauf)
        Me.grpMehrfachlauf.Controls.Add(Me.chk_BestaetigungBeiPPStartMitBCOhneBestaetigungMehrfachlauf)
        Me.grpMehrfachlauf.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpMehrfachlauf.Location = New System.Drawing.Point(3, 3)
        Me.grpMehrfachlauf.Name = "grpMehrfachlauf"
        Me.grpMehrfachlauf.Size = New System.Drawing.Size(1164, 626)
        Me.grpMehrfachlauf.TabIndex = 0
        Me.grpMehrfachlauf.TabStop = False
        '
        'rbtNurEinmal
        '
        Me.rbtNurEinmal.AutoSize = True
        Me.rbtNurEinmal.CheckedColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(151, Byte), Integer), CType(CType(186, Byte), Integer))
        Me.rbtNurEinmal.DisabledBackColor = System.Drawing.Color.FromArgb(CType(CType(26, Byte), Integer), CType(CType(63, Byte), Integer), CType(CType(74, Byte), Integer))
        Me.rbtNurEinmal.DisabledCheckedBackColor = System.Drawing.Color.FromArgb(CType(CType(14, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(127, Byte), Integer))
        Me.rbtNurEinmal.DisabledForeColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(119, Byte), Integer), CType(CType(123, Byte), Integer))
        Me.rbtNurEinmal.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbtNurEinmal.Location = New System.Drawing.Point(24, 80)
        Me.rbtNurEinmal.Margin = New System.Windows.Forms.Padding(21, 1, 3, 3)
        Me.rbtNurEinmal.MinimumSize = New System.Drawing.Size(0, 21)
        Me.rbtNurEinmal.Name = "rbtNurEinmal"
        Me.rbtNurEinmal.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.rbtNurEinmal.Size = New System.Drawing.Size(100, 22)
        Me.rbtNurEinmal.TabIndex = 2
        Me.rbtNurEinmal.Text = "nur einmal"
        Me.rbtNurEinmal.UnCheckedColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(81, Byte), Integer), CType(CType(95, Byte), Integer))
        Me.rbtNurEinmal.UseVisualStyleBackColor = True
        '
        'rbtImmer
        '
        Me.rbtImmer.AutoSize = True
        Me.rbtImmer.Checked = True
        Me.rbtImmer.CheckedColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(151, Byte), Integer), CType(CType(186, Byte), Integer))
        Me.rbtImmer.DisabledBackColor = System.Drawing.Color.FromArgb(CType(CType(26, Byte), Integer), CType(CType(63, Byte), Integer), CType(CType(74, Byte), Integer))
        Me.rbtImmer.DisabledCheckedBackColor = System.Drawing.Color.FromArgb(CType(CType(14, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(127, Byte), Integer))
        Me.rbtImmer.DisabledForeColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(119, Byte), Integer), CType(CType(123, Byte), Integer))
        Me.rbtImmer.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbtImmer.Location = New System.Drawing.Point(24, 54)
        Me.rbtImmer.Margin = New System.Windows.Forms.Padding(21, 1, 3, 3)
        Me.rbtImmer.MinimumSize = New System.Drawing.Size(0, 21)
        Me.rbtImmer.Name = "rbtImmer"
        Me.rbtImmer.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.rbtImmer.Size = New System.Drawing.Size(76, 22)
        Me.rbtImmer.TabIndex = 1
        Me.rbtImmer.TabStop = True
        Me.rbtImmer.Text = "Immer"
        Me.rbtImmer.UnCheckedColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(81, Byte), Integer), CType(CType(95, Byte), Integer))
        Me.rbtImmer.UseVisualStyleBackColor = True
        '
        'GrpAvailableClosingOptionsMulti
        '
        Me.GrpAvailableClosingOptionsMulti.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GrpAvailableClosingOptionsMulti.Controls.Add(Me.ChkAbortMulti)
        Me.GrpAvailableClosingOptionsMulti.Controls.Add(Me.ChkNextMrMulti)
        Me.GrpAvailableClosingOptionsMulti.Controls.Add(Me.ChkRestartMulti)
        Me.GrpAvailableClosingOptionsMulti.Font = New System.Drawing.Font("Open Sans", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GrpAvailableClosingOptionsMulti.ForeColor = System.Drawing.Color.White
        Me.GrpAvailableClosingOptionsMulti.Location = New System.Drawing.Point(576, 164)
        Me.GrpAvailableClosingOptionsMulti.Name = "GrpAvailableClosingOptionsMulti"
        Me.GrpAvailableClosingOptionsMulti.Size = New System.Drawing.Size(582, 117)
        Me.GrpAvailableClosingOptionsMulti.TabIndex = 17
        Me.GrpAvailableClosingOptionsMulti.TabStop = False
        Me.GrpAvailableClosingOptionsMulti.Text = "Verfügbare Schließvarianten bei Abbruch der Messung"
        '
        'ChkAbortMulti
        '
        Me.ChkAbortMulti.AutoSize = True
        Me.ChkAbortMulti.Checked = True
        Me.ChkAbortMulti.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkAbortMulti.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkAbortMulti.ForeColor = System.Drawing.Color.White
        Me.ChkAbortMulti.Location = New System.Drawing.Point(12, 83)
        Me.ChkAbortMulti.Margin = New System.Windows.Forms.Padding(12, 3, 3, 3)
        Me.ChkAbortMulti.Name = "ChkAbortMulti"
        Me.ChkAbortMulti.Size = New System.Drawing.Size(149, 22)
        Me.ChkAbortMulti.TabIndex = 20
        Me.ChkAbortMulti.Text = "Messung Abbrechen"
        Me.ChkAbortMulti.UseVisualStyleBackColor = True
        '
        'ChkNextMrMulti
        '
        Me.ChkNextMrMulti.AutoSize = True
        Me.ChkNextMrMulti.Checked = True
        Me.ChkNextMrMulti.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkNextMrMulti.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkNextMrMulti.ForeColor = System.Drawing.Color.White
        Me.ChkNextMrMulti.Location = New System.Drawing.Point(12, 55)
        Me.ChkNextMrMulti.Margin = New System.Windows.Forms.Padding(12, 3, 3, 3)
        Me.ChkNextMrMulti.Name = "ChkNextMrMulti"
        Me.ChkNextMrMulti.Size = New System.Drawing.Size(269, 22)
        Me.ChkNextMrMulti.TabIndex = 19
        Me.ChkNextMrMulti.Text = "Mit dem nächsten Programm vortfahren"
        Me.ChkNextMrMulti.UseVisualStyleBackColor = True
        '
        'ChkRestartMulti
        '
        Me.ChkRestartMulti.AutoSize = True
        Me.ChkRestartMulti.Checked = True
        Me.ChkRestartMulti.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkRestartMulti.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkRestartMulti.ForeColor = System.Drawing.Color.White
        Me.ChkRestartMulti.Location = New System.Drawing.Point(12, 27)
        Me.ChkRestartMulti.Margin = New System.Windows.Forms.Padding(12, 3, 3, 3)
        Me.ChkRestartMulti.Name = "ChkRestartMulti"
        Me.ChkRestartMulti.Size = New System.Drawing.Size(185, 22)
        Me.ChkRestartMulti.TabIndex = 18
        Me.ChkRestartMulti.Text = "Programmlauf neu starten"
        Me.ChkRestartMulti.UseVisualStyleBackColor = True
        '
        'LblAttentionMoveWristMulti
        '
        Me.LblAttentionMoveWristMulti.AutoSize = True
        Me.LblAttentionMoveWristMulti.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblAttentionMoveWristMulti.ForeColor = System.Drawing.Color.Yellow
        Me.LblAttentionMoveWristMulti.Location = New System.Drawing.Point(329, 166)
        Me.LblAttentionMoveWristMulti.Margin = New System.Windows.Forms.Padding(3)
        Me.LblAttentionMoveWristMulti.Name = "LblAttentionMoveWristMulti"
        Me.LblAttentionMoveWristMulti.Size = New System.Drawing.Size(158, 18)
        Me.LblAttentionMoveWristMulti.TabIndex = 36
        Me.LblAttentionMoveWristMulti.Text = "Achtung! Kollisionsgefahr"
        '
        'ChkMsgMoveWristMulti
        '
        Me.ChkMsgMoveWristMulti.AutoSize = True
        Me.ChkMsgMoveWristMulti.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkMsgMoveWristMulti.ForeColor = System.Drawing.Color.White
        Me.ChkMsgMoveWristMulti.Location = New System.Drawing.Point(9, 164)
        Me.ChkMsgMoveWristMulti.Name = "ChkMsgMoveWristMulti"
        Me.ChkMsgMoveWristMulti.Size = New System.Drawing.Size(320, 22)
        Me.ChkMsgMoveWristMulti.TabIndex = 5
        Me.ChkMsgMoveWristMulti.Text = "PC-DMIS Meldung ""Taster drehen"" nicht anzeigen"
        Me.ChkMsgMoveWristMulti.UseVisualStyleBackColor = True
        '
        'chkNachProgrammStartRemotePanelAktivierenMehrfachlauf
        '
        Me.chkNachProgrammStartRemotePanelAktivierenMehrfachlauf.AutoSize = True
        Me.chkNachProgrammStartRemotePanelAktivierenMehrfachlauf.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkNachProgrammStartRemotePanelAktivierenMehrfachlauf.ForeColor = System.Drawing.Color.White
        Me.chkNachProgrammStartRemotePanelAktivierenMehrfachlauf.Location = New System.Drawing.Point(9, 136)
        Me.chkNachProgrammStartRemotePanelAktivierenMehrfachlauf.Name = "chkNachProgrammStartRemotePanelAktivierenMehrfachlauf"
        Me.chkNachProgrammStartRemotePanelAktivierenMehrfachlauf.Size = New System.Drawing.Size(370, 22)
        Me.chkNachProgrammStartRemotePanelAktivierenMehrfachlauf.TabIndex = 4
        Me.chkNachProgrammStartRemotePanelAktivierenMehrfachlauf.Text = "NachProgrammStartRemotePanelAktivierenMehrfachlauf"
        Me.chkNachProgrammStartRemotePanelAktivierenMehrfachlauf.UseVisualStyleBackColor = True
        '
        'grpStartoptionMehrfachlauf
        '
        Me.grpStartoptionMehrfachlauf.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpStartoptionMehrfachlauf.Controls.Add(Me.rbtEinstellungenMehrfachlauf)
        Me.grpStartoptionMehrfachlauf.Controls.Add(Me.rbtListeMehrfachlauf)
        Me.grpStartoptionMehrfachlauf.Controls.Add(Me.Chk_OriginAfterAbortMulti)
        Me.grpStartoptionMehrfachlauf.Font = New System.Drawing.Font("Open Sans", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpStartoptionMehrfachlauf.ForeColor = System.Drawing.Color.White
        Me.grpStartoptionMehrfachlauf.Location = New System.Drawing.Point(576, 28)
        Me.grpStartoptionMehrfachlauf.Name = "grpStartoptionMehrfachlauf"
        Me.grpStartoptionMehrfachlauf.Size = New System.Drawing.Size(582, 115)
        Me.grpStartoptionMehrfachlauf.TabIndex = 13
        Me.grpStartoptionMehrfachlauf.TabStop = False
        Me.grpStartoptionMehrfachlauf.Text = "StartoptionMehrfachlauf"
        '
        'rbtEinstellungenMehrfachlauf
        '
        Me.rbtEinstellungenMehrfachlauf.AutoSize = True
        Me.rbtEinstellungenMehrfachlauf.CheckedColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(151, Byte), Integer), CType(CType(186, Byte), Integer))
        Me.rbtEinstellungenMehrfachlauf.DisabledBackColor = System.Drawing.Color.FromArgb(CType(CType(26, Byte), Integer), CType(CType(63, Byte), Integer), CType(CType(74, Byte), Integer))
        Me.rbtEinstellungenMehrfachlauf.DisabledCheckedBackColor = System.Drawing.Color.FromArgb(CType(CType(14, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(127, Byte), Integer))
        Me.rbtEinstellungenMehrfachlauf.DisabledForeColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(119, Byte), Integer), CType(CType(123, Byte), Integer))
        Me.rbtEinstellungenMehrfachlauf.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbtEinstellungenMehrfachlauf.Location = New System.Drawing.Point(12, 52)
        Me.rbtEinstellungenMehrfachlauf.Margin = New System.Windows.Forms.Padding(9, 1, 3, 3)
        Me.rbtEinstellungenMehrfachlauf.MinimumSize = New System.Drawing.Size(0, 21)
        Me.rbtEinstellungenMehrfachlauf.Name = "rbtEinstellungenMehrfachlauf"
        Me.rbtEinstellungenMehrfachlauf.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.rbtEinstellungenMehrfachlauf.Size = New System.Drawing.Size(198, 22)
        Me.rbtEinstellungenMehrfachlauf.TabIndex = 15
        Me.rbtEinstellungenMehrfachlauf.Text = "Einstellungen Mehrfachlauf"
        Me.rbtEinstellungenMehrfachlauf.UnCheckedColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(81, Byte), Integer), CType(CType(95, Byte), Integer))
        Me.rbtEinstellungenMehrfachlauf.UseVisualStyleBackColor = True
        '
        'rbtListeMehrfachlauf
        '
        Me.rbtListeMehrfachlauf.AutoSize = True
        Me.rbtListeMehrfachlauf.Checked = True
        Me.rbtListeMehrfachlauf.CheckedColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(151, Byte), Integer), CType(CType(186, Byte), Integer))
        Me.rbtListeMehrfachlauf.DisabledBackColor = System.Drawing.Color.FromArgb(CType(CType(26, Byte), Integer), CType(CType(63, Byte), Integer), CType(CType(74, Byte), Integer))
        Me.rbtListeMehrfachlauf.DisabledCheckedBackColor = System.Drawing.Color.FromArgb(CType(CType(14, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(127, Byte), Integer))
        Me.rbtListeMehrfachlauf.DisabledForeColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(119, Byte), Integer), CType(CType(123, Byte), Integer))
        Me.rbtListeMehrfachlauf.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbtListeMehrfachlauf.Location = New System.Drawing.Point(12, 26)
        Me.rbtListeMehrfachlauf.Margin = New System.Windows.Forms.Padding(9, 1, 3, 3)
        Me.rbtListeMehrfachlauf.MinimumSize = New System.Drawing.Size(0, 21)
        Me.rbtListeMehrfachlauf.Name = "rbtListeMehrfachlauf"
        Me.rbtListeMehrfachlauf.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.rbtListeMehrfachlauf.Size = New System.Drawing.Size(146, 22)
        Me.rbtListeMehrfachlauf.TabIndex = 14
        Me.rbtListeMehrfachlauf.TabStop = True
        Me.rbtListeMehrfachlauf.Text = "Liste Mehrfachlauf"
        Me.rbtListeMehrfachlauf.UnCheckedColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(81, Byte), Integer), CType(CType(95, Byte), Integer))
        Me.rbtListeMehrfachlauf.UseVisualStyleBackColor = True
        '
        'Chk_OriginAfterAbortMulti
        '
        Me.Chk_OriginAfterAbortMulti.AutoSize = True
        Me.Chk_OriginAfterAbortMulti.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Chk_OriginAfterAbortMulti.ForeColor = System.Drawing.Color.White
        Me.Chk_OriginAfterAbortMulti.Location = New System.Drawing.Point(12, 80)
        Me.Chk_OriginAfterAbortMulti.Margin = New System.Windows.Forms.Padding(12, 3, 3, 3)
        Me.Chk_OriginAfterAbortMulti.Name = "Chk_OriginAfterAbortMulti"
        Me.Chk_OriginAfterAbortMulti.Size = New System.Drawing.Size(380, 22)
        Me.Chk_OriginAfterAbortMulti.TabIndex = 16
        Me.Chk_OriginAfterAbortMulti.Text = "Nach Abbruch der Messung zur Ursprungsansicht wechseln"
        Me.Chk_OriginAfterAbortMulti.UseVisualStyleBackColor = True
        '
        'tabPalettenlauf
        '
        Me.tabPalettenlauf.BackColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(46, Byte), Integer), CType(CType(53, Byte), Integer))
        Me.tabPalettenlauf.Controls.Add(Me.PanPallet)
        Me.tabPalettenlauf.Font = New System.Drawing.Font("Open Sans", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tabPalettenlauf.Location = New System.Drawing.Point(4, 29)
        Me.tabPalettenlauf.Name = "tabPalettenlauf"
        Me.tabPalettenlauf.Padding = New System.Windows.Forms.Padding(3)
        Me.tabPalettenlauf.Size = New System.Drawing.Size(1176, 638)
        Me.tabPalettenlauf.TabIndex = 3
        Me.tabPalettenlauf.Text = "Palettenlauf"
        '
        'PanPallet
        '
        Me.PanPallet.Controls.Add(Me.grpPalettenlauf)
        Me.PanPallet.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanPallet.Location = New System.Drawing.Point(3, 3)
        Me.PanPallet.Name = "PanPallet"
        Me.PanPallet.Padding = New System.Windows.Forms.Padding(3)
        Me.PanPallet.Size = New System.Drawing.Size(1170, 632)
        Me.PanPallet.TabIndex = 30
        '
        'grpPalettenlauf
        '
        Me.grpPalettenlauf.BackColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(46, Byte), Integer), CType(CType(53, Byte), Integer))
        Me.grpPalettenlauf.Controls.Add(Me.ChShowImageAfterLoadRoutine)
        Me.grpPalettenlauf.Controls.Add(Me.chkPalettenlauf)
        Me.grpPalettenlauf.Controls.Add(Me.GrpStartOffset)
        Me.grpPalettenlauf.Controls.Add(Me.ChkLoadDefaultValPallet)
        Me.grpPalettenlauf.Controls.Add(Me.LblAttentionMoveWristPallet)
        Me.grpPalettenlauf.Controls.Add(Me.GrpAvailableClosingOptionsPallet)
        Me.grpPalettenlauf.Controls.Add(Me.ChkMsgMoveWristPallet)
        Me.grpPalettenlauf.Controls.Add(Me.chk_BestaetigungBeiPPStartManuellOhneBestaetigungPalettenlauf)
        Me.grpPalettenlauf.Controls.Add(Me.LblConfirmMeasPallet)
        Me.grpPalettenlauf.Controls.Add(Me.butProgrammSetzenPalettenlauf)
        Me.grpPalettenlauf.Controls.Add(Me.lblStartProgrammNamePalettenlauf)
        Me.grpPalettenlauf.Controls.Add(Me.ChbEnableMultiPallet)
        Me.grpPalettenlauf.Controls.Add(Me.chkNachEinscannenImmerEinProgrammStartenPalettenlauf)
        Me.grpPalettenlauf.Controls.Add(Me.chkNachProgrammStartRemotePanelAktivierenPalettenlauf)
        Me.grpPalettenlauf.Controls.Add(Me.chkNachLadenVomProgrammZuVorrichtungWechseln)
        Me.grpPalettenlauf.Controls.Add(Me.grpStartoptionPalettenlauf)
        Me.grpPalettenlauf.Controls.Add(Me.Chk_ShowClampingNumber)
        Me.grpPalettenlauf.Controls.Add(Me.chk_ParameterEingabemoeglichkeitBeiPalettenlaufSperren)
        Me.grpPalettenlauf.Controls.Add(Me.chk_BestaetigungBeiPPStartMitBCOhneBestaetigungPalettenlauf)
        Me.grpPalettenlauf.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpPalettenlauf.ForeColor = System.Drawing.Color.White
        Me.grpPalettenlauf.Location = New System.Drawing.Point(3, 3)
        Me.grpPalettenlauf.Margin = New System.Windows.Forms.Padding(6)
        Me.grpPalettenlauf.Name = "grpPalettenlauf"
        Me.grpPalettenlauf.Size = New System.Drawing.Size(1164, 626)
        Me.grpPalettenlauf.TabIndex = 0
        Me.grpPalettenlauf.TabStop = False
        '
        'ChShowImageAfterLoadRoutine
        '
        Me.ChShowImageAfterLoadRoutine.AutoSize = True
        Me.ChShowImageAfterLoadRoutine.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChShowImageAfterLoadRoutine.ForeColor = System.Drawing.Color.White
        Me.ChShowImageAfterLoadRoutine.Location = New System.Drawing.Point(44, 164)
        Me.ChShowImageAfterLoadRoutine.Name = "ChShowImageAfterLoadRoutine"
        Me.ChShowImageAfterLoadRoutine.Size = New System.Drawing.Size(285, 22)
        Me.ChShowImageAfterLoadRoutine.TabIndex = 6
        Me.ChShowImageAfterLoadRoutine.Text = "Nach Programm Laden sofort Bild anzeigen"
        Me.ChShowImageAfterLoadRoutine.UseVisualStyleBackColor = True
        '
        'chkPalettenlauf
        '
        Me.chkPalettenlauf.AutoSize = True
        Me.chkPalettenlauf.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkPalettenlauf.ForeColor = System.Drawing.Color.White
        Me.chkPalettenlauf.Location = New System.Drawing.Point(9, 28)
        Me.chkPalettenlauf.Name = "chkPalettenlauf"
        Me.chkPalettenlauf.Size = New System.Drawing.Size(99, 22)
        Me.chkPalettenlauf.TabIndex = 1
        Me.chkPalettenlauf.Text = "Palettenlauf"
        Me.chkPalettenlauf.UseVisualStyleBackColor = True
        '
        'GrpStartOffset
        '
        Me.GrpStartOffset.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GrpStartOffset.Controls.Add(Me.DgvStartOffsets)
        Me.GrpStartOffset.Controls.Add(Me.ChkPresetDefinedStartOffset)
        Me.GrpStartOffset.Controls.Add(Me.ChkUseDefinedStartOffset)
        Me.GrpStartOffset.Font = New System.Drawing.Font("Open Sans", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GrpStartOffset.ForeColor = System.Drawing.Color.White
        Me.GrpStartOffset.Location = New System.Drawing.Point(576, 287)
        Me.GrpStartOffset.Name = "GrpStartOffset"
        Me.GrpStartOffset.Size = New System.Drawing.Size(582, 333)
        Me.GrpStartOffset.TabIndex = 24
        Me.GrpStartOffset.TabStop = False
        Me.GrpStartOffset.Text = "Start offset"
        '
        'DgvStartOffsets
        '
        Me.DgvStartOffsets.AllowUserToResizeRows = False
        Me.DgvStartOffsets.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(46, Byte), Integer), CType(CType(53, Byte), Integer))
        Me.DgvStartOffsets.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DgvStartOffsets.Location = New System.Drawing.Point(6, 83)
        Me.DgvStartOffsets.Name = "DgvStartOffsets"
        Me.DgvStartOffsets.Size = New System.Drawing.Size(570, 244)
        Me.DgvStartOffsets.TabIndex = 27
        '
        'ChkPresetDefinedStartOffset
        '
        Me.ChkPresetDefinedStartOffset.AutoSize = True
        Me.ChkPresetDefinedStartOffset.Checked = True
        Me.ChkPresetDefinedStartOffset.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkPresetDefinedStartOffset.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkPresetDefinedStartOffset.ForeColor = System.Drawing.Color.White
        Me.ChkPresetDefinedStartOffset.Location = New System.Drawing.Point(30, 55)
        Me.ChkPresetDefinedStartOffset.Margin = New System.Windows.Forms.Padding(27, 3, 3, 3)
        Me.ChkPresetDefinedStartOffset.Name = "ChkPresetDefinedStartOffset"
        Me.ChkPresetDefinedStartOffset.Size = New System.Drawing.Size(241, 22)
        Me.ChkPresetDefinedStartOffset.TabIndex = 26
        Me.ChkPresetDefinedStartOffset.Text = "Automatically preselect start offsets"
        Me.ChkPresetDefinedStartOffset.UseVisualStyleBackColor = True
        '
        'ChkUseDefinedStartOffset
        '
        Me.ChkUseDefinedStartOffset.AutoSize = True
        Me.ChkUseDefinedStartOffset.Checked = True
        Me.ChkUseDefinedStartOffset.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkUseDefinedStartOffset.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkUseDefinedStartOffset.ForeColor = System.Drawing.Color.White
        Me.ChkUseDefinedStartOffset.Location = New System.Drawing.Point(12, 27)
        Me.ChkUseDefinedStartOffset.Margin = New System.Windows.Forms.Padding(12, 3, 3, 3)
        Me.ChkUseDefinedStartOffset.Name = "ChkUseDefinedStartOffset"
        Me.ChkUseDefinedStartOffset.Size = New System.Drawing.Size(173, 22)
        Me.ChkUseDefinedStartOffset.TabIndex = 25
        Me.ChkUseDefinedStartOffset.Text = "Use defined start offsets"
        Me.ChkUseDefinedStartOffset.UseVisualStyleBackColor = True
        '
        'ChkLoadDefaultValPallet
        '
        Me.ChkLoadDefaultValPallet.AutoSize = True
        Me.ChkLoadDefaultValPallet.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkLoadDefaultValPallet.ForeColor = System.Drawing.Color.White
        Me.ChkLoadDefaultValPallet.Location = New System.Drawing.Point(24, 56)
        Me.ChkLoadDefaultValPallet.Margin = New System.Windows.Forms.Padding(21, 3, 3, 3)
        Me.ChkLoadDefaultValPallet.Name = "ChkLoadDefaultValPallet"
        Me.ChkLoadDefaultValPallet.Size = New System.Drawing.Size(143, 22)
        Me.ChkLoadDefaultValPallet.TabIndex = 2
        Me.ChkLoadDefaultValPallet.Text = "Load default values"
        Me.ChkLoadDefaultValPallet.UseVisualStyleBackColor = True
        '
        'LblAttentionMoveWristPallet
        '
        Me.LblAttentionMoveWristPallet.AutoSize = True
        Me.LblAttentionMoveWristPallet.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblAttentionMoveWristPallet.ForeColor = System.Drawing.Color.Yellow
        Me.LblAttentionMoveWristPallet.Location = New System.Drawing.Point(332, 369)
        Me.LblAttentionMoveWristPallet.Margin = New System.Windows.Forms.Padding(3)
        Me.LblAttentionMoveWristPallet.Name = "LblAttentionMoveWristPallet"
        Me.LblAttentionMoveWristPallet.Size = New System.Drawing.Size(158, 18)
        Me.LblAttentionMoveWristPallet.TabIndex = 34
        Me.LblAttentionMoveWristPallet.Text = "Achtung! Kollisionsgefahr"
        '
        'GrpAvailableClosingOptionsPallet
        '
        Me.GrpAvailableClosingOptionsPallet.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GrpAvailableClosingOptionsPallet.Controls.Add(Me.ChkAbortPallet)
        Me.GrpAvailableClosingOptionsPallet.Controls.Add(Me.ChkNextMrPallet)
        Me.GrpAvailableClosingOptionsPallet.Controls.Add(Me.ChkRestartPallet)
        Me.GrpAvailableClosingOptionsPallet.Font = New System.Drawing.Font("Open Sans", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GrpAvailableClosingOptionsPallet.ForeColor = System.Drawing.Color.White
        Me.GrpAvailableClosingOptionsPallet.Location = New System.Drawing.Point(576, 164)
        Me.GrpAvailableClosingOptionsPallet.Name = "GrpAvailableClosingOptionsPallet"
        Me.GrpAvailableClosingOptionsPallet.Size = New System.Drawing.Size(582, 117)
        Me.GrpAvailableClosingOptionsPallet.TabIndex = 20
        Me.GrpAvailableClosingOptionsPallet.TabStop = False
        Me.GrpAvailableClosingOptionsPallet.Text = "Verfügbare Schließvarianten bei Abbruch der Messung"
        '
        'ChkAbortPallet
        '
        Me.ChkAbortPallet.AutoSize = True
        Me.ChkAbortPallet.Checked = True
        Me.ChkAbortPallet.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkAbortPallet.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkAbortPallet.ForeColor = System.Drawing.Color.White
        Me.ChkAbortPallet.Location = New System.Drawing.Point(12, 83)
        Me.ChkAbortPallet.Margin = New System.Windows.Forms.Padding(12, 3, 3, 3)
        Me.ChkAbortPallet.Name = "ChkAbortPallet"
        Me.ChkAbortPallet.Size = New System.Drawing.Size(149, 22)
        Me.ChkAbortPallet.TabIndex = 23
        Me.ChkAbortPallet.Text = "Messung Abbrechen"
        Me.ChkAbortPallet.UseVisualStyleBackColor = True
        '
        'ChkNextMrPallet
        '
        Me.ChkNextMrPallet.AutoSize = True
        Me.ChkNextMrPallet.Checked = True
        Me.ChkNextMrPallet.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkNextMrPallet.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkNextMrPallet.ForeColor = System.Drawing.Color.White
        Me.ChkNextMrPallet.Location = New System.Drawing.Point(12, 55)
        Me.ChkNextMrPallet.Margin = New System.Windows.Forms.Padding(12, 3, 3, 3)
        Me.ChkNextMrPallet.Name = "ChkNextMrPallet"
        Me.ChkNextMrPallet.Size = New System.Drawing.Size(269, 22)
        Me.ChkNextMrPallet.TabIndex = 22
        Me.ChkNextMrPallet.Text = "Mit dem nächsten Programm vortfahren"
        Me.ChkNextMrPallet.UseVisualStyleBackColor = True
        '
        'ChkRestartPallet
        '
        Me.ChkRestartPallet.AutoSize = True
        Me.ChkRestartPallet.Checked = True
        Me.ChkRestartPallet.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkRestartPallet.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkRestartPallet.ForeColor = System.Drawing.Color.White
        Me.ChkRestartPallet.Location = New System.Drawing.Point(12, 27)
        Me.ChkRestartPallet.Margin = New System.Windows.Forms.Padding(12, 3, 3, 3)
        Me.ChkRestartPallet.Name = "ChkRestartPallet"
        Me.ChkRestartPallet.Size = New System.Drawing.Size(185, 22)
        Me.ChkRestartPallet.TabIndex = 21
        Me.ChkRestartPallet.Text = "Programmlauf neu starten"
        Me.ChkRestartPallet.UseVisualStyleBackColor = True
        '
        'ChkMsgMoveWristPallet
        '
        Me.ChkMsgMoveWristPallet.AutoSize = True
        Me.ChkMsgMoveWristPallet.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkMsgMoveWristPallet.ForeColor = System.Drawing.Color.White
        Me.ChkMsgMoveWristPallet.Location = New System.Drawing.Point(9, 367)
        Me.ChkMsgMoveWristPallet.Name = "ChkMsgMoveWristPallet"
        Me.ChkMsgMoveWristPallet.Size = New System.Drawing.Size(320, 22)
        Me.ChkMsgMoveWristPallet.TabIndex = 14
        Me.ChkMsgMoveWristPallet.Text = "PC-DMIS Meldung ""Taster drehen"" nicht anzeigen"
        Me.ChkMsgMoveWristPallet.UseVisualStyleBackColor = True
        '
        'chk_BestaetigungBeiPPStartManuellOhneBestaetigungPalettenlauf
        '
        Me.chk_BestaetigungBeiPPStartManuellOhneBestaetigungPalettenlauf.AutoSize = True
        Me.chk_BestaetigungBeiPPStartManuellOhneBestaetigungPalettenlauf.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chk_BestaetigungBeiPPStartManuellOhneBestaetigungPalettenlauf.ForeColor = System.Drawing.Color.White
        Me.chk_BestaetigungBeiPPStartManuellOhneBestaetigungPalettenlauf.Location = New System.Drawing.Point(24, 136)
        Me.chk_BestaetigungBeiPPStartManuellOhneBestaetigungPalettenlauf.Margin = New System.Windows.Forms.Padding(21, 3, 3, 3)
        Me.chk_BestaetigungBeiPPStartManuellOhneBestaetigungPalettenlauf.Name = "chk_BestaetigungBeiPPStartManuellOhneBestaetigungPalettenlauf"
        Me.chk_BestaetigungBeiPPStartManuellOhneBestaetigungPalettenlauf.Size = New System.Drawing.Size(125, 22)
        Me.chk_BestaetigungBeiPPStartManuellOhneBestaetigungPalettenlauf.TabIndex = 5
        Me.chk_BestaetigungBeiPPStartManuellOhneBestaetigungPalettenlauf.Text = "geladen manuell"
        Me.chk_BestaetigungBeiPPStartManuellOhneBestaetigungPalettenlauf.UseVisualStyleBackColor = True
        '
        'LblConfirmMeasPallet
        '
        Me.LblConfirmMeasPallet.AutoSize = True
        Me.LblConfirmMeasPallet.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblConfirmMeasPallet.Location = New System.Drawing.Point(6, 84)
        Me.LblConfirmMeasPallet.Margin = New System.Windows.Forms.Padding(3)
        Me.LblConfirmMeasPallet.Name = "LblConfirmMeasPallet"
        Me.LblConfirmMeasPallet.Size = New System.Drawing.Size(148, 18)
        Me.LblConfirmMeasPallet.TabIndex = 3
        Me.LblConfirmMeasPallet.Text = "Messauftrag bestätigen"
        '
        'butProgrammSetzenPalettenlauf
        '
        Me.butProgrammSetzenPalettenlauf.AutoSize = True
        Me.butProgrammSetzenPalettenlauf.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(98, Byte), Integer), CType(CType(156, Byte), Integer), CType(CType(86, Byte), Integer))
        Me.butProgrammSetzenPalettenlauf.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.butProgrammSetzenPalettenlauf.Font = New System.Drawing.Font("Open Sans", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butProgrammSetzenPalettenlauf.ForeColor = System.Drawing.Color.White
        Me.butProgrammSetzenPalettenlauf.Location = New System.Drawing.Point(24, 332)
        Me.butProgrammSetzenPalettenlauf.Margin = New System.Windows.Forms.Padding(21, 3, 3, 3)
        Me.butProgrammSetzenPalettenlauf.Name = "butProgrammSetzenPalettenlauf"
        Me.butProgrammSetzenPalettenlauf.Size = New System.Drawing.Size(42, 29)
        Me.butProgrammSetzenPalettenlauf.TabIndex = 12
        Me.butProgrammSetzenPalettenlauf.Text = "..."
        Me.butProgrammSetzenPalettenlauf.UseVisualStyleBackColor = True
        '
        'lblStartProgrammNamePalettenlauf
        '
        Me.lblStartProgrammNamePalettenlauf.AutoSize = True
        Me.lblStartProgrammNamePalettenlauf.BackColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(46, Byte), Integer), CType(CType(53, Byte), Integer))
        Me.lblStartProgrammNamePalettenlauf.Font = New System.Drawing.Font("Open Sans", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStartProgrammNamePalettenlauf.ForeColor = System.Drawing.Color.Silver
        Me.lblStartProgrammNamePalettenlauf.Location = New System.Drawing.Point(72, 338)
        Me.lblStartProgrammNamePalettenlauf.Margin = New System.Windows.Forms.Padding(3)
        Me.lblStartProgrammNamePalettenlauf.Name = "lblStartProgrammNamePalettenlauf"
        Me.lblStartProgrammNamePalettenlauf.Size = New System.Drawing.Size(17, 17)
        Me.lblStartProgrammNamePalettenlauf.TabIndex = 13
        Me.lblStartProgrammNamePalettenlauf.Text = "..."
        Me.lblStartProgrammNamePalettenlauf.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ChbEnableMultiPallet
        '
        Me.ChbEnableMultiPallet.AutoSize = True
        Me.ChbEnableMultiPallet.Checked = True
        Me.ChbEnableMultiPallet.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChbEnableMultiPallet.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChbEnableMultiPallet.ForeColor = System.Drawing.Color.White
        Me.ChbEnableMultiPallet.Location = New System.Drawing.Point(9, 395)
        Me.ChbEnableMultiPallet.Name = "ChbEnableMultiPallet"
        Me.ChbEnableMultiPallet.Size = New System.Drawing.Size(198, 22)
        Me.ChbEnableMultiPallet.TabIndex = 15
        Me.ChbEnableMultiPallet.Text = "Enable multiple pallet option"
        Me.ChbEnableMultiPallet.UseVisualStyleBackColor = True
        '
        'chkNachEinscannenImmerEinProgrammStartenPalettenlauf
        '
        Me.chkNachEinscannenImmerEinProgrammStartenPalettenlauf.AutoSize = True
        Me.chkNachEinscannenImmerEinProgrammStartenPalettenlauf.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkNachEinscannenImmerEinProgrammStartenPalettenlauf.ForeColor = System.Drawing.Color.White
        Me.chkNachEinscannenImmerEinProgrammStartenPalettenlauf.Location = New System.Drawing.Point(9, 304)
        Me.chkNachEinscannenImmerEinProgrammStartenPalettenlauf.Name = "chkNachEinscannenImmerEinProgrammStartenPalettenlauf"
        Me.chkNachEinscannenImmerEinProgrammStartenPalettenlauf.Size = New System.Drawing.Size(298, 22)
        Me.chkNachEinscannenImmerEinProgrammStartenPalettenlauf.TabIndex = 11
        Me.chkNachEinscannenImmerEinProgrammStartenPalettenlauf.Text = "NachEinscannenImmerEinProgrammStarten_"
        Me.chkNachEinscannenImmerEinProgrammStartenPalettenlauf.UseVisualStyleBackColor = True
        '
        'chkNachProgrammStartRemotePanelAktivierenPalettenlauf
        '
        Me.chkNachProgrammStartRemotePanelAktivierenPalettenlauf.AutoSize = True
        Me.chkNachProgrammStartRemotePanelAktivierenPalettenlauf.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkNachProgrammStartRemotePanelAktivierenPalettenlauf.ForeColor = System.Drawing.Color.White
        Me.chkNachProgrammStartRemotePanelAktivierenPalettenlauf.Location = New System.Drawing.Point(9, 192)
        Me.chkNachProgrammStartRemotePanelAktivierenPalettenlauf.Name = "chkNachProgrammStartRemotePanelAktivierenPalettenlauf"
        Me.chkNachProgrammStartRemotePanelAktivierenPalettenlauf.Size = New System.Drawing.Size(363, 22)
        Me.chkNachProgrammStartRemotePanelAktivierenPalettenlauf.TabIndex = 7
        Me.chkNachProgrammStartRemotePanelAktivierenPalettenlauf.Text = "NachProgrammStartRemotePanelAktivierenPalettenlauf"
        Me.chkNachProgrammStartRemotePanelAktivierenPalettenlauf.UseVisualStyleBackColor = True
        '
        'chkNachLadenVomProgrammZuVorrichtungWechseln
        '
        Me.chkNachLadenVomProgrammZuVorrichtungWechseln.AutoSize = True
        Me.chkNachLadenVomProgrammZuVorrichtungWechseln.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkNachLadenVomProgrammZuVorrichtungWechseln.ForeColor = System.Drawing.Color.White
        Me.chkNachLadenVomProgrammZuVorrichtungWechseln.Location = New System.Drawing.Point(9, 219)
        Me.chkNachLadenVomProgrammZuVorrichtungWechseln.Name = "chkNachLadenVomProgrammZuVorrichtungWechseln"
        Me.chkNachLadenVomProgrammZuVorrichtungWechseln.Size = New System.Drawing.Size(314, 22)
        Me.chkNachLadenVomProgrammZuVorrichtungWechseln.TabIndex = 8
        Me.chkNachLadenVomProgrammZuVorrichtungWechseln.Text = "Nach Programm Laden zu Vorrichtung wechseln"
        Me.chkNachLadenVomProgrammZuVorrichtungWechseln.UseVisualStyleBackColor = True
        '
        'grpStartoptionPalettenlauf
        '
        Me.grpStartoptionPalettenlauf.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpStartoptionPalettenlauf.Controls.Add(Me.rbtEinstellungenPalettenlauf)
        Me.grpStartoptionPalettenlauf.Controls.Add(Me.rbtListePalettenlauf)
        Me.grpStartoptionPalettenlauf.Controls.Add(Me.Chk_OriginAfterAbortPallet)
        Me.grpStartoptionPalettenlauf.Font = New System.Drawing.Font("Open Sans", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpStartoptionPalettenlauf.ForeColor = System.Drawing.Color.White
        Me.grpStartoptionPalettenlauf.Location = New System.Drawing.Point(576, 28)
        Me.grpStartoptionPalettenlauf.Name = "grpStartoptionPalettenlauf"
        Me.grpStartoptionPalettenlauf.Size = New System.Drawing.Size(582, 115)
        Me.grpStartoptionPalettenlauf.TabIndex = 16
        Me.grpStartoptionPalettenlauf.TabStop = False
        Me.grpStartoptionPalettenlauf.Text = "StartoptionPalettenlauf"
        '
        'rbtEinstellungenPalettenlauf
        '
        Me.rbtEinstellungenPalettenlauf.AutoSize = True
        Me.rbtEinstellungenPalettenlauf.CheckedColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(151, Byte), Integer), CType(CType(186, Byte), Integer))
        Me.rbtEinstellungenPalettenlauf.DisabledBackColor = System.Drawing.Color.FromArgb(CType(CType(26, Byte), Integer), CType(CType(63, Byte), Integer), CType(CType(74, Byte), Integer))
        Me.rbtEinstellungenPalettenlauf.DisabledCheckedBackColor = System.Drawing.Color.FromArgb(CType(CType(14, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(127, Byte), Integer))
        Me.rbtEinstellungenPalettenlauf.DisabledForeColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(119, Byte), Integer), CType(CType(123, Byte), Integer))
        Me.rbtEinstellungenPalettenlauf.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbtEinstellungenPalettenlauf.Location = New System.Drawing.Point(12, 52)
        Me.rbtEinstellungenPalettenlauf.Margin = New System.Windows.Forms.Padding(9, 1, 3, 3)
        Me.rbtEinstellungenPalettenlauf.MinimumSize = New System.Drawing.Size(0, 21)
        Me.rbtEinstellungenPalettenlauf.Name = "rbtEinstellungenPalettenlauf"
        Me.rbtEinstellungenPalettenlauf.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.rbtEinstellungenPalettenlauf.Size = New System.Drawing.Size(191, 22)
        Me.rbtEinstellungenPalettenlauf.TabIndex = 18
        Me.rbtEinstellungenPalettenlauf.Text = "Einstellungen Palettenlauf"
        Me.rbtEinstellungenPalettenlauf.UnCheckedColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(81, Byte), Integer), CType(CType(95, Byte), Integer))
        Me.rbtEinstellungenPalettenlauf.UseVisualStyleBackColor = True
        '
        'rbtListePalettenlauf
        '
        Me.rbtListePalettenlauf.AutoSize = True
        Me.rbtListePalettenlauf.Checked = True
        Me.rbtListePalettenlauf.CheckedColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(151, Byte), Integer), CType(CType(186, Byte), Integer))
        Me.rbtListePalettenlauf.DisabledBackColor = System.Drawing.Color.FromArgb(CType(CType(26, Byte), Integer), CType(CType(63, Byte), Integer), CType(CType(74, Byte), Integer))
        Me.rbtListePalettenlauf.DisabledCheckedBackColor = System.Drawing.Color.FromArgb(CType(CType(14, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(127, Byte), Integer))
        Me.rbtListePalettenlauf.DisabledForeColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(119, Byte), Integer), CType(CType(123, Byte), Integer))
        Me.rbtListePalettenlauf.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbtListePalettenlauf.Location = New System.Drawing.Point(12, 26)
        Me.rbtListePalettenlauf.Margin = New System.Windows.Forms.Padding(9, 1, 3, 3)
        Me.rbtListePalettenlauf.MinimumSize = New System.Drawing.Size(0, 21)
        Me.rbtListePalettenlauf.Name = "rbtListePalettenlauf"
        Me.rbtListePalettenlauf.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.rbtListePalettenlauf.Size = New System.Drawing.Size(139, 22)
        Me.rbtListePalettenlauf.TabIndex = 17
        Me.rbtListePalettenlauf.TabStop = True
        Me.rbtListePalettenlauf.Text = "Liste Palettenlauf"
        Me.rbtListePalettenlauf.UnCheckedColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(81, Byte), Integer), CType(CType(95, Byte), Integer))
        Me.rbtListePalettenlauf.UseVisualStyleBackColor = True
        '
        'Chk_OriginAfterAbortPallet
        '
        Me.Chk_OriginAfterAbortPallet.AutoSize = True
        Me.Chk_OriginAfterAbortPallet.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Chk_OriginAfterAbortPallet.ForeColor = System.Drawing.Color.White
        Me.Chk_OriginAfterAbortPallet.Location = New System.Drawing.Point(12, 80)
        Me.Chk_OriginAfterAbortPallet.Margin = New System.Windows.Forms.Padding(12, 3, 3, 3)
        Me.Chk_OriginAfterAbortPallet.Name = "Chk_OriginAfterAbortPallet"
        Me.Chk_OriginAfterAbortPallet.Size = New System.Drawing.Size(380, 22)
        Me.Chk_OriginAfterAbortPallet.TabIndex = 19
        Me.Chk_OriginAfterAbortPallet.Text = "Nach Abbruch der Messung zur Ursprungsansicht wechseln"
        Me.Chk_OriginAfterAbortPallet.UseVisualStyleBackColor = True
        '
        'Chk_ShowClampingNumber
        '
        Me.Chk_ShowClampingNumber.AutoSize = True
        Me.Chk_ShowClampingNumber.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Chk_ShowClampingNumber.ForeColor = System.Drawing.Color.White
        Me.Chk_ShowClampingNumber.Location = New System.Drawing.Point(9, 276)
        Me.Chk_ShowClampingNumber.Name = "Chk_ShowClampingNumber"
        Me.Chk_ShowClampingNumber.Size = New System.Drawing.Size(172, 22)
        Me.Chk_ShowClampingNumber.TabIndex = 10
        Me.Chk_ShowClampingNumber.Text = "Show Clamping Number"
        Me.Chk_ShowClampingNumber.UseVisualStyleBackColor = True
        '
        'chk_ParameterEingabemoeglichkeitBeiPalettenlaufSperren
        '
        Me.chk_ParameterEingabemoeglichkeitBeiPalettenlaufSperren.AutoSize = True
        Me.chk_ParameterEingabemoeglichkeitBeiPalettenlaufSperren.Font = New System.Drawing.Font("Open Sans", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chk_ParameterEingabemoeglichkeitBeiPalettenlaufSperren.ForeColor = System.Drawing.Color.White
        Me.chk_ParameterEingabemoeglichkeitBeiPalettenlaufSperren.Location = New System.Drawing.Point(9, 248)
        Me.chk_ParameterEingabemoeglichkeitBeiPalettenlaufSperren.Name = "chk_ParameterEingabemoeglichkeitBeiPalettenlaufSperren"

    End Sub

End Class
