' Reads and writes JSON with Newtonsoft.Json, logging any exception's stack trace through
' WriteError instead of throwing. Reads fall back to a new T, and the pallet variant clears the
' results of unused places before saving MultiPallet wrapped in a Root.
Imports System.IO
Imports Newtonsoft.Json
Imports PCDMIS_OI.PalletRun.Multi
Namespace Utils
Public Module Mdl_JsonHandling

    Public Function ReadJsonFile(Of T As New)(ByVal sFile As String) As T
        Try
            If File.Exists(sFile) Then
                Using r As New StreamReader(sFile)
                    Dim json = r.ReadToEnd
                    ' An empty file yields a default-constructed T without calling the
                    ' deserializer.
                    If json.ToString.Length = 0 Then Return New T

                    Dim Settings As JsonSerializerSettings = New JsonSerializerSettings()
                    ' Marking every error handled makes Newtonsoft skip values it cannot convert,
                    ' so a partly malformed file still returns an object.
                    Settings.Error = Sub(se, ev)
                                         ev.ErrorContext.Handled = True
                                     End Sub

                    Return JsonConvert.DeserializeObject(Of T)(json, Settings)

                End Using
            End If
        Catch ex As Exception
            Call WriteError(ex.StackTrace, True, False)
        End Try
        Return New T
    End Function

    Public Sub WriteJsonFile(Of T As New)(ByVal sFile As String, ByVal objToWrite As T, Optional ByVal append As Boolean = False)
        Try
            If Not String.IsNullOrEmpty(sFile) Then
                ' With append set, another JSON document follows the existing text.
                Using writer As New StreamWriter(sFile, append)
                    writer.Write(JsonConvert.SerializeObject(objToWrite, Formatting.Indented))
                End Using
            End If
        Catch ex As Exception
            Call WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Public Sub ModifyJsonFile(ByVal sFile As String, ByVal pallet As ClsPallets)
        Try
            If Not File.Exists(sFile) Then Return

            For Each itm As ClsPlace In pallet.Place
                ' Unused places get Result reset to Undefined, and used places keep theirs.
                itm.Result = If(itm.Use, itm.Result, ClsPlace.EResult.Undefined)
            Next
            ' The file receives MultiPallet, not the pallet argument.
            Dim pn As PalletRun.Root = New PalletRun.Root With {.MultiPallet = MultiPallet}

            Using writer As New StreamWriter(sFile)
                writer.Write(JsonConvert.SerializeObject(pn, Formatting.Indented))
            End Using
        Catch ex As Exception
            Call WriteError(ex.StackTrace, True, False)
        End Try
    End Sub
End Module
End Namespace
