Partial Class FrmHaupt
    Inherits System.Windows.Forms.Form
    
End Class
