' Shows the image for the measurement program chosen on the main form before a run starts. Load
' picks the image source and the visible buttons from the selected main-form tab (single, multiple
' or pallet run), the shared row index intX and several confirmation settings. When the buttons
' are hidden it sets BCFrei and arms a timer that closes the form by itself; with barcode start
' active, that timer also starts the main form's measurement timer. The main form is hidden while
' this form is open. Every close passes through FormClosing into MeClose, which resets shared
' flags, shows the main form again and runs the configured add-ons.
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Threading
Imports System.Timers

Public Class FrmBildanzeige
    ''' <summary>
    ''' Text of the main form's selected-program label. SetImage and PalletImage refresh it and use
    ''' it to find a routine-based image; PalletImage also compares its directory against the pallet
    ''' row's path.
    ''' </summary>
    Dim routineSource As String
    Dim newThread As Thread
    ''' <summary>
    ''' False from the start of Load until the layout timer has placed the buttons.
    ''' Pic_Anzeige_Click ignores clicks until then, so a click during start-up cannot close the
    ''' form.
    ''' </summary>
    Dim FormIsLoaded As Boolean

    Private Sub FrmBildanzeige_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Name of the running method, taken from the current stack frame and used only as the
        ' prefix of debug log lines.
        Dim mBaseName As String = New StackTrace().GetFrame(0).GetMethod().Name

        ' Any exception skips every later step, including hiding the main form and starting the
        ' layout timer, so FormIsLoaded then stays False.
        Try
            'Aktionstaste für start prüfen
            FormIsLoaded = False
            ' Each of these flags, when True, makes the confirmation buttons visible and keeps the
            ' auto-close timer off for one case: single run with barcode, single run manual,
            ' pallet run with barcode, pallet run manual.
            Dim meVisible As Boolean
            Dim meVisiblePN As Boolean
            Dim meVisibleP As Boolean
            Dim meVisiblePNP As Boolean

            meVisible = APPSetting.BestaetigungBeiPPStartMitBCOhneBestaetigungEinfachlauf 'für BC-Start
            meVisiblePN = APPSetting.BestaetigungBeiPPStartManuellOhneBestaetigungEinfachlauf 'für manuellen Start

            meVisibleP = APPSetting.BestaetigungBeiPPStartMitBCOhneBestaetigungPalettenlauf 'für BC-Start
            meVisiblePNP = APPSetting.BestaetigungBeiPPStartManuellOhneBestaetigungPalettenlauf 'für manuellen Start

            ' True only when all three conditions hold. The value is logged and handed to
            ' PalletImage.
            Dim isPromptShow As Boolean = APPSetting.ShowImageAfterLoadRoutine AndAlso APPSetting.BestaetigungBeiPPStartManuellOhneBestaetigungPalettenlauf AndAlso MRManuelLoaded

            If DebugMode Then Mdl_ErrorLog.WriteLogFile($"PRC: {mBaseName}; Show image prompt = {isPromptShow}")

            'beide Button aktivieren, falls einer aktiv sein soll
            If isPromptShow Then
                meVisiblePNP = True
            End If

            'Text Form2 setzen
            Text = Lng.Bildanzeige(1)
            but_Abbrechen.Text = Lng.Bildanzeige(2)
            but_Weiter.Text = Lng.Bildanzeige(3)
            butZurVorrichtungsansichtGehen.Text = Lng.Bildanzeige(4)
            ' Select Case True runs the first Case whose reference comparison with the selected
            ' tab is True. If no tab matches, buttons and image keep their designer state and no
            ' auto-close timer is armed.
            Dim selectedTab As TabPage = FrmHaupt.RegisterKarten.SelectedTab
            Select Case True
                Case selectedTab Is FrmHaupt.EinzelllaufRegister
                    Select Case APPSetting.StartMitBarCodeActiv
                        Case True
                            ' When PicWithRMClick is set, button visibility is left as it is, but
                            ' BCFrei is still set below.
                            If Not PicWithRMClick Then
                                'Button1
                                but_Weiter.Visible = meVisible
                                but_Abbrechen.Visible = meVisible
                                butZurVorrichtungsansichtGehen.Visible = False
                            End If
                            ' With the buttons hidden there is no user confirmation, so BCFrei is
                            ' set at once, as the Weiter button would do.
                            If meVisible = False Then APPSetting.BCFrei = True
                        Case False
                            If Not PicWithRMClick Then
                                'Button1
                                but_Weiter.Visible = meVisiblePN
                                but_Abbrechen.Visible = meVisiblePN
                                butZurVorrichtungsansichtGehen.Visible = False
                            End If
                            If meVisiblePN = False Then APPSetting.BCFrei = True
                    End Select
                    'Bild anzeigen
                    With FrmHaupt.dgvMessauftragEinzell
                        ' A value of -1 means no row is selected and the picture stays empty. An
                        ' index past the last row throws and ends Load through the catch block.
                        If intX > -1 Then
                            Dim imageFile As Object = .Rows(intX).Cells("BildPfad_Einzell").Value

                            If DebugMode Then
                                Mdl_ErrorLog.WriteLogFile($"PRC: {mBaseName}; Single run row number = {intX}")
                                Mdl_ErrorLog.WriteLogFile($"PRC: {mBaseName}; Single run image file = {imageFile}")
                            End If

                            pic_Anzeige.Image = GetImageFromFile(imageFile)
                        End If
                    End With
                ' The multiple run uses one setting for both barcode and manual start and never
                ' shows the fixture-view button.
                Case selectedTab Is FrmHaupt.MehrfacheLaufRegister
                    If Not PicWithRMClick Then
                        'Button1
                        but_Weiter.Visible = APPSetting.BestaetigungBeiPPStartMitBCOhneBestaetigungMehrfachlauf
                        but_Abbrechen.Visible = APPSetting.BestaetigungBeiPPStartMitBCOhneBestaetigungMehrfachlauf
                        butZurVorrichtungsansichtGehen.Visible = False
                    End If
                    If APPSetting.BestaetigungBeiPPStartMitBCOhneBestaetigungMehrfachlauf = False Then APPSetting.BCFrei = True
                    'Bild anzeigen
                    With FrmHaupt.dgvMessauftragListen
                        If intX > -1 Then
                            Dim imageFile As Object = .Rows(intX).Cells("BildPfad_Liste").Value

                            If DebugMode Then
                                Mdl_ErrorLog.WriteLogFile($"PRC: {mBaseName}; Multiple single run row number = {intX}")
                                Mdl_ErrorLog.WriteLogFile($"PRC: {mBaseName}; Multiple single run image file = {imageFile}")
                            End If

                            pic_Anzeige.Image = GetImageFromFile(imageFile)
                        End If
                    End With
                ' The pallet run is the only case that can show the fixture-view button. Its image
                ' comes from PalletImage rather than straight from a grid cell.
                Case selectedTab Is FrmHaupt.PalettenLaufRegister
                    Select Case APPSetting.StartMitBarCodeActiv
                        Case True
                            If Not PicWithRMClick Then
                                'Button1
                                but_Weiter.Visible = meVisibleP
                                but_Abbrechen.Visible = meVisibleP
                                butZurVorrichtungsansichtGehen.Visible = meVisibleP
                            End If
                            If meVisibleP = False Then APPSetting.BCFrei = True
                        Case False
                            If Not PicWithRMClick Then
                                'Button1
                                but_Weiter.Visible = meVisiblePNP
                                but_Abbrechen.Visible = meVisiblePNP
                                butZurVorrichtungsansichtGehen.Visible = meVisiblePNP
                            End If
                            If meVisiblePNP = False Then APPSetting.BCFrei = True
                    End Select
                    'Bild anzeigen
                    pic_Anzeige.Image = PalletImage(showImagePrompt:=isPromptShow)
            End Select

            ' Also reset in MeClose, so the flag is False both while this form is shown and after
            ' it closes.
            KeineSchaltflaechen = False
            'Kontroll-Timer aktivieren, falls dies von einstellungen so vorgesehen ist.
            If Not PicWithRMClick Then
                Select Case True
                    Case selectedTab Is FrmHaupt.EinzelllaufRegister
                        Select Case APPSetting.StartMitBarCodeActiv
                            Case True
                                ' The interval is the display time in seconds times 1000, clamped
                                ' to at least 1 ms because a zero interval is not accepted. For
                                ' example, 3 gives 3000 ms and 0 gives 1 ms.
                                If meVisible = False Then
                                    'Timer zum Schliessen des Formes
                                    Invoke(Sub() TimerFormSchliessenUndMessungStarten.Interval = Math.Max(1, APPSetting.AnzeigeDauerBarcodeStart * 1000))
                                    TimerFormSchliessenUndMessungStarten.Enabled = True
                                End If
                            Case False
                                If meVisiblePN = False Then
                                    'Timer zum Schliessen des Formes
                                    Invoke(Sub() TimerFormSchliessenUndMessungStarten.Interval = Math.Max(1, APPSetting.AnzeigeDauerBarcodeStart * 1000))
                                    TimerFormSchliessenUndMessungStarten.Enabled = True
                                End If
                        End Select
                    Case selectedTab Is FrmHaupt.MehrfacheLaufRegister
                        If APPSetting.BestaetigungBeiPPStartMitBCOhneBestaetigungMehrfachlauf = False Then
                            'Timer zum Schliessen des Formes
                            Invoke(Sub() TimerFormSchliessenUndMessungStarten.Interval = Math.Max(1, APPSetting.AnzeigeDauerBarcodeStart * 1000))
                            TimerFormSchliessenUndMessungStarten.Enabled = True
                        End If
                    Case selectedTab Is FrmHaupt.PalettenLaufRegister
                        Select Case APPSetting.StartMitBarCodeActiv
                            Case True
                                If meVisibleP = False Then
                                    'Timer zum Schliessen des Formes
                                    Invoke(Sub() TimerFormSchliessenUndMessungStarten.Interval = Math.Max(1, APPSetting.AnzeigeDauerBarcodeStart * 1000))
                                    TimerFormSchliessenUndMessungStarten.Enabled = True
                                End If
                            Case False
                                If meVisiblePNP = False Then
                                    'Timer zum Schliessen des Formes
                                    Invoke(Sub() TimerFormSchliessenUndMessungStarten.Interval = Math.Max(1, APPSetting.AnzeigeDauerBarcodeStart * 1000))
                                    TimerFormSchliessenUndMessungStarten.Enabled = True
                                End If
                        End Select
                End Select
            End If


            'Hauptformular verstecken
            FrmHaupt.Hide()

            ' A System.Timers.Timer raises Elapsed on a worker thread, which is why its handler
            ' marshals to the UI thread. The 20 ms delay runs the layout once the form is showing,
            ' after the main form has been hidden. A new timer is created on each load.
            TimerLocateControls = New Timers.Timer With {.Interval = 20}
            TimerLocateControls.Start()
        Catch ex As Exception
            ' Only the stack trace is logged, not the exception message.
            Mdl_ErrorLog.WriteError(ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the routine-based image for the selected program into the picture. Copying the decoded
    ''' image into a new Bitmap lets the FileStream be closed while the picture keeps a usable
    ''' image.
    ''' </summary>
    Private Sub SetImage()
        Dim mBaseName As String = New StackTrace().GetFrame(0).GetMethod().Name

        Try
            routineSource = FrmHaupt.lbl_AusgewaehltesProgramm.Text
            Dim routineBasedImageFile = ImageFileRoutineBased(routineSource)

            If DebugMode Then Mdl_ErrorLog.WriteLogFile($"PRC: {mBaseName}; Image routine based = {routineBasedImageFile}")

            ' If the file is missing or no name is returned, the current picture stays unchanged.
            If routineBasedImageFile IsNot Nothing AndAlso File.Exists(routineBasedImageFile) = True Then
                Using fstream = New FileStream(routineBasedImageFile, FileMode.Open)
                    pic_Anzeige.Image = New Bitmap(Image.FromStream(fstream))
                End Using
            End If
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the pallet-row image only if the row belongs to the selected program, otherwise the
    ''' routine-based image. It returns Nothing on any exception.
    ''' </summary>
    Private Function PalletImage(ByVal showImagePrompt As Boolean) As Image

        Dim mBaseName As String = New StackTrace().GetFrame(0).GetMethod().Name

        Try
            Dim imageFile As String = Nothing

            routineSource = FrmHaupt.lbl_AusgewaehltesProgramm.Text

            If intX > -1 Then
                With FrmHaupt.dgvMessauftragListenPalettenlauf.Rows(intX)
                    Dim cell = .Cells("Pfad_Liste")
                    ' Pfad_Liste may end with a backslash. Only one trailing backslash is removed
                    ' before the comparison.
                    Dim cellPath As String = cell.FormattedValue

                    If cellPath.EndsWith("\") Then
                        cellPath = cellPath.Substring(0, cellPath.Length - 1)
                    End If

                    ' Example: "C:\Prog\A\" becomes "C:\Prog\A", and routineSource
                    ' "C:\Prog\A\p.prg" has the directory "C:\Prog\A", so the strings match.
                    ' String.Equals compares case-sensitively, so a difference only in letter case
                    ' falls back to the routine-based image.
                    If cellPath.Equals(Path.GetDirectoryName(routineSource)) Then
                        Dim imageCell = .Cells("BildPfad_Liste")

                        imageFile = imageCell?.Value

                        If DebugMode Then
                            Mdl_ErrorLog.WriteLogFile($"PRC: {mBaseName}; Pallet run row number = {intX}")
                            Mdl_ErrorLog.WriteLogFile($"PRC: {mBaseName}; Pallet run image file = {imageFile}")
                        End If
                    End If
                End With
            End If

            ' Used both when no row matched and when the row's image cell was empty.
            If String.IsNullOrEmpty(imageFile) Then imageFile = ImageFileRoutineBased(routineSource)

            Return GetImageFromFile(imageFile)
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace)
        End Try

        Return Nothing
    End Function

    Private WithEvents TimerLocateControls As Timers.Timer
    ''' <summary>
    ''' Stopping first makes this a one-shot timer. Buttons are placed leftward from but_Weiter: X =
    ''' left button X − own width − 2×right margin − 2×border, with Y unchanged. Example: Weiter at
    ''' 800, width 150, margin 3, border 1 gives 800−150−6−2 = 642. Cancel is then placed the same
    ''' way left of the fixture button when that is visible, else left of Weiter.
    ''' </summary>
    Private Sub TimerLocateControls_Tick(sender As Object, e As EventArgs) Handles TimerLocateControls.Elapsed

        Try
            TimerLocateControls.Stop()
            ' Both branches do the same layout. Setting FormIsLoaded last means image clicks are
            ' only honoured after the buttons are in place.
            If InvokeRequired Then
                Invoke(Sub()
                           Select Case butZurVorrichtungsansichtGehen.Visible
                               Case True
                                   butZurVorrichtungsansichtGehen.Location = New Point((but_Weiter.Location.X - butZurVorrichtungsansichtGehen.Size.Width) - butZurVorrichtungsansichtGehen.Margin.Right * 2 - butZurVorrichtungsansichtGehen.FlatAppearance.BorderSize * 2, butZurVorrichtungsansichtGehen.Location.Y)
                                   but_Abbrechen.Location = New Point((butZurVorrichtungsansichtGehen.Location.X - but_Abbrechen.Size.Width) - but_Abbrechen.Margin.Right * 2 - but_Abbrechen.FlatAppearance.BorderSize * 2, but_Abbrechen.Location.Y)
                               Case False
                                   but_Abbrechen.Location = New Point((but_Weiter.Location.X - but_Abbrechen.Size.Width) - but_Abbrechen.Margin.Right * 2 - but_Abbrechen.FlatAppearance.BorderSize * 2, but_Abbrechen.Location.Y)
                           End Select
                           but_Weiter.Focus()
                           Refresh()
                           FormIsLoaded = True
                       End Sub)
            Else
                Select Case butZurVorrichtungsansichtGehen.Visible
                    Case True
                        butZurVorrichtungsansichtGehen.Location = New Point((but_Weiter.Location.X - butZurVorrichtungsansichtGehen.Size.Width) - butZurVorrichtungsansichtGehen.Margin.Right * 2 - butZurVorrichtungsansichtGehen.FlatAppearance.BorderSize * 2, butZurVorrichtungsansichtGehen.Location.Y)
                        but_Abbrechen.Location = New Point((butZurVorrichtungsansichtGehen.Location.X - but_Abbrechen.Size.Width) - but_Abbrechen.Margin.Right * 2 - but_Abbrechen.FlatAppearance.BorderSize * 2, but_Abbrechen.Location.Y)
                    Case False
                        but_Abbrechen.Location = New Point((but_Weiter.Location.X - but_Abbrechen.Size.Width) - but_Abbrechen.Margin.Right * 2 - but_Abbrechen.FlatAppearance.BorderSize * 2, but_Abbrechen.Location.Y)
                End Select
                but_Weiter.Focus()
                Refresh()
                FormIsLoaded = True
            End If
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Same layout as the timer handler, but it does not set FormIsLoaded, and exceptions are
    ''' swallowed without logging.
    ''' </summary>
    Private Sub LocateControls()
        Try
            If InvokeRequired Then
                Invoke(Sub()
                           Select Case butZurVorrichtungsansichtGehen.Visible
                               Case True
                                   butZurVorrichtungsansichtGehen.Location = New Point((but_Weiter.Location.X - butZurVorrichtungsansichtGehen.Size.Width) - butZurVorrichtungsansichtGehen.Margin.Right * 2 - butZurVorrichtungsansichtGehen.FlatAppearance.BorderSize * 2, butZurVorrichtungsansichtGehen.Location.Y)
                                   but_Abbrechen.Location = New Point((butZurVorrichtungsansichtGehen.Location.X - but_Abbrechen.Size.Width) - but_Abbrechen.Margin.Right * 2 - but_Abbrechen.FlatAppearance.BorderSize * 2, but_Abbrechen.Location.Y)
                               Case False
                                   but_Abbrechen.Location = New Point((but_Weiter.Location.X - but_Abbrechen.Size.Width) - but_Abbrechen.Margin.Right * 2 - but_Abbrechen.FlatAppearance.BorderSize * 2, but_Abbrechen.Location.Y)
                           End Select
                           but_Weiter.Focus()
                           Refresh()
                       End Sub)
            Else
                Select Case butZurVorrichtungsansichtGehen.Visible
                    Case True
                        butZurVorrichtungsansichtGehen.Location = New Point((but_Weiter.Location.X - butZurVorrichtungsansichtGehen.Size.Width) - butZurVorrichtungsansichtGehen.Margin.Right * 2 - butZurVorrichtungsansichtGehen.FlatAppearance.BorderSize * 2, butZurVorrichtungsansichtGehen.Location.Y)
                        but_Abbrechen.Location = New Point((butZurVorrichtungsansichtGehen.Location.X - but_Abbrechen.Size.Width) - but_Abbrechen.Margin.Right * 2 - but_Abbrechen.FlatAppearance.BorderSize * 2, but_Abbrechen.Location.Y)
                    Case False
                        but_Abbrechen.Location = New Point((but_Weiter.Location.X - but_Abbrechen.Size.Width) - but_Abbrechen.Margin.Right * 2 - but_Abbrechen.FlatAppearance.BorderSize * 2, but_Abbrechen.Location.Y)
                End Select
                but_Weiter.Focus()
                Refresh()
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Clicking the image closes the form through SetBarCodeFocus, which leaves BCFrei False,
    ''' unlike the Weiter button.
    ''' </summary>
    Private Sub Pic_Anzeige_Click(sender As Object, e As EventArgs) Handles pic_Anzeige.Click
        Try
            If FormIsLoaded Then SetBarCodeFocus()
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Enter acts as the Weiter button. Any other key closes the form through SetBarCodeFocus.
    ''' </summary>
    Private Sub Me_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        Try
            Select Case e.KeyChar
                Case ChrW(Keys.Enter)
                    but_Weiter.PerformClick()
                Case Else
                    SetBarCodeFocus()
            End Select
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' KeyDown applies the same mapping by key code, so Enter and other keys behave alike whichever
    ''' event arrives.
    ''' </summary>
    Private Sub FrmBildanzeige_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            Select Case e.KeyCode
                Case Keys.Enter
                    but_Weiter.PerformClick()
                Case Else
                    SetBarCodeFocus()
            End Select
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Marks the start as not released (BCFrei False, ProgrammVerzeichnis cleared), then closes.
    ''' MeClose runs during Close. With barcode start active, the main form's barcode box is cleared
    ''' and focused afterwards.
    ''' </summary>
    Private Sub SetBarCodeFocus()
        Try

            ProgrammVerzeichnis = "" 'angeben dass ppstart mit BC okay ist für DXF-Export
            APPSetting.BCFrei = False
            ' Off the main form's thread, the close and focus steps are marshalled through
            ' FrmHaupt.Invoke.
            If FrmHaupt.InvokeRequired Then
                FrmHaupt.Invoke(Sub()
                                    Me.Close()
                                    If APPSetting.StartMitBarCodeActiv = True Then
                                        FrmHaupt.tbxBarkodeStart.Text = ""
                                        FrmHaupt.tbxBarkodeStart.Focus()
                                    End If
                                End Sub)
            Else
                Me.Close()
                If APPSetting.StartMitBarCodeActiv = True Then
                    FrmHaupt.tbxBarkodeStart.Text = ""
                    FrmHaupt.tbxBarkodeStart.Focus()
                End If
            End If
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Disabling first makes the timer fire once. BCFrei was already set True in Load, so the
    ''' measurement timer can run when barcode start is active.
    ''' </summary>
    Private Sub TimerFormSchliessenUndMessungStarten_Tick(sender As Object, e As EventArgs) Handles TimerFormSchliessenUndMessungStarten.Tick
        Try
            TimerFormSchliessenUndMessungStarten.Enabled = False
            If APPSetting.StartMitBarCodeActiv = True Then FrmHaupt.TimerBCMessung.Start()
            Me.Close()
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Clears the start release and switches the main form to the program-settings view.
    ''' </summary>
    Private Sub ButZurVorrichtungsansichtGehen_Click(sender As Object, e As EventArgs) Handles butZurVorrichtungsansichtGehen.Click
        Try
            APPSetting.BCFrei = False
            ProgrammVerzeichnis = ""
            ' Setting Checked to a value it already has raises no change, so when the button is
            ' already checked the view method is called directly.
            If FrmHaupt.rbtAnsichtProgrammeinstellungen.Checked = False Then
                FrmHaupt.rbtAnsichtProgrammeinstellungen.Checked = True
            Else
                FrmHaupt.AnsichtProgrammeinstellungen(True)
            End If
            ' The main form is shown again by MeClose during Close, before the grid and pallet
            ' configuration are updated.
            Me.Close()
            FrmHaupt.dgvFictureAssignment.Visible = False
            FrmHaupt.ConfigPalletVisibleOrNotVisible()


        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Toggles between a borderless, maximized, topmost window and a sizable one. The sizable
    ''' branch leaves WindowState and TopMost as they are.
    ''' </summary>
    Private Sub FrmBildanzeige_DoubleClick(sender As Object, e As EventArgs) Handles Me.DoubleClick
        Try
            Select Case Me.FormBorderStyle
                Case FormBorderStyle.None
                    FormBorderStyle = FormBorderStyle.Sizable
                    StartPosition = FormStartPosition.Manual
                    MaximizeBox = True
                    MinimizeBox = True
                Case Else
                    FormBorderStyle = FormBorderStyle.None
                    StartPosition = FormStartPosition.CenterScreen
                    WindowState = FormWindowState.Maximized
                    TopMost = True
                    MaximizeBox = False
                    MinimizeBox = False
            End Select

        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Releases the start (BCFrei True) and closes. MeClose runs inside Close, so the main form is
    ''' visible again before the measurement timer starts.
    ''' </summary>
    Private Sub But_Weiter_Click(sender As Object, e As EventArgs) Handles but_Weiter.Click
        Try
            APPSetting.BCFrei = True
            Me.Close()
            If APPSetting.StartMitBarCodeActiv = True Then FrmHaupt.TimerBCMessung.Start()
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Clears the release, then matches the selected tab by its localized caption. For multiple and
    ''' pallet runs it switches back to the list or settings view only when the matching
    ''' OriginAfterAbort setting is on.
    ''' </summary>
    Private Sub But_Abbrechen_Click(sender As Object, e As EventArgs) Handles but_Abbrechen.Click
        Try
            APPSetting.BCFrei = False
            ProgrammVerzeichnis = ""
            Select Case FrmHaupt.RegisterKarten.SelectedTab.Text
                Case Is = Lng.Registerkarten(2) 'Mehrfachlauf
                    If APPSetting.OriginAfterAbortMulti Then
                        Select Case APPSetting.StartMitListeMehrfachlauf
                            Case True
                                FrmHaupt.rbt_AnsichtListen.Checked = True
                            Case False
                                FrmHaupt.rbt_AnsichtListe.Checked = True
                        End Select
                    End If

                Case Is = Lng.Registerkarten(17) 'Palettenlauf
                    If APPSetting.OriginAfterAbortPallet Then
                        Select Case APPSetting.StartMitListePalettenlauf
                            Case True
                                FrmHaupt.rbtAuflistungPalettenlauf.Checked = True
                            Case False
                                FrmHaupt.rbtAnsichtProgrammeinstellungen.Checked = True
                        End Select
                    End If

                Case Else
            End Select
            Me.Close()
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Every close path (buttons, keys, image click, timer, window close) ends up in MeClose.
    ''' </summary>
    Private Sub FrmBildanzeige_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        MeClose()

    End Sub

    ''' <summary>
    ''' Resets shared flags, restores the main form, runs the add-ons and resets the barcode box. It
    ''' runs once per close through FormClosing.
    ''' </summary>
    Private Sub MeClose()
        Try

            If Me.InvokeRequired Then
                Me.Invoke(Sub() MeClose())
            End If
            'RM Click auf PICTURE reset
            PicWithRMClick = False
            KeineSchaltflaechen = False
            'Global StartPictureShowed setzen, falls ein CANCEL gemacht wird. Damit die GETBARCODE NAME CASE() nicht ausgelöst wird, da sonst das Messprogramm danach loslaufen würde
            If APPSetting.StartMitBarCodeActiv = False Then
                If APPSetting.BestaetigungBeiPPStartManuellOhneBestaetigungPalettenlauf = True Then
                    ' Set only for manual start with the manual pallet confirmation setting on.
                    ' Otherwise StartPictureShowed keeps its earlier value.
                    StartPictureShowed = Not DialogResult = DialogResult.Cancel
                End If
            End If

            'Hauptformular wieder anzeigen
            With FrmHaupt
                .Show()
                .BringToFront()
                .Refresh()
            End With

            ' Passes the add-on switch and the method list configured for this point, a localized
            ' message text and a fixed description.
            Dim resultOfRunAddOns As Boolean = RunAddOns(APPSetting.UseAddOns.UseAddOnAfterClosingOfPictureForm.Use,
                                                         APPSetting.UseAddOns.UseAddOnAfterClosingOfPictureForm.ListOfUsedMethod,
                                                         Lng.KommentareFuerMSGBOX(96), "After closing of picture form")
            ' The barcode box is always cleared, but it only gets focus when barcode start is
            ' active.
            FrmHaupt.tbxBarkodeStart.Text = ""
            If APPSetting.StartMitBarCodeActiv = True Then FrmHaupt.tbxBarkodeStart.Focus()
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace)
        End Try
    End Sub

End Class
