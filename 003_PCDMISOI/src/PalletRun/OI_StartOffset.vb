' Types for binding defined start offsets: OffsetRoot wraps one Cls_Defined that holds the offset
' list.
Imports System
Imports System.ComponentModel

Namespace PalletRun
Public Class OffsetRoot
	Public Property Defined() As Cls_Defined
End Class

Public Class Cls_Defined
    Public Property StartOffsets() As BindingList(Of Cls_StartOffset)

    Public Overrides Function ToString() As String
        Return String.Format("{0}", StartOffsets)
    End Function


End Class
End Namespace
