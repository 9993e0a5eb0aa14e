Partial Class FrmEinstellungen
    Inherits System.Windows.Forms.Form

    Private WithEvents ColorDialog As System.Windows.Forms.ColorDialog
    Friend WithEvents lbl_Listenpfad As System.Windows.Forms.Label
    Friend WithEvents chk_APPEinstellungenPfadWaehlbar As System.Windows.Forms.CheckBox
    Friend WithEvents lbl_Einstellungenpfad As System.Windows.Forms.Label
    Friend WithEvents lblTempOrdnerFuerMessablauf As System.Windows.Forms.Label
End Class
