''' <summary>
''' Wait window shown while the measuring software is started, a routine is prepared or a pallet
''' run is set up. It has no buttons; the callers close it when the work is done.
''' </summary>
Public Class FrmWarten

    Private Sub FrmWarten_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' The first entry of the [AnzeigeWarten] language section is the text; without a
            ' loaded language the designer text stays.
            If Lng.AnzeigeWarten IsNot Nothing AndAlso Lng.AnzeigeWarten.Length > 1 AndAlso
               Not String.IsNullOrEmpty(Lng.AnzeigeWarten(1)) Then
                LblWarten.Text = Lng.AnzeigeWarten(1)
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

End Class
