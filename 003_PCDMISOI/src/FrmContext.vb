''' <summary>
''' Small borderless window that mdlContext.ShowContext places over a grid cell or picture. A click
''' on Lbl1 opens the context menu; the callers attach that handler, so this form only carries the
''' label.
''' </summary>
Public Class FrmContext

End Class
