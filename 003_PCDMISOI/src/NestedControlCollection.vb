''' <summary>
''' All controls of one type inside a parent control, its nested containers included.
''' </summary>
Public Class NestedControlCollection
    Inherits List(Of Control)

    Public Sub New(ByVal parent As Control, ByVal controlType As Type)
        Collect(parent, controlType)
    End Sub

    Private Sub Collect(ByVal parent As Control, ByVal controlType As Type)
        For Each ctrl As Control In parent.Controls
            If controlType.IsInstanceOfType(ctrl) Then Add(ctrl)
            If ctrl.HasChildren Then Collect(ctrl, controlType)
        Next
    End Sub
End Class
