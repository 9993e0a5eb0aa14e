''' <summary>
''' Shown when a routine of a multiple run or a pallet run was interrupted. It offers the abort
''' options enabled in the settings for that run type (APPSetting.AbortOptionsMulti or
''' AbortOptionsPallet): measure the same routine again, go on with the next routine or place, or
''' end the run through Programmabbruch. The form closes itself after the choice.
''' </summary>
Public Class FrmBeimPPAbbruch

    ''' <summary>
    ''' True for a pallet run; every other run type uses the multiple-run options.
    ''' </summary>
    Private ReadOnly Property IsPalletRun As Boolean
        Get
            Return APPSetting.Lauftyp = "Palettenlauf"
        End Get
    End Property

    Private Sub FrmBeimPPAbbruch_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Dim options As AbortOptions_ = If(IsPalletRun, APPSetting.AbortOptionsPallet, APPSetting.AbortOptionsMulti)

            ' The settings dialog keeps at least one option checked; should none be set, ending
            ' the run is still offered so the form can be left.
            BtRestart.Visible = options.Restart
            BtNext.Visible = options.NextMR
            BtAbort.Visible = options.Abort OrElse Not (options.Restart OrElse options.NextMR)

            ' Same language entries as the abort options in the settings dialog: 3 and 4 for the
            ' multiple run, 8 and 9 for the pallet run, 5 for abort in both.
            BtRestart.Text = LngText(If(IsPalletRun, 8, 3), BtRestart.Text)
            BtNext.Text = LngText(If(IsPalletRun, 9, 4), BtNext.Text)
            BtAbort.Text = LngText(5, BtAbort.Text)

            TopMost = True
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Entry index of the [PPAbbruch] language section, or fallback when it is missing or empty.
    ''' </summary>
    Private Function LngText(index As Integer, fallback As String) As String
        If Lng.PPAbbruch IsNot Nothing AndAlso Lng.PPAbbruch.Length > index AndAlso
           Not String.IsNullOrEmpty(Lng.PPAbbruch(index)) Then
            Return Lng.PPAbbruch(index)
        End If
        Return fallback
    End Function

    ''' <summary>
    ''' The interrupted routine is measured again: the row AktuellerLauf of the multiple run, or
    ''' the first entry of PalletPlaces of the pallet run. TimerMessAblaufStart starts it, as it does
    ''' for every routine of these runs.
    ''' </summary>
    Private Sub BtRestart_Click(sender As Object, e As EventArgs) Handles BtRestart.Click
        Try
            Me.Close()
            If Not IsPalletRun Then LaufStatusFarbeEinschalten()
            FrmHaupt.TimerMessAblaufStart.Start()
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Goes on with the routine after the interrupted one: the next row of the multiple run, or the
    ''' next place of PalletPlaces in the pallet run. With none left, the run ends as on Abort.
    ''' </summary>
    Private Sub BtNext_Click(sender As Object, e As EventArgs) Handles BtNext.Click
        Try
            Me.Close()
            If IsPalletRun Then
                If PalletPlaces IsNot Nothing AndAlso PalletPlaces.Count > 1 Then
                    PalletPlaces.RemoveAt(0)
                    ' -1 stands for the last place of the pallet, which MessungVorbereiten resolves.
                    If PalletPlaces(0) > -1 Then
                        APPSetting.AktuellerLaufPalette = PalletPlaces(0)
                        FrmHaupt.tbx_AktuellerLauf.Text = APPSetting.AktuellerLaufPalette
                    End If
                    FrmHaupt.TimerMessAblaufStart.Start()
                Else
                    Programmabbruch()
                End If
            Else
                AktuellerLauf += 1
                If AktuellerLauf < AnzahlProgramme Then
                    LaufStatusFarbeEinschalten()
                    FrmHaupt.TimerMessAblaufStart.Start()
                Else
                    Programmabbruch()
                End If
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub BtAbort_Click(sender As Object, e As EventArgs) Handles BtAbort.Click
        Try
            Me.Close()
            Programmabbruch()
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

End Class
