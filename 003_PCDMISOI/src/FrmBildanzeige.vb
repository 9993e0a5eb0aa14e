''' <summary>
''' Shown over the hidden main window before a run starts. Load picks the picture and the visible
''' buttons from the main window's selected tab and the confirmation settings, then a one-shot
''' layout timer arranges the buttons. Every way out (buttons, keys, picture click, auto-close
''' timer) ends in FormClosing, which restores the main window.
''' </summary>
Partial Public Class FrmBildanzeige

    ''' <summary>
    ''' Path of the selected routine, read from the main window's program label each time
    ''' PalletImage runs; its folder is compared with the folder in the pallet list row.
    ''' </summary>
    Dim routineSource As String

#Region "Zur Neuzuordnung der Positionierung der Schaltflächen:"
    Dim newThread As Threading.Thread
    ''' <summary>
    ''' Stays False from the start of Load until the layout timer has positioned the buttons, so
    ''' picture clicks that arrive earlier do not close the form.
    ''' </summary>
    Dim FormIsLoaded As Boolean
#End Region

    ''' <summary>
    ''' Handles the initial setup and configuration when the image display form loads.
    ''' </summary>
    ''' <param name="sender">The object that raised the event</param>
    ''' <param name="e">Event arguments</param>
    Private Sub FrmBildanzeige_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Name of the running method, used only as the "PRC:" prefix in debug log lines.
        Dim chb = New Diagnostics.StackTrace().GetFrame(0).GetMethod().Name
        Try
            FormIsLoaded = False
            Dim bestaetigungOIEinfachlaufMitBarCode As Boolean = APPSetting.BestaetigungBeiPPStartMitBCOhneBestaetigungEinfachlauf
            Dim bestaetigungOIEinfachlaufOhneBarCode As Boolean = APPSetting.BestaetigungBeiPPStartManuellOhneBestaetigungEinfachlauf
            Dim bestaetigungOIPalettenlaufMitBarCode As Boolean = APPSetting.BestaetigungBeiPPStartMitBCOhneBestaetigungPalettenlauf
            Dim bestaetigungOIPalettenlaufOhnenBarCode As Boolean = APPSetting.BestaetigungBeiPPStartManuellOhneBestaetigungPalettenlauf
            ' True only when the image-after-load setting, the manual pallet confirmation setting
            ' and MRManuelLoaded all hold; it is logged and handed to PalletImage.
            Dim showImagePrompt As Boolean = APPSetting.ShowImageAfterLoadRoutine AndAlso APPSetting.BestaetigungBeiPPStartManuellOhneBestaetigungPalettenlauf AndAlso MRManuelLoaded
            If DebugMode Then WriteLogFile($"PRC: {chb}; Show image prompt = {showImagePrompt}")
            If showImagePrompt Then
                bestaetigungOIPalettenlaufOhnenBarCode = True
            End If

            ' Captions come from the language table and replace the designer texts such as ">>"
            ' and "Abbrechen".
            Text = Lng.Bildanzeige(1)
            but_Abbrechen.Text = Lng.Bildanzeige(2)
            but_Weiter.Text = Lng.Bildanzeige(3)
            butZurVorrichtungsansichtGehen.Text = Lng.Bildanzeige(4)

            ' Select Case True runs the first branch whose tab object is the selected one. On any
            ' other tab no picture is loaded, the buttons keep their hidden designer state, and no
            ' auto-close timer is started below either.
            Dim selectedTab As TabPage = FrmHaupt.RegisterKarten.SelectedTab
            Select Case True
                Case selectedTab Is FrmHaupt.EinzelllaufRegister
                    Select Case APPSetting.StartMitBarCodeActiv
                        Case True
                            ' When PicWithRMClick is set, the visibility lines are skipped and the
                            ' three buttons stay hidden as designed, while BCFrei is still set
                            ' from the confirmation setting below.
                            If Not PicWithRMClick Then
                                but_Weiter.Visible = bestaetigungOIEinfachlaufMitBarCode
                                but_Abbrechen.Visible = bestaetigungOIEinfachlaufMitBarCode
                                butZurVorrichtungsansichtGehen.Visible = False
                            End If
                            ' Without a required confirmation, BCFrei is set True at once, the
                            ' same value the continue button sets when it is clicked.
                            If bestaetigungOIEinfachlaufMitBarCode = False Then
                                APPSetting.BCFrei = True
                            End If
                        Case False
                            If Not PicWithRMClick Then
                                but_Weiter.Visible = bestaetigungOIEinfachlaufOhneBarCode
                                but_Abbrechen.Visible = bestaetigungOIEinfachlaufOhneBarCode
                                butZurVorrichtungsansichtGehen.Visible = False
                            End If
                            If bestaetigungOIEinfachlaufOhneBarCode = False Then
                                APPSetting.BCFrei = True
                            End If
                    End Select

                    With FrmHaupt.dgvMessauftragEinzell
                        ' The picture path is read from the BildPfad_Einzell cell of the row at
                        ' the shared intX; with intX at -1 the picture box stays empty.
                        If intX > -1 Then                            'Nicht -1, weil, dann ist keine Zelle in der Spalte "SPALTE_PROGRAMMAUFTRAGNUMMER" selektiert
                            Dim imageFile = .Rows(intX).Cells("BildPfad_Einzell").Value
                            If DebugMode Then
                                WriteLogFile($"PRC: {chb}; Single run row number = {intX}")
                                WriteLogFile($"PRC: {chb}; Single run image file = {imageFile}")
                            End If
                            pic_Anzeige.Image = GetImageFromFile(CStr(imageFile))
                        End If
                    End With

                ' The multiple-run tab always uses the barcode-start confirmation setting, whether
                ' or not barcode start is active, and never shows the fixture-view button.
                Case selectedTab Is FrmHaupt.MehrfacheLaufRegister
                    If PicWithRMClick = False Then
                        but_Weiter.Visible = APPSetting.BestaetigungBeiPPStartMitBCOhneBestaetigungMehrfachlauf
                        but_Abbrechen.Visible = APPSetting.BestaetigungBeiPPStartMitBCOhneBestaetigungMehrfachlauf
                        butZurVorrichtungsansichtGehen.Visible = False
                    End If
                    If APPSetting.BestaetigungBeiPPStartMitBCOhneBestaetigungMehrfachlauf = False Then
                        APPSetting.BCFrei = True
                    End If
                    With FrmHaupt.dgvMessauftragListen
                        If intX > -1 Then                     'Nicht -1, weil, dann ist keine Zelle in der Spalte "SPALTE_PROGRAMMAUFTRAGNUMMER" selektiert
                            Dim imageFile = .Rows(intX).Cells("BildPfad_Liste").Value
                            If DebugMode Then
                                WriteLogFile($"PRC: {chb}; Multiple single run row number = {intX}")
                                WriteLogFile($"PRC: {chb}; Multiple single run image file = {imageFile}")
                            End If
                            pic_Anzeige.Image = GetImageFromFile(CStr(imageFile))
                        End If
                    End With

                ' Only the pallet run can show the fixture-view button; it follows the same
                ' confirmation setting as continue and cancel.
                Case selectedTab Is FrmHaupt.PalettenLaufRegister
                    Select Case APPSetting.StartMitBarCodeActiv
                        Case True
                            If Not PicWithRMClick Then
                                but_Weiter.Visible = bestaetigungOIPalettenlaufMitBarCode
                                but_Abbrechen.Visible = bestaetigungOIPalettenlaufMitBarCode
                                butZurVorrichtungsansichtGehen.Visible = bestaetigungOIPalettenlaufMitBarCode
                            End If
                            If bestaetigungOIPalettenlaufMitBarCode = False Then
                                APPSetting.BCFrei = True
                            End If
                        Case False
                            If Not PicWithRMClick Then
                                but_Weiter.Visible = bestaetigungOIPalettenlaufOhnenBarCode
                                but_Abbrechen.Visible = bestaetigungOIPalettenlaufOhnenBarCode
                                butZurVorrichtungsansichtGehen.Visible = bestaetigungOIPalettenlaufOhnenBarCode
                            End If
                            If bestaetigungOIPalettenlaufOhnenBarCode = False Then
                                APPSetting.BCFrei = True
                            End If
                    End Select
                    ' Unlike the other two branches, the pallet picture is not read straight from
                    ' the row: PalletImage matches the list row to the routine's folder and
                    ' otherwise falls back to the routine-based image.
                    pic_Anzeige.Image = PalletImage(showImagePrompt)
            End Select

            KeineSchaltflaechen = False

            ' The auto-close timer starts only when PicWithRMClick did not suppress the buttons
            ' and the tab's confirmation setting is False, that is, exactly when the buttons were
            ' hidden above. Example: single run, barcode start active, confirmation False,
            ' AnzeigeDauerBarcodeStart = 4 gives 4000 ms, after which the Tick handler starts the
            ' barcode measurement and closes the form.
            If Not PicWithRMClick Then
                Dim AusblendenSchaltflaechen As Boolean
                Select Case True
                    Case selectedTab Is FrmHaupt.EinzelllaufRegister
                        Select Case APPSetting.StartMitBarCodeActiv
                            Case True
                                AusblendenSchaltflaechen = bestaetigungOIEinfachlaufMitBarCode
                            Case False
                                AusblendenSchaltflaechen = bestaetigungOIEinfachlaufOhneBarCode
                        End Select
                        If Not AusblendenSchaltflaechen Then
                            Invoke(New MethodInvoker(
                            Sub()
                                ' The setting is in seconds and the Windows Forms timer expects
                                ' milliseconds. The Interval setter rejects values below 1, so a
                                ' zero setting uses the smallest interval of 1 ms and the form
                                ' closes almost at once.
                                TimerFormSchliessenUndMessungStarten.Interval = Math.Max(1, APPSetting.AnzeigeDauerBarcodeStart * 1000)
                            End Sub))
                            TimerFormSchliessenUndMessungStarten.Enabled = True
                        End If

                    Case selectedTab Is FrmHaupt.MehrfacheLaufRegister   'Mehrfachlauf mit Bar-Codestart
                        If Not APPSetting.BestaetigungBeiPPStartMitBCOhneBestaetigungMehrfachlauf Then
                            Invoke(New MethodInvoker(
                            Sub()
                                TimerFormSchliessenUndMessungStarten.Interval = Math.Max(1, APPSetting.AnzeigeDauerBarcodeStart * 1000)
                            End Sub))
                            TimerFormSchliessenUndMessungStarten.Enabled = True
                        End If

                    Case selectedTab Is FrmHaupt.PalettenLaufRegister
                        Select Case APPSetting.StartMitBarCodeActiv
                            Case True
                                AusblendenSchaltflaechen = bestaetigungOIPalettenlaufMitBarCode
                            Case False
                                AusblendenSchaltflaechen = bestaetigungOIPalettenlaufOhnenBarCode
                        End Select
                        If Not AusblendenSchaltflaechen Then
                            Invoke(New MethodInvoker(
                            Sub()
                                TimerFormSchliessenUndMessungStarten.Interval = Math.Max(1, APPSetting.AnzeigeDauerBarcodeStart * 1000)
                            End Sub))
                            TimerFormSchliessenUndMessungStarten.Enabled = True
                        End If
                End Select
            End If

            ' The main window stays hidden while the picture is up; MeClose shows it again on
            ' every close.
            FrmHaupt.Hide()
            ' The layout runs from a timer so that it happens after Load has returned and the
            ' maximized form has its final size. The 20 ms interval only moves that work off the
            ' load sequence.
            TimerLocateControls = New Timers.Timer With {.Interval = 20}
            TimerLocateControls.Start()

        Catch ex As Exception
            ' Only the stack trace is logged, not the message; the form still opens with whatever
            ' setup completed before the failure.
            WriteError(ex.StackTrace)
        End Try
    End Sub

    Private Sub SetImage()
        Dim chb = New Diagnostics.StackTrace().GetFrame(0).GetMethod().Name
        Try
            routineSource = FrmHaupt.lbl_AusgewaehltesProgramm.Text
            Dim imagFile = ImageFileRoutineBased(routineSource)
            If DebugMode Then WriteLogFile($"PRC: {chb}; Image routine based = {imagFile}")
            If imagFile IsNot Nothing Then
                If System.IO.File.Exists(imagFile) Then
                    Using fs As New IO.FileStream(imagFile, IO.FileMode.Open)
                        pic_Anzeige.Image = New Bitmap(Image.FromStream(fs))
                    End Using
                End If
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' The image path from the pallet row at intX is used only when that row's folder equals the
    ''' selected routine's folder. Otherwise, or when that cell is empty, the routine-based image
    ''' file is used. Any exception is logged and Nothing is returned, so the picture box stays
    ''' empty.
    ''' </summary>
    Private Function PalletImage(showImagePrompt As Boolean) As Image
        Dim chb = New Diagnostics.StackTrace().GetFrame(0).GetMethod().Name
        Try
            Dim imageFile As String = Nothing
            routineSource = FrmHaupt.lbl_AusgewaehltesProgramm.Text
            If intX > -1 Then
                Dim dirToExamine As String = CStr(FrmHaupt.dgvMessauftragListenPalettenlauf.Rows(intX).Cells("Pfad_Liste").FormattedValue)
                ' GetDirectoryName returns a folder without a trailing backslash, so one is
                ' trimmed first. Example: a row value "D:\Prog\A\" becomes "D:\Prog\A", which
                ' equals the folder of "D:\Prog\A\part.prg". String.Equals compares
                ' case-sensitively, so differing letter case counts as a mismatch.
                If dirToExamine.EndsWith("\") Then dirToExamine = dirToExamine.Substring(0, dirToExamine.Length - 1)
                If dirToExamine.Equals(IO.Path.GetDirectoryName(routineSource)) Then
                    Dim lCell = FrmHaupt.dgvMessauftragListenPalettenlauf.Rows(intX).Cells("BildPfad_Liste")
                    ' The null-conditional guards a missing cell; an empty value gives Nothing,
                    ' which IsNullOrEmpty below treats like an empty path.
                    imageFile = CStr(lCell?.Value)
                    If DebugMode Then
                        WriteLogFile($"PRC: {chb}; Pallet run row number = {intX}")
                        WriteLogFile($"PRC: {chb}; Pallet run image file = {imageFile}")
                    End If
                End If
            End If
            If String.IsNullOrEmpty(imageFile) Then
                imageFile = ImageFileRoutineBased(routineSource)
            End If
            Return GetImageFromFile(imageFile)
        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try
        Return Nothing
    End Function

#Region "zur Fenstergröße- und Positionierung:"

    ''' <summary>
    ''' This timer type raises Elapsed on a thread-pool thread when no SynchronizingObject is set,
    ''' so the handler below has to marshal onto the form's thread.
    ''' </summary>
    Private WithEvents TimerLocateControls As Timers.Timer       'Wird benötigt, um ein Durchlaufen des "TimerLocateControls_Tick"-Ereignisses außerhalb der Laufzeit des "Load"-Ereignisses zu starten.
    ''' <summary>
    ''' Handles the timed positioning of control elements on the picture display form.
    ''' </summary>
    ''' <param name="sender">The source object of the event</param>
    ''' <param name="e">The timer event arguments</param>
    Private Sub TimerLocateControls_Tick(sender As Object, e As EventArgs) Handles TimerLocateControls.Elapsed
        Try
            ' Stopping first makes this a one-shot run; with the default AutoReset the layout
            ' would otherwise repeat every 20 ms.
            TimerLocateControls.Stop()
            ' Normally true here, because the event comes from a pool thread; the Else branch does
            ' the same layout directly when already on the UI thread.
            If Me.InvokeRequired Then
                Invoke(New MethodInvoker(
                Sub()
                    Dim but_Abbrechen2 = Me.but_Abbrechen
                    Dim butZurVorrichtungsansichtGehen2 = Me.butZurVorrichtungsansichtGehen
                    Dim but_Weiter2 = Me.but_Weiter
                    Select Case butZurVorrichtungsansichtGehen2.Visible
                        Case True
                            ' Buttons are placed right to left starting from the continue button.
                            ' Each one moves left by its own width plus twice its right margin and
                            ' twice its border. With the designer values (continue at X 611,
                            ' fixture button 177 wide, cancel 104 wide, margin 6, border 2), the
                            ' fixture button lands at 611−177−12−4 = 418 and cancel at
                            ' 418−104−12−4 = 298. Without the fixture button, cancel lands at
                            ' 611−104−16 = 491. Auto-sized, translated captions change these
                            ' widths at run time.
                            butZurVorrichtungsansichtGehen2.Location = New Point(but_Weiter2.Location.X - butZurVorrichtungsansichtGehen2.Size.Width - butZurVorrichtungsansichtGehen2.Margin.Right * 2 - butZurVorrichtungsansichtGehen2.FlatAppearance.BorderSize * 2, butZurVorrichtungsansichtGehen2.Location.Y)
                            but_Abbrechen2.Location = New Point(butZurVorrichtungsansichtGehen2.Location.X - but_Abbrechen2.Size.Width - but_Abbrechen2.Margin.Right * 2 - but_Abbrechen2.FlatAppearance.BorderSize * 2, but_Abbrechen2.Location.Y)
                        Case False
                            but_Abbrechen2.Location = New Point(but_Weiter2.Location.X - but_Abbrechen2.Size.Width - but_Abbrechen2.Margin.Right * 2 - but_Abbrechen2.FlatAppearance.BorderSize * 2, but_Abbrechen2.Location.Y)
                    End Select
                    ' Focus goes to the continue button so that Enter confirms. Only after that
                    ' does FormIsLoaded let picture clicks close the form.
                    but_Weiter2.Focus()
                    Refresh()
                    FormIsLoaded = True
                End Sub))
            Else
                Dim but_Abbrechen1 = Me.but_Abbrechen
                Dim butZurVorrichtungsansichtGehen1 = Me.butZurVorrichtungsansichtGehen
                Dim but_Weiter1 = Me.but_Weiter
                Select Case butZurVorrichtungsansichtGehen1.Visible
                    Case True
                        butZurVorrichtungsansichtGehen1.Location = New Point(but_Weiter1.Location.X - butZurVorrichtungsansichtGehen1.Size.Width - butZurVorrichtungsansichtGehen1.Margin.Right * 2 - butZurVorrichtungsansichtGehen1.FlatAppearance.BorderSize * 2, butZurVorrichtungsansichtGehen1.Location.Y)
                        but_Abbrechen1.Location = New Point(butZurVorrichtungsansichtGehen1.Location.X - but_Abbrechen1.Size.Width - but_Abbrechen1.Margin.Right * 2 - but_Abbrechen1.FlatAppearance.BorderSize * 2, but_Abbrechen1.Location.Y)
                    Case False
                        but_Abbrechen1.Location = New Point(but_Weiter1.Location.X - but_Abbrechen1.Size.Width - but_Abbrechen1.Margin.Right * 2 - but_Abbrechen1.FlatAppearance.BorderSize * 2, but_Abbrechen1.Location.Y)
                End Select
                but_Weiter1.Focus()
                Refresh()
                FormIsLoaded = True
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try
    End Sub


    ''' <summary>
    ''' Dynamically positions control elements within the picture display form.
    ''' </summary>
    Private Sub LocateControls()
        Try
            If Me.InvokeRequired Then
                Invoke(New MethodInvoker(
                Sub()
                    Dim but_Abbrechen3 = Me.but_Abbrechen
                    Dim butZurVorrichtungsansichtGehen3 = Me.butZurVorrichtungsansichtGehen
                    Dim but_Weiter3 = Me.but_Weiter
                    Select Case butZurVorrichtungsansichtGehen3.Visible
                        Case True
                            butZurVorrichtungsansichtGehen3.Location = New Point(but_Weiter3.Location.X - butZurVorrichtungsansichtGehen3.Size.Width - butZurVorrichtungsansichtGehen3.Margin.Right * 2 - butZurVorrichtungsansichtGehen3.FlatAppearance.BorderSize * 2, butZurVorrichtungsansichtGehen3.Location.Y)
                            but_Abbrechen3.Location = New Point(butZurVorrichtungsansichtGehen3.Location.X - but_Abbrechen3.Size.Width - but_Abbrechen3.Margin.Right * 2 - but_Abbrechen3.FlatAppearance.BorderSize * 2, but_Abbrechen3.Location.Y)
                        Case False
                            but_Abbrechen3.Location = New Point(but_Weiter3.Location.X - but_Abbrechen3.Size.Width - but_Abbrechen3.Margin.Right * 2 - but_Abbrechen3.FlatAppearance.BorderSize * 2, but_Abbrechen3.Location.Y)
                    End Select
                    but_Weiter3.Focus()
                    Refresh()
                End Sub))
            Else
                Dim but_Abbrechen2 = Me.but_Abbrechen
                Dim butZurVorrichtungsansichtGehen2 = Me.butZurVorrichtungsansichtGehen
                Dim but_Weiter2 = Me.but_Weiter
                Select Case butZurVorrichtungsansichtGehen2.Visible
                    Case True
                        butZurVorrichtungsansichtGehen2.Location = New Point(but_Weiter2.Location.X - butZurVorrichtungsansichtGehen2.Size.Width - butZurVorrichtungsansichtGehen2.Margin.Right * 2 - butZurVorrichtungsansichtGehen2.FlatAppearance.BorderSize * 2, butZurVorrichtungsansichtGehen2.Location.Y)
                        but_Abbrechen2.Location = New Point(butZurVorrichtungsansichtGehen2.Location.X - but_Abbrechen2.Size.Width - but_Abbrechen2.Margin.Right * 2 - but_Abbrechen2.FlatAppearance.BorderSize * 2, but_Abbrechen2.Location.Y)
                    Case False
                        but_Abbrechen2.Location = New Point(but_Weiter2.Location.X - but_Abbrechen2.Size.Width - but_Abbrechen2.Margin.Right * 2 - but_Abbrechen2.FlatAppearance.BorderSize * 2, but_Abbrechen2.Location.Y)
                End Select
                but_Weiter2.Focus()
                Refresh()
            End If
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "Fokus auf das Bar-Code-Lesegerät:"
    ''' <summary>
    ''' Restores focus to the barcode reader when the user interacts with the photo
    ''' </summary>
    Private Sub Pic_Anzeige_Click(sender As Object, e As EventArgs) Handles pic_Anzeige.Click
        Try
            ' Until the layout timer has finished, clicks on the picture are ignored. Afterwards a
            ' click cancels like any non-Enter key, through SetBarCodeFocus.
            If FormIsLoaded Then SetBarCodeFocus()
        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Handles keyboard input to ensure focus is set on the barcode input field.
    ''' </summary>
    ''' <param name="sender">The object that raised the event</param>
    ''' <param name="e">Event arguments containing the key press information</param>
    Private Sub Me_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        Try
            ' Enter confirms through the continue button. Every other key closes the form as a
            ' cancel through SetBarCodeFocus, leaving the main window's barcode field cleared for
            ' a new read.
            Select Case e.KeyChar
                Case ChrW(Keys.Enter)
                    but_Weiter.PerformClick()
                Case Else
                    SetBarCodeFocus()
            End Select
        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Handles keyboard input to ensure focus is set on the barcode input field.
    ''' </summary>
    ''' <param name="sender">The object that raised the event</param>
    ''' <param name="e">Event arguments containing the key press information</param>
    Private Sub FrmBildanzeige_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        Try
            ' Makes the same decision by key code as the KeyPress handler.
            Select Case e.KeyCode
                Case Keys.Enter
                    but_Weiter.PerformClick()
                Case Else
                    SetBarCodeFocus()
            End Select
        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Shared exit for picture clicks and non-Enter keys. It clears ProgrammVerzeichnis, sets
    ''' BCFrei False and closes the form; closing runs FormClosing and MeClose before the barcode
    ''' field is cleared and focused here.
    ''' </summary>
    Private Sub SetBarCodeFocus()
        Try
            ProgrammVerzeichnis = ""
            APPSetting.BCFrei = False ' Wird auf False gesetzt, damit man Bar-Code wieder lesen kann. Nötig nach abbrechen am Modellfoto.
            ' The check uses the main window's thread, because closing this form and touching the
            ' main window's barcode field happen in one step; both paths do the same work.
            If FrmHaupt.InvokeRequired Then
                FrmHaupt.Invoke(New MethodInvoker(
                Sub()
                    Close()
                    If APPSetting.StartMitBarCodeActiv Then
                        FrmHaupt.tbxBarkodeStart.Text = ""
                        FrmHaupt.tbxBarkodeStart.Focus()    'Fokus auf Bar-Code-Eingabefeld
                    End If
                End Sub))
            Else
                Close()
                If APPSetting.StartMitBarCodeActiv Then
                    FrmHaupt.tbxBarkodeStart.Text = ""
                    FrmHaupt.tbxBarkodeStart.Focus()    'Fokus auf Bar-Code-Eingabefeld
                End If
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try
    End Sub

#End Region

    Private Sub TimerFormSchliessenUndMessungStarten_Tick(sender As Object, e As EventArgs) Handles TimerFormSchliessenUndMessungStarten.Tick
        Try
            ' Disabled first so the tick fires only once, even if Close fails.
            TimerFormSchliessenUndMessungStarten.Enabled = False
            ' In manual-start mode the timer only closes the form. In barcode mode it first starts
            ' the main window's barcode measurement timer, the same start the continue button
            ' triggers.
            If APPSetting.StartMitBarCodeActiv Then
                FrmHaupt.TimerBCMessung.Start()
            End If
            Close()
        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try
    End Sub

    Private Sub ButZurVorrichtungsansichtGehen_Click(sender As Object, e As EventArgs) Handles butZurVorrichtungsansichtGehen.Click
        Try
            ' Like the cancel paths, this re-arms barcode reading and clears ProgrammVerzeichnis
            ' before the main window switches to its settings view.
            APPSetting.BCFrei = False ' Wird auf False gesetzt, damit man Bar-Code wieder lesen kann
            ProgrammVerzeichnis = ""
            ' Assigning True to a radio button that is already checked raises no CheckedChanged,
            ' so in that case the settings view method is called directly with True.
            If Not FrmHaupt.rbtAnsichtProgrammeinstellungen.Checked Then
                FrmHaupt.rbtAnsichtProgrammeinstellungen.Checked = True
            Else
                FrmHaupt.AnsichtProgrammeinstellungen(True)
            End If
            ' The form closes, and MeClose shows the main window, before the fixture assignment
            ' grid is hidden and the pallet layout is refreshed.
            Close()
            FrmHaupt.dgvFictureAssignment.Visible = False
            FrmHaupt.ConfigPalletVisibleOrNotVisible()
        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try

    End Sub
    ''' <summary>
    ''' Handles the double-click event on the form to toggle between windowed and full-screen modes.
    ''' </summary>
    ''' <param name="sender">The control that triggered the double-click</param>
    ''' <param name="e">Event arguments containing click details</param>
    Private Sub FrmBildanzeige_DoubleClick(sender As Object, e As EventArgs) Handles MyBase.DoubleClick
        Try
            ' The form starts borderless and maximized. A double-click switches to a sizable
            ' window with minimize and maximize boxes, and a second one restores the borderless,
            ' maximized, top-most state.
            Select Case FormBorderStyle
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
            WriteError(ex.StackTrace)
        End Try
    End Sub
    Private Sub But_Weiter_Click(sender As Object, e As EventArgs) Handles but_Weiter.Click
        Try
            ' Unlike every cancel path, which sets BCFrei False, continuing sets it True. In
            ' barcode mode the measurement timer is started only after the form has closed.
            APPSetting.BCFrei = True
            Close()

            If APPSetting.StartMitBarCodeActiv Then
                FrmHaupt.TimerBCMessung.Start()
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Handles the abort action when the user clicks the "Cancel" button.
    ''' </summary>
    ''' <param name="sender">The control that triggered the action</param>
    ''' <param name="e">Event arguments</param>
    Private Sub But_Abbrechen_Click(sender As Object, e As EventArgs) Handles but_Abbrechen.Click
        Try
            APPSetting.BCFrei = False ' Wird auf False gesetzt, damit man Bar-Code wieder lesen kann
            ProgrammVerzeichnis = ""
            ' The tab is matched by its localized caption rather than by the tab object as in
            ' Load, so the Lng.Registerkarten texts must equal the tab captions. When the matching
            ' origin setting is on, the main window switches to its list view or its settings
            ' view, depending on whether that run type starts from a list. On other tabs the form
            ' only closes.
            Select Case FrmHaupt.RegisterKarten.SelectedTab.Text
                Case Lng.Registerkarten(2)
                    If APPSetting.OriginAfterAbortMulti Then
                        Select Case APPSetting.StartMitListeMehrfachlauf
                            Case True
                                FrmHaupt.rbt_AnsichtListen.Checked = True
                            Case False
                                FrmHaupt.rbt_AnsichtListe.Checked = True
                        End Select
                    End If
                Case Lng.Registerkarten(17) 'Palettenlauf
                    If APPSetting.OriginAfterAbortPallet Then
                        Select Case APPSetting.StartMitListePalettenlauf
                            Case True
                                FrmHaupt.rbtAuflistungPalettenlauf.Checked = True
                            Case False
                                FrmHaupt.rbtAnsichtProgrammeinstellungen.Checked = True
                        End Select
                    End If
            End Select
            Close()
        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try
    End Sub
    Private Sub FrmBildanzeige_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' Every way of closing, whether a button, key, picture click or the auto-close timer,
        ' passes through here, so the restoration in MeClose runs on each close.
        MeClose()
    End Sub

    ''' <summary>
    ''' Performs necessary cleanup and restoration when the picture display form is closed.
    ''' Handles both visual elements and application state.
    ''' </summary>
    Private Sub MeClose()
        Try
            If Me.InvokeRequired Then
                Invoke(New MethodInvoker(
                Sub()
                    MeClose()
                End Sub))
            End If

            ' Both shared flags are reset so that PicWithRMClick and KeineSchaltflaechen from this
            ' showing do not carry over to the next one.
            PicWithRMClick = False
            KeineSchaltflaechen = False

            ' StartPictureShowed is updated only in manual start with the pallet confirmation
            ' setting on. A Cancel dialog result records False and any other result records True;
            ' in all other modes it keeps its previous value.
            If Not APPSetting.StartMitBarCodeActiv AndAlso APPSetting.BestaetigungBeiPPStartManuellOhneBestaetigungPalettenlauf Then
                If DialogResult = DialogResult.Cancel Then
                    StartPictureShowed = False
                Else
                    StartPictureShowed = True
                End If
            End If

            ' Undoes the Hide from Load and brings the main window forward, since this form was
            ' top-most.
            With FrmHaupt
                .Show()
                .BringToFront()
                .Refresh()
            End With

            ' Add-ons configured for this point run after the main window is back, with a
            ' localized message text and a fixed label passed along.
            RunAddOns(APPSetting.UseAddOns.UseAddOnAfterClosingOfPictureForm.Use, APPSetting.UseAddOns.UseAddOnAfterClosingOfPictureForm.ListOfUsedMethod, Lng.KommentareFuerMSGBOX(96), "After closing of picture form")

            ' The barcode field is emptied on every close but receives focus only when barcode
            ' start is active.
            FrmHaupt.tbxBarkodeStart.Text = ""
            If APPSetting.StartMitBarCodeActiv Then FrmHaupt.tbxBarkodeStart.Focus()    'Fokus auf Bar-Code-Eingabefeld
        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try
    End Sub

End Class
