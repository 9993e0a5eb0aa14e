' Shows process-list texts in the current language and dims FrmHaupt to half opacity while it is
' open. Pressing and dragging with the left button on the form's own surface moves the window:
' MouseDown stores the grab point in XStart and YStart, and MouseMove reads it. Closing the form
' restores FrmHaupt's opacity, switching to FrmHaupt's thread first when that is required.
Partial Public Class FrmAnzeigeDerProzesse

    ''' <summary>
    ''' Cursor position inside the form when a button was pressed, in client coordinates; MouseMove
    ''' measures the drag from this point.
    ''' </summary>
    Private XStart As Integer
    Private YStart As Integer

    Private Sub FrmAnzeigeDerProzesse_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Me.Text = Lng.KommentareFuerMSGBOX(ETextlanguageMessageBox.Anzeige_Der_Prozesse)
            grpInfoProzesse.Text = Lng.KommentareFuerMSGBOX(ETextlanguageMessageBox.Anzeige_Der_Prozesse)
            lbl1.Text = Lng.KommentareFuerMSGBOX(ETextlanguageMessageBox.Liste_Der_Prozesse_1)
            lbl2.Text = Lng.KommentareFuerMSGBOX(ETextlanguageMessageBox.Liste_Der_Prozesse_2)

            Me.BackColor = Color.FromArgb(31, 56, 63)
            ' The main form stays half transparent until FormClosed sets it back to 1.0.
            FrmHaupt.Opacity = 0.5
            Me.Refresh()

        Catch ex As Exception
            Call WriteError(ex.StackTrace, True, False)
        End Try
    End Sub


    Private Sub FrmAnzeigeDerProzesse_MouseDown(sender As Object, e As MouseEventArgs) Handles Me.MouseDown
        Try
            XStart = e.Location.X
            YStart = e.Location.Y
        Catch ex As Exception
            Call WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub FrmAnzeigeDerProzesse_MouseMove(sender As Object, e As MouseEventArgs) Handles Me.MouseMove
        Try
            If e.Button = Windows.Forms.MouseButtons.Left Then
                ' Moves the form by how far the cursor is from the grab point, so the grab point
                ' stays under the cursor; pressed at X=10 and now at X=25 moves Left by 15.
                Me.Left = Me.Left + e.Location.X - XStart
                Me.Top = Me.Top + e.Location.Y - YStart
            End If
            Me.Refresh()
        Catch ex As Exception
            Call WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub FrmAnzeigeDerProzesse_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Try
            With FrmHaupt
                ' The Opacity change must run on the thread that owns FrmHaupt, so the update is
                ' marshalled there when called from another thread.
                If .InvokeRequired = True Then
                    .Invoke(Sub()
                                .Opacity = 1.0
                                .Refresh()
                            End Sub)
                Else
                    .Opacity = 1.0
                    .Refresh()
                End If
            End With

        Catch ex As Exception
            Call WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

End Class
