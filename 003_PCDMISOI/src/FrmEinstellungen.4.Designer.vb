Partial Class FrmEinstellungen
    Inherits System.Windows.Forms.Form

    Friend WithEvents chkBestaetigungBeiPPStartMitBCOhneBestaetigungEinfachlauf As System.Windows.Forms.CheckBox
    Friend WithEvents grpStartoptionMehrfachlauf As System.Windows.Forms.GroupBox
    Friend WithEvents grpStartoptionPalettenlauf As System.Windows.Forms.GroupBox
    Friend WithEvents grpEinzellauf As System.Windows.Forms.GroupBox
    Friend WithEvents grpMehrfachlauf As System.Windows.Forms.GroupBox
    Friend WithEvents grpPalettenlauf As System.Windows.Forms.GroupBox
    Friend WithEvents chkNachLadenVomProgrammZuVorrichtungWechseln As System.Windows.Forms.CheckBox
    Friend WithEvents chkNachProgrammStartRemotePanelAktivierenEinfachlauf As System.Windows.Forms.CheckBox
    Friend WithEvents chkNachProgrammStartRemotePanelAktivierenMehrfachlauf As System.Windows.Forms.CheckBox
    Friend WithEvents chkNachProgrammStartRemotePanelAktivierenPalettenlauf As System.Windows.Forms.CheckBox
    Friend WithEvents chkSaveCloseProgramOptionEverytime As System.Windows.Forms.CheckBox
    Friend WithEvents lblStartProgrammNameEinfachlauf As System.Windows.Forms.Label
    Friend WithEvents chkNachEinscannenImmerEinProgrammStartenEinfachlauf As System.Windows.Forms.CheckBox
    Friend WithEvents lblStartProgrammNamePalettenlauf As System.Windows.Forms.Label
    Friend WithEvents chkNachEinscannenImmerEinProgrammStartenPalettenlauf As System.Windows.Forms.CheckBox
    Friend WithEvents butProgrammSetzenEinfachlauf As System.Windows.Forms.Button
    Friend WithEvents butProgrammSetzenPalettenlauf As System.Windows.Forms.Button
    Friend WithEvents TabAddOns As System.Windows.Forms.TabPage
    Friend WithEvents GrpUseAddOns As System.Windows.Forms.GroupBox
    Friend WithEvents dgvUseAddOnBeforeProgramStart As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents chkUseAddOnIfProgramClosed As System.Windows.Forms.CheckBox
    Friend WithEvents dgvUseAddOnIfProgramClosed As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridViewTextBoxColumn5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents chkUseAddOnBeforeProgramClose As System.Windows.Forms.CheckBox
    Friend WithEvents dgvUseAddOnBeforeProgramClose As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridViewTextBoxColumn4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents chkUseAddOnBeforeProgramStart As System.Windows.Forms.CheckBox
    Friend WithEvents taskmenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents chkStartBarcodeReadingByHand As System.Windows.Forms.CheckBox
    Friend WithEvents butSetFile As System.Windows.Forms.Button
    Friend WithEvents chkReadBarcodeFromFile As System.Windows.Forms.CheckBox
    Friend WithEvents tabsEinstellungen As System.Windows.Forms.TabControl
    Friend WithEvents chkUseAddOnAfterReceivedDataFromBarCodeReader As System.Windows.Forms.CheckBox
    Friend WithEvents dgvUseAddOnAfterReceivedDataFromBarCodeReader As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents chkUseAddOnAfterReceivedDataFromBarCodeReaderForTheTextBox As System.Windows.Forms.CheckBox
    Friend WithEvents dgvUseAddOnAfterReceivedDataFromBarCodeReaderForTheTextBox As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents chkActivateLastStatus As System.Windows.Forms.CheckBox
End Class
