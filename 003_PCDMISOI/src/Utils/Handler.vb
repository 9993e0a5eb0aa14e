Namespace Utils

#Region "class TlpHelper"

Public Class TlpHelper
    Property Row As List(Of TlpCells)
    Property Col As List(Of TlpCells)
End Class
Public Class TlpCells
    Property Index As Integer
    Property Show As Boolean
    Property Original As Integer
    Public Overrides Function ToString() As String
        ' The order is Index, Original, Show, not declaration order.
        Return String.Format("{0}; {1}; {2}", Index, Original, Show)
    End Function
End Class
#End Region

Public Module Mdl_Handler

#Region "RecolorImage"
    ''' <summary>
    ''' The sender must be a PictureBox. DimGray and White are swapped in its image on each change.
    ''' </summary>
    Public Sub MenuItem_EnabledChanged(sender As Object, e As EventArgs)
        Dim pb As PictureBox = sender
        pb.Image = If(pb.Enabled, RecolorImage(pb.Image, Color.DimGray, Color.White), RecolorImage(pb.Image, Color.White, Color.DimGray))
    End Sub
#End Region

#Region "ChangeColor"
    Public Sub Control_MouseMove(sender As Object, e As MouseEventArgs)
        Dim lb As Control = TryCast(sender, Control)
        ' 0.6 moves the parent colour 20 % toward white. A channel of 100 becomes 131.
        If lb?.Enabled Then lb.BackColor = ChangeColor(CType(lb.Parent, Control).BackColor, 0.6)
    End Sub

    Public Sub Control_MouseLeave(sender As Object, e As EventArgs)
        Dim lb As Control = TryCast(sender, Control)
        If lb?.Enabled Then lb.BackColor = Color.Transparent
    End Sub

    ''' <summary>
    ''' 0.5 keeps the colour. Higher values blend toward white, lower ones scale toward black. Alpha
    ''' is kept.
    ''' </summary>
    Private Function ChangeColor(Col As Color, percent As Double) As Color
        Select Case percent
            Case 0.5
                Return Col
            Case Is > 0.5
                Return Color.FromArgb(Col.A, CInt((255 - Col.R) * ((percent - 0.5) * 2) + Col.R), CInt((255 - Col.G) * ((percent - 0.5) * 2) + Col.G), CInt((255 - Col.B) * ((percent - 0.5) * 2) + Col.B))
            Case Else
                Return Color.FromArgb(Col.A, CInt(Col.R * percent * 2), CInt(Col.G * percent * 2), CInt(Col.B * percent * 2))
        End Select
    End Function
#End Region

End Module

Public Module Mdl_JsonHandling

    ''' <summary>
    ''' Returns a new T when the file is missing, empty or throws. Exceptions are logged with their
    ''' stack trace only.
    ''' </summary>
    Public Function ReadJsonFile(Of T As New)(sFile As String) As T
        Try
            If File.Exists(sFile) Then
                Using sr As StreamReader = New StreamReader(sFile)
                    Dim data As Object = sr.ReadToEnd
                    If data.ToString.Length = 0 Then Return New T
                    Dim settings As New JsonSerializerSettings()
                    ' Marking every deserialization error as handled lets parsing skip bad members
                    ' instead of failing the whole read.
                    AddHandler settings.Error, Sub(se As Object, ev As Serialization.ErrorEventArgs)
                                                   ev.ErrorContext.Handled = True
                                               End Sub
                    Return JsonConvert.DeserializeObject(Of T)(data, settings)
                End Using
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        Return New T
    End Function

    ''' <summary>
    ''' Writes indented JSON. An empty or Nothing path writes nothing, and append adds the text
    ''' after the file's existing content.
    ''' </summary>
    Public Sub WriteJsonFile(Of T As New)(sFile As String, objToWrite As T, Optional append As Boolean = False)
        Try
            If Not String.IsNullOrEmpty(sFile) Then
                Using sw As StreamWriter = New StreamWriter(sFile, append)
                    sw.Write(JsonConvert.SerializeObject(objToWrite, Formatting.Indented))
                End Using
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Public Sub ModifyJsonFile(sFile As String, pallet As Multi.ClsPallets)
        Try
            ' The file is only rewritten if it already exists.
            If File.Exists(sFile) Then
                ' Places not in use have their Result reset to NotDefined before saving, while
                ' places in use keep their Result.
                For Each p In pallet.Place
                    p.Result = If(p.Use, p.Result, Multi.ClsPlace.EResult.NotDefined)
                Next

                Dim JRoot = New Root With {.MultiPallet = MultiPallet}
                Using sw As StreamWriter = New StreamWriter(sFile)
                    sw.Write(JsonConvert.SerializeObject(JRoot, Formatting.Indented))
                End Using
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

End Module

End Namespace
