Namespace PcDmisCommands
''' <summary>
''' Store PCDMIS commans sort by groups
''' </summary>
Public Class PcdCommand

    ''' <summary>
    ''' The list properties start as Nothing; whoever fills this object must create each list before
    ''' adding to it.
    ''' </summary>
    Property MODE As List(Of Mode)
    ''' <summary>
    ''' Holds a single tip, not a list.
    ''' </summary>
    Property FIRSTTIP As Tip
    Property ALIGNMENT As List(Of Alignment)
    Property OIPart As OiPart
    Property Group As List(Of PcdGroup)

End Class
''' <summary>
''' Class for MODE command
''' </summary>
Public Class Mode
    ''' <summary>
    ''' Get/Set boolean to check for DCC
    ''' </summary>
    ''' <returns>Boolean</returns>
    Public Property IsDCC As Boolean
    ''' <summary>
    ''' Get/Set position of the command in file txt
    ''' </summary>
    Public Property Position As Integer
    ''' <summary>
    ''' Collects all variable as one string
    ''' </summary>
    Public Overrides Function ToString() As String
        ' Position comes first and the Boolean prints as True or False, e.g. "12; True".
        Return $"{Position}; {IsDCC}"
    End Function
End Class
''' <summary>
''' Class Pcdgroup for master begin and end 
''' </summary>
Public Class PcdGroup
    ''' <summary>
    ''' Get/Set groupname from INSRT command
    ''' </summary>
    ''' <value>String</value>
    Public Property ID As String
    ''' <summary>
    ''' Get/Set group state active=1 disable=0
    ''' </summary>
    ''' <value>Integer</value>
    Public Property State As Integer
    ''' <summary>
    ''' Collects all variable as one string
    ''' </summary>
    Public Overrides Function ToString() As String
        ' State prints as the plain integer, e.g. "G1; 1".
        Return $"{ID}; {State}"
    End Function
End Class

''' <summary>
''' Class Alignment for position of al cmd elements
''' </summary>
Public Class Alignment
    ''' <summary>
    ''' Get/Set alignment ID
    ''' </summary>
    ''' <value>String</value>
    Public Property ID As String
    ''' <summary>
    ''' Get/Set the start postition of the cmd
    ''' </summary>
    ''' <value>Integer</value>
    Public Property Start As Integer
    ''' <summary>
    ''' Get/Set the end postition of the cmd
    ''' </summary>
    ''' <value>Integer</value>
    Public Property [End] As Integer

    ''' <summary>
    ''' Get/Set the dcc boolean 
    ''' </summary>
    ''' <value>Boolean</value>
    Public Property DCC As Boolean

    ''' <summary>
    ''' Get/Set first after dcc boolean 
    ''' </summary>
    ''' <value>Boolean</value>
    Public Property FirstAfterDCC As Boolean

    ''' <summary>
    ''' Get/Set last before dcc boolean 
    ''' </summary>
    ''' <value>Boolean</value>
    Public Property LastBeforeDCC As Boolean

    ''' <summary>
    ''' Get/Set IsIterativ boolean 
    ''' </summary>
    ''' <value>Boolean</value>
    Public Property IsIterativ As Boolean

    ''' <summary>
    ''' Get/Set measure all value 
    ''' </summary>
    ''' <value>Integer</value>
    Public Property MeasureAll As Integer

    ''' <summary>
    ''' Get/Set where the recalled alignment comes from (toggle of INTERNAL_EXTERNAL)
    ''' </summary>
    ''' <value>AlignmentOrigin</value>
    Public Property Origin As AlignmentOrigin

    ''' <summary>
    ''' Origin of a recalled alignment
    ''' </summary>
    Public Enum AlignmentOrigin
        INTERNAL = 1
        EXTERNAL = 2
    End Enum
    ''' <summary>
    ''' Collects all variable as one string
    ''' </summary>
    Public Overrides Function ToString() As String
        ' Only ID, Start and End are shown. The DCC flags, IsIterativ and MeasureAll are left out,
        ' so two alignments can print alike, e.g. "A1; 10; 25".
        Return $"{ID}; {Start}; {[End]}"
    End Function
End Class
''' <summary>
''' Active tip class
''' </summary>
Public Class Tip
    ''' <summary>
    ''' Get/Set tip name
    ''' </summary>
    ''' <value>String</value>
    Public Property ID As String
    ''' <summary>
    ''' Get/Set tip position
    ''' </summary>
    Public Property Position As Integer
    ''' <summary>
    ''' Collects all variable as one string
    ''' </summary>
    Public Overrides Function ToString() As String
        ' Position comes before ID, the reverse of the declaration order.
        Return $"{Position}; {ID}"
    End Function
End Class
''' <summary>
''' OIParts begin and endposition in txt
''' </summary>
Public Class OiPart
    ''' <summary>
    ''' Get/Set the postitio of the OIParts command 
    ''' </summary>
    ''' <value>Integer</value>
    Public Property Start As Integer
    ''' <summary>
    ''' Get/Set the postitio of the OIParts command
    ''' </summary>
    ''' <value>Integer</value>
    Public Property [End] As Integer
    ''' <summary>
    ''' Collects all variable as one string
    ''' </summary>
    Public Overrides Function ToString() As String
        ' Start comes before End, e.g. "40; 58".
        Return $"{Start}; {[End]}"
    End Function
End Class
End Namespace
