' Stand-in for the measuring host's automation API (PCDLRN): attaching to the running host.
' There is no COM here. GetObject(, "PCDLRN.Application") and GetObject("", "PCDLRN.Application")
' in the program resolve to this module (global namespace, found before
' Microsoft.VisualBasic.Interaction). An Application registers itself when it is created, under
' the ProgId its class carries; GetObject returns the running instance registered under the class
' name asked for. With an empty path (GetObject("", class)) it creates one as CreateObject does when
' none runs (the host is single-instance); without a path it fails as the real call does.
Imports System.Reflection

Public Module HostObjects

    Private ReadOnly Running As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

    ''' <summary>Registers obj as the running instance of the ProgId its class carries.</summary>
    Friend Sub Register(obj As Object)
        Dim progId = obj.GetType().GetCustomAttribute(Of ProgIdAttribute)()
        Dim name As String = If(progId Is Nothing, obj.GetType().FullName, progId.Value)
        SyncLock Running
            Running(name) = obj
        End SyncLock
    End Sub

    Public Function GetObject(Optional PathName As String = Nothing, Optional [Class] As String = Nothing) As Object
        If Not String.IsNullOrEmpty([Class]) Then
            SyncLock Running
                Dim obj As Object = Nothing
                If Running.TryGetValue([Class], obj) Then Return obj
            End SyncLock
            If PathName IsNot Nothing AndAlso PathName = "" Then Return Interaction.CreateObject([Class])
        End If
        Throw New Exception("Cannot create ActiveX component.")
    End Function

End Module
