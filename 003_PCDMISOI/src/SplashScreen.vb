Public Class SplashScreen

    Private Sub SplashScreen_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        'Zentrieren der Splash
        Dim nXAxis As Integer = (Screen.PrimaryScreen.WorkingArea.Width - Me.Width) / 2
        ' Dividing by five puts the splash in the upper part of the screen. For a 1040 high
        ' working area and a 298 high form, this gives 148.
        Dim nYAxis As Integer = (Screen.PrimaryScreen.WorkingArea.Height - Me.Height) / 5
        Me.Location() = New System.Drawing.Point(nXAxis, nYAxis)
        'Setzen des Stiles für die Ladeanzeige unten
        Pbar.Style = ProgressBarStyle.Marquee

        Dim AppTitle As String
        Dim AppVersionInformation As FileVersionInfo
        'Setzen der Titel und so dynamisch
        'Übergeben eines Parameters an das Programm für das Aktivierungen des Debugmodus
        If Command().ToString.Trim <> "" Then
            'Befehlszeile zerlegen
            Dim SplitComand() As String = Command().ToString.Split("|")
            'Auf Anzahl Elemente getestet
            If SplitComand.Length > 0 Then
                'Alle Sonderzeichen raus 
                Select Case SplitComand(0).Trim.Replace("/", "").ToUpper
                    ' Only the text before the first "|" counts, without slashes and in any case.
                    ' So "/debug" or "log|x" turns on DebugMode, and any other value changes
                    ' nothing.
                    Case "DEBUG", "LOG", "LOGGING"
                        DebugMode = True
                    Case Else

                End Select

            End If
        End If

        'Ab hier alle Controls untereinander verlinken fuer gleiches Draggen des Formulars
        ' The form itself is joined by the Handles clauses of both handlers.
        'Draggen des ganzen Formulares Splash setzen für alle Controls alles was auf dem Splash ist 
        For Each c As Control In ListControls(Me)
            ' Every control that ListControls returns feeds the same handlers, so pressing on a
            ' label or picture also drags the form.
            AddHandler c.MouseDown, AddressOf Splash_MouseDown
            AddHandler c.MouseMove, AddressOf Splash_MouseMove
        Next

        If My.Application.Info.Title <> "" Then
            AppTitle = My.Application.Info.AssemblyName
        Else
            AppTitle = System.IO.Path.GetFileNameWithoutExtension(My.Application.Info.AssemblyName)
        End If
        AppVersionInformation = FileVersionInfo.GetVersionInfo(System.Windows.Forms.Application.ExecutablePath)
        ApplicationTitle.Text = AppTitle & "   " & AppVersion
        Copyright.Text = String.Format("{0} - {1}", My.Application.Info.Copyright, AppVersionInformation.FileMinorPart)

    End Sub
    'Das Formular kann per drag and drop verschoben werden
    Private nStartPos, nDragPos As Point
    Private Sub Splash_MouseDown(sender As Object, e As MouseEventArgs) Handles Me.MouseDown
        If e.Button = MouseButtons.Left Then
            'die aktuelle Position der Form (links, oben)
            nStartPos = Me.Location
            'Mausposition
            nDragPos = PointToScreen(New Point(e.X, e.Y))
        End If
    End Sub
    Private Sub Splash_MouseMove(sender As Object, e As MouseEventArgs) Handles Me.MouseMove
        If e.Button = MouseButtons.Left Then
            Dim wrkPos As Point = Me.PointToScreen(New Point(e.X, e.Y))
            ' The form moves by the mouse offset since MouseDown. A start of (561,148), a press at
            ' (700,300) and a move to (720,290) give (581,138).
            Dim newX As Integer = nStartPos.X + wrkPos.X - nDragPos.X
            Dim newY As Integer = nStartPos.Y + wrkPos.Y - nDragPos.Y
            Me.Location = New Point(newX, newY)
        End If
    End Sub

End Class
