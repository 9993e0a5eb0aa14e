Imports System.ComponentModel
Imports System.Windows.Forms.VisualStyles
Imports System.Math
Imports System.Threading
Imports PCDMIS_OI.PCDLRN
Imports PCDMIS_OI.PcdParser
Imports Engine_PCDLRN
Imports CsPcdParser
Imports Engine
Imports System.Threading.Thread


Partial Public Class FrmHaupt
    Inherits System.Windows.Forms.Form

End Class
