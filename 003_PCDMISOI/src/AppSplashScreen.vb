Public Class AppSplashScreen

    Dim nStartPos As Point
    Dim nDragPos As Point

    Private Sub SplashScreen_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Zentrierung der Form und Positionierung
        Dim myX As Integer
        Dim myY As Integer
        ' Integer assignment rounds the quotient. For example, a working width of 1920 and a form
        ' width of 760 give X 580, and a height gap of 822 divided by 5 gives 164.4, so Y is 164.
        myX = (Screen.PrimaryScreen.WorkingArea.Width - Me.Width) / 2
        myY = (Screen.PrimaryScreen.WorkingArea.Height - Me.Height) / 5

        Me.Location = New Point(myX, myY)

        Pbar.Style = ProgressBarStyle.Marquee
        ' Only the first '|'-separated segment counts, with all slashes removed and uppercased, so
        ' '/debug|x' gives DEBUG.
        If Command().ToString.Trim <> "" Then
            Dim args() As String = Command().ToString.Split({"|"c})
            If args.Length > 0 Then
                Dim CMD As String = ""
                CMD = args(0).Trim.Replace("/", "").ToUpper
                If CMD = "DEBUG" OrElse CMD = "LOG" OrElse CMD = "LOGGING" Then
                    DebugMode = True
                End If
            End If
        End If

        ' Child controls get the same handlers, so pressing a label or the picture also drags the
        ' window.
        For Each MyControl In ListControls(Me)
            AddHandler MyControl.MouseDown, AddressOf Splash_MouseDown
            AddHandler MyControl.MouseMove, AddressOf Splash_MouseMove
        Next

        Dim appTitleText As String
        'Application title |=> Wenn Title null ist dann AssemblyName
        If My.Application.Info.Title <> "" Then
            appTitleText = My.Application.Info.AssemblyName
        Else
            appTitleText = System.IO.Path.GetFileNameWithoutExtension(My.Application.Info.AssemblyName)
        End If

        'Update version info
        Dim version As FileVersionInfo = FileVersionInfo.GetVersionInfo(Application.ExecutablePath)

        Dim noteBetaVersion As String =
            If(APPSetting.IsBETAVersion,
               String.Format("{0}   {1} (BETA)", appTitleText, AppVersion),
               String.Format("{0}   {1}", appTitleText, AppVersion))

        ApplicationTitle.Text = noteBetaVersion

        ' Copyright info
        Copyright.Text = String.Format("{0} - {1}", My.Application.Info.Copyright, version.FileMinorPart)

    End Sub

    Private Sub Splash_MouseDown(sender As Object, e As MouseEventArgs) Handles Me.MouseDown

        If e.Button = Windows.Forms.MouseButtons.Left Then
            nStartPos = Me.Location
            nDragPos = Me.PointToScreen(New Point(e.X, e.Y))
        End If

    End Sub

    Private Sub Splash_MouseMove(sender As Object, e As MouseEventArgs) Handles Me.MouseMove

        If e.Button = Windows.Forms.MouseButtons.Left Then
            Dim p2 As Point = Me.PointToScreen(New Point(e.X, e.Y))
            ' Both points pass through the same PointToScreen, so their difference is the cursor's
            ' travel. For example, start (100,50), press (300,200) and move (320,190) give
            ' (120,40).
            Me.Location = New Point(nStartPos.X + p2.X - nDragPos.X, nStartPos.Y + p2.Y - nDragPos.Y)
        End If

    End Sub

End Class
