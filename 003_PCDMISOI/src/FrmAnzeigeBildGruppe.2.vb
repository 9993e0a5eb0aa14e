' Shows the image read by GetImageFromFile from the BildGruppe path in the picture box when the
' form loads. Clicking the picture closes this form and brings FrmHaupt back to front. Exceptions
' in either handler are passed to WriteError with their stack trace.
Partial Public Class FrmAnzeigeBildGruppe
#Region "Anzeige Bild"
    Private Sub Pic_Anzeige_Click(sender As Object, e As EventArgs) Handles pic_Anzeige.Click
        Try
            Me.Close()
            With FrmHaupt
                .Show()
                .BringToFront()
                .Refresh()
            End With
        Catch ex As Exception
            Call WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub Frm_AnzeigeBildGruppe_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            pic_Anzeige.Image = GetImageFromFile(BildGruppe)
            Me.Refresh()
        Catch ex As Exception
            Call WriteError(ex.StackTrace, True, False)
        End Try
    End Sub
#End Region

End Class
