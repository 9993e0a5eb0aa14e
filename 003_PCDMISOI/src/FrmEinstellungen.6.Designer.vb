Partial Class FrmEinstellungen
    Inherits System.Windows.Forms.Form

    Friend WithEvents PanPcd As System.Windows.Forms.Panel
    Friend WithEvents grb_PCDMIS As System.Windows.Forms.GroupBox
    Friend WithEvents lblWarningLimitUnit As System.Windows.Forms.Label
    Friend WithEvents lblWarningLimit As System.Windows.Forms.Label
    Friend WithEvents lblTimes2 As System.Windows.Forms.Label
    Friend WithEvents lblWaitTimeOnStartPCDMIS As System.Windows.Forms.Label
    Friend WithEvents lblTimes As System.Windows.Forms.Label
    Friend WithEvents lblShutDownCounter As System.Windows.Forms.Label
    Friend WithEvents but_PfadSaetzen As System.Windows.Forms.Button
    Friend WithEvents chk_ProgrammHauptAuswaehlen As System.Windows.Forms.CheckBox
    Friend WithEvents lbl_Bs_3 As System.Windows.Forms.Label
    Friend WithEvents lbl_Bs_2 As System.Windows.Forms.Label
    Friend WithEvents lbl_Bs_1 As System.Windows.Forms.Label
    Friend WithEvents chk_ProgrammkopieAnlegen As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_PcdAutoStart As System.Windows.Forms.CheckBox
    Friend WithEvents chk_Unsichtbar As System.Windows.Forms.CheckBox
    Friend WithEvents tlpName As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents PanName As System.Windows.Forms.Panel
    Friend WithEvents Tlp1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents chk_PPLogdateiSchreiben As System.Windows.Forms.CheckBox
    Friend WithEvents chkZuletztVerwendeteVariablenwertFuerJedesProgrammVorschlagen As System.Windows.Forms.CheckBox
    Friend WithEvents ChUsePageSingle As System.Windows.Forms.CheckBox
    Friend WithEvents ChUsePagePallet As System.Windows.Forms.CheckBox
    Friend WithEvents ChUsePageMulti As System.Windows.Forms.CheckBox
    Friend WithEvents ChUsePageAddOns As System.Windows.Forms.CheckBox
    Friend WithEvents GbUseOptions As System.Windows.Forms.GroupBox

    Friend WithEvents TlpSettings As TableLayoutPanel
    Friend WithEvents LblGeneral As Label
    Friend WithEvents LblPcDmis As Label
    Friend WithEvents LblSingle As Label
    Friend WithEvents LblMulti As Label
    Friend WithEvents LblPallet As Label
    Friend WithEvents LblAddOns As Label


    Friend WithEvents rbtNurEinmal As CustControl.CustRadioButton
    Friend WithEvents rbtImmer As CustControl.CustRadioButton
    Friend WithEvents rbtEinstellungenMehrfachlauf As CustControl.CustRadioButton
    Friend WithEvents rbtListeMehrfachlauf As CustControl.CustRadioButton
    Friend WithEvents rbtEinstellungenPalettenlauf As CustControl.CustRadioButton
    Friend WithEvents rbtListePalettenlauf As CustControl.CustRadioButton
    Friend WithEvents BtChangePath As Button
    Friend WithEvents LblListPath As Label
    Friend WithEvents ChkUseSplittPattern As CheckBox
    Friend WithEvents GrpStartOffset As GroupBox
    Friend WithEvents DgvStartOffsets As DataGridView
    Friend WithEvents ChkUseDefinedStartOffset As CheckBox
    Friend WithEvents chkPalettenlauf As CheckBox
    Friend WithEvents ChShowImageAfterLoadRoutine As CheckBox
    Friend WithEvents cbx_Name_4 As CustControl.CustomComboBox
    Friend WithEvents cbx_Name_3 As CustControl.CustomComboBox
    Friend WithEvents cbx_Name_2 As CustControl.CustomComboBox
    Friend WithEvents cbx_Name_1 As CustControl.CustomComboBox
    Friend WithEvents ChbEnableMultiPallet As CheckBox
    Friend WithEvents ChkPresetDefinedStartOffset As CheckBox
    Friend WithEvents TbRoutineKopiePath As CustControl.CustomTextBox
    Friend WithEvents tbxWarningLimit As CustControl.CustomTextBox
    Friend WithEvents tbxWaitTimeOnStartPCDMIS As CustControl.CustomTextBox
End Class
