Partial Class FrmHaupt
    Inherits System.Windows.Forms.Form

    Public Timer As FrmHaupt.MyTimers
    Friend WithEvents grb_StartOffsets As GroupBox
    Friend WithEvents Lbl_StartOffsetZ As Label
    Friend WithEvents tbx_StartOffsetZ As TextBox
    Friend WithEvents Lbl_StartOffsetY As Label
    Friend WithEvents tbx_StartOffsetY As TextBox
    Friend WithEvents Lbl_StartOffsetX As Label
    Friend WithEvents tbx_StartOffsetX As TextBox
    Friend WithEvents Pic_Gruppe As PictureBox
    Friend WithEvents dgvMessauftragListen As DataGridView
    Friend WithEvents grp_Anzeigemodus As GroupBox
    Friend WithEvents TimerProgrammEndeEinfachlauf As System.Windows.Forms.Timer
    Friend WithEvents TimerProgrammEndeMehrfachlauf As System.Windows.Forms.Timer
    Friend WithEvents TimerProgrammAngehaltenEinfachlauf As System.Windows.Forms.Timer
    Friend WithEvents TimerProgrammEndePalettenlauf As System.Windows.Forms.Timer
    Friend WithEvents DataGridViewImageColumn2 As DataGridViewImageColumn
    Friend WithEvents TimerProzesseGeschlossenEinfachlauf As System.Windows.Forms.Timer
    Friend WithEvents TimerProzesseGeschlossenMehrfachlauf As System.Windows.Forms.Timer
    Friend WithEvents TimerProzesseGeschlossenPalettenlauf As System.Windows.Forms.Timer
    Friend WithEvents TimerRahmenFarbeProzesseUmschalten As System.Windows.Forms.Timer
    Friend WithEvents lbl_ListeDerExtAusrichtungen As Label
    Friend WithEvents tbxBarkodeListenListe As TextBox
    Friend WithEvents SprungInBarcodeBereichMenu As ToolStripMenuItem
    Friend WithEvents KonfigurierenMenu As ToolStripMenuItem
    Public WithEvents TimerProgrammLaufEnde As System.Windows.Forms.Timer
    Friend WithEvents TimerProgrammAngehalten As System.Windows.Forms.Timer
    Friend WithEvents TimerProgrammAbbruchStarten As System.Windows.Forms.Timer
    Friend WithEvents TimerBCProgrammStart As System.Windows.Forms.Timer
    Friend WithEvents Process2 As Process
    Friend WithEvents butConfigPallet As Button
    Friend WithEvents dgvFictureAssignment As DataGridView
    Friend WithEvents taskmenu As ContextMenuStrip
    Friend WithEvents myToolTip As ToolTip
    Friend WithEvents dgvMessauftragListenPalettenlauf As DataGridView
    Friend WithEvents grpAnzeigemodusPalettenlauf As GroupBox
    Friend WithEvents tbxBarkodeProgrammListePalettenlauf As TextBox
    Friend WithEvents PalettenprogrammStartenMenu As ToolStripMenuItem
    Friend WithEvents ToolTipFirst As ToolTip
    Friend WithEvents RemotePanelRegister As TabPage

End Class
