Imports System.ComponentModel

Public Class AdditionalFiles

    Public Property ForRoutine As String
    ''' <summary>
    ''' Neither constructor creates this list, so Items stays Nothing until a caller assigns one.
    ''' </summary>
    Public Property Items As BindingList(Of Item)

    Public Sub New()

    End Sub

    Public Sub New(routineName As String)
        ForRoutine = routineName
    End Sub

    ''' <summary>
    ''' Builds a new array on every call, and the entries keep their mixed case exactly as written,
    ''' for example ".CAD" next to ".cfg".
    ''' </summary>
    Private Function Extensions() As String()

        Return New String() {".PRG", ".~PRG", ".^PRG",
            ".CAD", ".cfg", ".val", ".ce_cfg", ".MiniRoutines.xml"}

    End Function

End Class

Public Class Item

    Public Property Path As String

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Returning Path makes a list control bound to Items show each file's path.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Path
    End Function

End Class
