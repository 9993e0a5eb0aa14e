''' <summary>
''' Exposes four mode names that the constructor sets and callers may replace.
''' </summary>
Public Class ClsUse
    Public Sub New()
        Options = New String() {"Single", "Multi", "Pallet", "AddOns"}
    End Sub

    Public Property Options As String()
End Class
