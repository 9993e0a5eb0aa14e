' Pairs a routine name with a bindable list of file entries, and each Item shows its path as its
' display text.
Imports System.ComponentModel
Imports System.IO

Public Class AdditionalFiles

#Region " Properties "
  
  Public Property ForRoutine As String
  ''' <summary>
  ''' Neither constructor creates this list, so it stays Nothing until it is assigned.
  ''' </summary>
  Public Property Items As BindingList(Of Item)
#End Region

#Region " Constructors "
  Public Sub New()

  End Sub
  Public Sub New(routineName As String)
    ForRoutine = routineName
  End Sub

#End Region

  Private Function Extensions() As String()
    Dim toRet() As String = {".PRG", ".~PRG", ".^PRG", ".CAD", ".cfg", ".val", ".ce_cfg", ".MiniRoutines.xml"}
    Return toRet
  End Function

End Class

Public Class Item
  Public Property Path As String

  Public Sub New()

  End Sub
  ''' <summary>
  ''' List controls bound to Items show this path.
  ''' </summary>
  Public Overrides Function ToString() As String
    Return Path
  End Function
End Class
