Imports System.Windows.Forms
Imports Newtonsoft.Json

Imports System.IO
Imports PCDMIS_OI.PalletRun



Namespace Utils
''' <summary>
''' Holds the row and column lists of TlpCells entries.
''' </summary>
Public Class TlpHelper
    Public Property Row As List(Of TlpCells)
    Public Property Col As List(Of TlpCells)
End Class


Public Class TlpCells
    Public Property Index As Integer
    Public Property Show As Boolean
    Public Property Original As Integer

    ''' <summary>
    ''' Formats the cell as "Index; Original; Show", for example "2; 3; True".
    ''' </summary>
    Public Overrides Function ToString() As String
        Return $"{Index}; {Original}; {Show}"
    End Function
End Class

Module Mdl_Handler

    ''' <summary>
    ''' Swaps DimGray and White in the control's current image to match its new Enabled state:
    ''' enabled turns DimGray to White, disabled turns White to DimGray. A PictureBox is handled
    ''' first and returns early, and senders of any other type are ignored.
    ''' </summary>
    Public Sub MenuItem_EnabledChanged(sender As Object, e As EventArgs)
        Dim P = TryCast(sender, PictureBox)
        If P IsNot Nothing Then
            P.Image = If(P.Enabled, RecolorImage(P.Image, Color.DimGray, Color.White), RecolorImage(P.Image, Color.White, Color.DimGray))
            Return
        End If
        Dim B = TryCast(sender, Button)
        If B IsNot Nothing Then
            B.BackgroundImage = If(B.Enabled, RecolorImage(B.BackgroundImage, Color.DimGray, Color.White), RecolorImage(B.BackgroundImage, Color.White, Color.DimGray))
        End If
    End Sub

    ''' <summary>
    ''' Hover colour comes from the parent's back colour through ChangeColor at 0.6, which moves
    ''' each channel 20% of the way to white: a channel of 100 becomes 155 × 0.2 + 100 = 131.
    ''' </summary>
    Public Sub Control_MouseMove(sender As Object, e As MouseEventArgs)
        Dim C = TryCast(sender, Control)
        If C?.Enabled = True Then
            C.BackColor = ChangeColor(C.Parent.BackColor, 0.6)
        End If

    End Sub

    Public Sub Control_MouseLeave(sender As Object, e As EventArgs)
        Dim C = TryCast(sender, Control)
        ' Disabled controls keep their colour; enabled ones go back to transparent when the mouse
        ' leaves.
        If C?.Enabled = True Then
            C.BackColor = Color.Transparent
        End If
    End Sub

    ''' <summary>
    ''' Alpha is kept. At 0.5 the colour is unchanged. Above 0.5 each channel moves toward 255 by
    ''' (percent − 0.5) × 2 of the gap. Below 0.5 each channel is scaled by percent × 2, so 0.25
    ''' halves it.
    ''' </summary>
    Private Function ChangeColor(ByVal Col As Color, ByVal percent As Double) As Color
        Select Case percent
            Case 0.5
                Return Col
            Case Is > 0.5
                Return Color.FromArgb(Col.A,
                                      CInt((255 - Col.R) * ((percent - 0.5) * 2) + Col.R),
                                      CInt((255 - Col.G) * ((percent - 0.5) * 2) + Col.G),
                                      CInt((255 - Col.B) * ((percent - 0.5) * 2) + Col.B))
            Case Else
                Return Color.FromArgb(Col.A,
                                      CInt(Col.R * percent * 2),
                                      CInt(Col.G * percent * 2),
                                      CInt(Col.B * percent * 2))
        End Select
    End Function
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
