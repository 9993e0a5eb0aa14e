#Region "Imports"

Imports System.ComponentModel

#End Region

Namespace PalletRun
	'Main object to combine all blocks together
	Public Class ClsUserValues

#Region "Declaration"

		''' <summary>
		''' Variables and areas are held in BindingLists so that grids or lists bound to them are
		''' notified when items are added or removed.
		''' </summary>
		Private _Variables As BindingList(Of ClsVariable)
		Private _Areas As BindingList(Of ClsArea)

#End Region

#Region "Properties"

		Public Property Variables As BindingList(Of ClsVariable)
			Get
				Return _Variables
			End Get
			Set(value As BindingList(Of ClsVariable))
				_Variables = value
			End Set
		End Property

		Public Property Areas As BindingList(Of ClsArea)
			Get
				Return _Areas
			End Get
			Set(value As BindingList(Of ClsArea))
				_Areas = value
			End Set
		End Property

#End Region

#Region "Methods"

#Region "Constructor"

		''' <summary>
		''' Both lists start empty rather than Nothing, so callers can add items straight after
		''' construction.
		''' </summary>
		Public Sub New()
			Variables = New BindingList(Of ClsVariable)
			Areas = New BindingList(Of ClsArea)
		End Sub

#End Region
#End Region
	End Class

	''' <summary>
	''' One user variable: an ID and comment, two flags, and its per-place values in Values.
	''' </summary>
	Public Class ClsVariable


#Region "Declaration"

		Private _ID As String
		Private _Comment As String
		Private _PreselectionString As String
		Private _Reset As Boolean
		Private _ForAll As Boolean
		Private _Values As BindingList(Of ClsValues)

#End Region

#Region "Properties"

		Public Property ID As String
			Get
				Return _ID
			End Get
			Set(value As String)
				_ID = value
			End Set
		End Property

		Public Property Comment As String
			Get
				Return _Comment
			End Get
			Set(value As String)
				_Comment = value
			End Set
		End Property

		Public Property PreselectionString As String
			Get
				Return _PreselectionString
			End Get
			Set(value As String)
				_PreselectionString = value
			End Set
		End Property

		Public Property Reset As Boolean
			Get
				Return _Reset
			End Get
			Set(value As Boolean)
				_Reset = value
			End Set
		End Property

		Public Property ForAll As Boolean
			Get
				Return _ForAll
			End Get
			Set(value As Boolean)
				_ForAll = value
			End Set
		End Property

		Public Property Values As BindingList(Of ClsValues)
			Get
				Return _Values
			End Get
			Set(value As BindingList(Of ClsValues))
				_Values = value
			End Set
		End Property
#End Region

#Region "Methods"

#Region "Constructor"

		''' <summary>
		''' Values is not created here and stays Nothing until assigned, unlike the lists of
		''' ClsUserValues.
		''' </summary>
		Public Sub New()
		End Sub

#End Region

		Public Overrides Function ToString() As String
			Return String.Format("{0}, {1}",
								 ID,
								 Values)
		End Function
#End Region

	End Class

	''' <summary>
	''' A single value paired with the place it belongs to, both held as text.
	''' </summary>
	Public Class ClsValues

#Region "Declaration"

		Private _Place As String
		Private _Value As String

#End Region

#Region "Properties"

		Public Property Place As String
			Get
				Return _Place
			End Get
			Set(value As String)
				_Place = value
			End Set
		End Property

		Public Property Value As String
			Get
				Return _Value
			End Get
			Set(value As String)
				_Value = value
			End Set
		End Property
#End Region

#Region "Methods"

#Region "Constructor"

		Public Sub New()
		End Sub

#End Region

		''' <summary>
		''' Only Value is shown, so a bound list or combo box displays the value text without the
		''' place.
		''' </summary>
		Public Overrides Function ToString() As String
			Return String.Format("{0}",
								 Value)
		End Function
#End Region

	End Class

	Public Class ClsArea

#Region "Declaration"

		Private _ID As String
		Private _Checked As Boolean

#End Region

#Region "Properties"

		Public Property ID As String
			Get
				Return _ID
			End Get
			Set(value As String)
				_ID = value
			End Set
		End Property

		Public Property Checked As Boolean
			Get
				Return _Checked
			End Get
			Set(value As Boolean)
				_Checked = value
			End Set
		End Property
#End Region

#Region "Methods"

#Region "Constructor"

		Public Sub New()
		End Sub

#End Region

		''' <summary>
		''' Produces the ID followed by the flag, for example ID "A1" with Checked True gives "A1,
		''' True".
		''' </summary>
		Public Overrides Function ToString() As String
			Return String.Format("{0}, {1}",
								 ID,
								 Checked)
		End Function
#End Region

	End Class

#Region "Allignments"

	''' <summary>
	''' Top of the offset structure; there is no constructor that creates Defined, so it stays
	''' Nothing until assigned.
	''' </summary>
	Public Class OffsetRoot

#Region "Declarations"

		Private _Defined As Cls_Defined
#End Region

#Region "Properties"

		Public Property Defined As Cls_Defined
			Get
				Return _Defined
			End Get
			Set(value As Cls_Defined)
				_Defined = value
			End Set
		End Property
#End Region

	End Class

	Public Class Cls_Defined

#Region "Declarations"

		Private _StartOffsets As BindingList(Of Cls_StartOffset)
#End Region

#Region "Properties"

		Public Property StartOffsets As BindingList(Of Cls_StartOffset)
			Get
				Return _StartOffsets
			End Get
			Set(value As BindingList(Of Cls_StartOffset))
				_StartOffsets = value
			End Set
		End Property
#End Region

#Region "Constructor"
		''' <summary>
		''' StartOffsets is not created here and stays Nothing until assigned.
		''' </summary>
		Public Sub New()
		End Sub
		Public Overrides Function ToString() As String
			Return String.Format("{0}",
								 StartOffsets)
		End Function
#End Region
	End Class

	''' <summary>
	''' A named start offset with X, Y and Z components.
	''' </summary>
	Public Class Cls_StartOffset

#Region "Declarations"

		Private _ID As String
		Private _X As Double
		Private _Y As Double
		Private _Z As Double
#End Region

#Region "Properties"

		Public Property ID As String
			Get
				Return _ID
			End Get
			Set(value As String)
				_ID = value
			End Set
		End Property

		Public Property X As Double
			Get
				Return _X
			End Get
			Set(value As Double)
				_X = value
			End Set
		End Property

		Public Property Y As Double
			Get
				Return _Y
			End Get
			Set(value As Double)
				_Y = value
			End Set
		End Property

		Public Property Z As Double
			Get
				Return _Z
			End Get
			Set(value As Double)
				_Z = value
			End Set
		End Property
#End Region

#Region "Constructor"
		Public Sub New()
		End Sub

		''' <summary>
		''' Joins the fields with semicolons and formats numbers in the current culture, so ID "P1",
		''' X 1.5, Y 0, Z -2 gives "P1; 1.5; 0; -2" under an English culture.
		''' </summary>
		Public Overrides Function ToString() As String
			Return String.Format("{0}; {1}; {2}; {3}",
								 ID,
								 X,
								 Y,
								 Z)
		End Function
#End Region
	End Class

#End Region

End Namespace
