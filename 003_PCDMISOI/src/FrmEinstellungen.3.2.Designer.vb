Partial Class FrmEinstellungen
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblBarcodeStartFile As Label
End Class
