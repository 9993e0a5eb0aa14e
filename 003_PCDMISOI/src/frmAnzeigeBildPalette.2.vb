''' <summary>
''' Shows the current FrmHaupt.pic_Teil image stretched in a maximized, borderless, topmost window.
''' A click closes it and shows, raises and refreshes FrmHaupt again. Exceptions pass their stack
''' trace to WriteError.
''' </summary>
Public Class FrmAnzeigeBildPalette

    Private Sub FrmAnzeigeBildPalette_Load(sender As Object, e As EventArgs) Handles Me.Load

        Try

            pic_Anzeige.Image = FrmHaupt.pic_Teil.Image

        Catch ex As Exception

            Call WriteError(ex.StackTrace, True, False)

        End Try
    End Sub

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
End Class
