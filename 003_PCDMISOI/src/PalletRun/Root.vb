Namespace PalletRun
#Region "alternative classes"

	''' <summary>
	''' Wraps a single Multi in MultiPallet; the parameterless constructor leaves it Nothing, and
	''' the other constructor sets it directly.
	''' </summary>
	Public Class Root

#Region "Declaration"

		Private _MultiPallet As Multi

#End Region

#Region "Properties"

		Public Property MultiPallet As Multi
			Get
				Return _MultiPallet
			End Get
			Set(value As Multi)
				_MultiPallet = value
			End Set
		End Property
#End Region

#Region "Constructor"

		Public Sub New()
		End Sub

		Public Sub New(multiPallet As Multi)
			Me.MultiPallet = multiPallet
		End Sub

#End Region

	End Class

#End Region

End Namespace
