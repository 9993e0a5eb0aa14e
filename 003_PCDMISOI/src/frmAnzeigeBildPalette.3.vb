' Shows the image from FrmHaupt's pic_Teil in this window and, when that image is clicked, closes
' the window and brings FrmHaupt back to the front. Any exception in either step goes to
' WriteError with its stack trace.
Partial Public Class FrmAnzeigeBildPalette
    Private Sub FrmAnzeigeBildPalette_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Try
            pic_Anzeige.Image = FrmHaupt.pic_Teil.Image

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)

        End Try

    End Sub

    Private Sub Pic_Anzeige_Click(sender As Object, e As EventArgs) Handles pic_Anzeige.Click
        Try

            ' This window closes first, then FrmHaupt is shown and raised.
            Me.Close()
            With FrmHaupt
                .Show()
                .BringToFront()
                .Refresh()
            End With
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub
End Class
