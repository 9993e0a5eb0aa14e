' Plain holders: a dialog outcome with an optional file, and a bindable list of places.
Imports System.ComponentModel

Public Class DlgResult
    Public Property Result As DialogResult
    Public Property File As String = Nothing

End Class


Public Class ClsPalletPlaces
    Public Property Place As BindingList(Of PCDMIS_OI.PalletRun.Multi.ClsPlace)

End Class
