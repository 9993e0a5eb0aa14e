Partial Class FrmEinstellungen
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblAplicationFullName As Label
End Class
