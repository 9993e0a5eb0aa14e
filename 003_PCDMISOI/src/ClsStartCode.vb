''' <summary>
''' Class ClsStartCode - store the addon code output
''' </summary>
Public Class ClsStartCode
    ''' <summary>
    ''' Get/Set boolean to identify if program  can calculate
    ''' </summary>
    Public Property CanCalculate As Boolean

    ''' <summary>
    ''' Get/Set boolean to identify if a input is required
    ''' </summary>
    Public Property UseInput As Boolean

    ''' <summary>
    ''' Get/Set a list of collected PCDMIS Parts
    ''' </summary>
    Public Property Parts As List(Of Part)

End Class
''' <summary>
''' Class to collect the serial number and load them on run cycle
''' </summary>
Public Class Part
    ''' <summary>
    ''' Get/Set serial number name
    ''' </summary>
    Public Property Name As String
    ''' <summary>
    ''' Get/Set serial number value 
    ''' </summary>
    Public Property Value As String

    ''' <summary>
    ''' Get/Set serial number group index
    ''' </summary>
    Public Property Index As Integer
    ''' <summary>
    ''' Collects all variable as one string
    ''' </summary>
    Public Overrides Function ToString() As String
        ' The order is Name, Index, Value, which differs from the declaration order, e.g. Name
        ' "Serial", Index 2, Value "A7" gives "Serial; 2; A7". A Nothing name or value shows as
        ' empty text.
        Return $"{Name}; {Index}; {Value}"
    End Function
End Class
