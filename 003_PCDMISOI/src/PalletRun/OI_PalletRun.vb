Imports System.ComponentModel

Namespace PalletRun
''' <summary>
''' Class in which the all variables are grouped up in userinterface.
''' </summary>
    Public Class ClsUserValues
    ''' <summary>
    ''' Both lists are created with the object, so they are not Nothing unless replaced.
    ''' </summary>
    Public Property Variables As New BindingList(Of ClsVariable)
    Public Property Areas As New BindingList(Of ClsArea)

End Class

''' <summary>
''' Class for variable information.
''' </summary>
Public Class ClsVariable
    Public Property ID As String
    Public Property Comment As String
    Public Property PreselectionString As String
    Public Property Reset As Boolean
    Public Property ForAll As Boolean
    ''' <summary>
    ''' Values is not created here and stays Nothing until it is set.
    ''' </summary>
    Public Property Values As BindingList(Of ClsValues)

    Public Overrides Function ToString() As String
        ' Values is formatted by the list's own ToString, not item by item.
        Return String.Format("{0}, {1}", ID, Values)
    End Function

End Class

''' <summary>
''' Class for variable value information.
''' </summary>
Public Class ClsValues
    Public Property Place As String
    Public Property Value As String
    Public Overrides Function ToString() As String
        Return String.Format("{0}", Value)
    End Function

End Class

''' <summary>
''' Class for information about the enabled area(s)
''' </summary>
Public Class ClsArea
    Public Property ID As String
    Public Property Checked As Boolean

    Public Overrides Function ToString() As String
        Return String.Format("{0}, {1}", ID, Checked)
    End Function
End Class

End Namespace
