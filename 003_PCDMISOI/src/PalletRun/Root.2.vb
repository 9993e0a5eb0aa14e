' Wrapper holding one Multi value, set through the constructor or the property.
Namespace PalletRun
Public Class Root

	Public Sub New()
	End Sub

	Public Sub New(ByVal multiPallet As Multi)
		Me.MultiPallet = multiPallet
	End Sub

	Public Property MultiPallet() As Multi

End Class
End Namespace
