Imports System.IO

Partial Public Class FrmHaupt
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' In dieser Routine wird bei einem Palettenlauf überprüft ob die Palette gemessen wurde
    ''' </summary>
    Private Sub NachDemLetztenProgrammlaufPalettenlauf()
        ' Frame 0 of a new StackTrace is this method itself, so MethodName holds its own name for
        ' the debug log lines below.
        Dim MethodName As String = New StackTrace().GetFrame(0).GetMethod().Name
        Try
            ' PalletPlaces is cleared first, so AlleProcesseGeschlossen finds no pallet entry to
            ' remove once the pallet is finished.
            PalletPlaces = Nothing

            ' The program is closed before anything is reset, and the thread then sleeps for
            ' Zeit_ProgrammEnde so the close can finish before files and grids are touched.
            CloseRoutine(True)
            'Gewisse Zeit warten bis das Progamm geschlossen wurde
            System.Threading.Thread.Sleep(APPSetting.Zeit_ProgrammEnde)

            ' Start place and part count are restored from the values saved when the pallet run
            ' started. This has to happen before the structure is set to Nothing a few lines
            ' below.
            With GesetzteParameterAmMessauftragStartPalettenlauf
                tbx_AktuellerLauf.Text = .StartPlatz
                tbx_AnzahlDerTeile.Text = .AnzahlDerTeile
            End With

            MessauftragLaeuft = False

            ' The next pallet run starts again at place 1 with no parts set.
            StartSpannplatz = 1
            AnzahlDerTeile = 0
            GesetzteParameterAmMessauftragStartPalettenlauf = Nothing

            With dgvMessauftragPalettenlaufVariablenShow
                ' The VariablenWerte column is emptied in every row, but only when pallet run
                ' variables are declared.
                If LaufvariablenPalettenlauf.Length > 0 Then
                    For i As Integer = 0 To .RowCount - 1
                        .Rows(i).Cells("VariablenWerte").Value = ""
                    Next
                End If
            End With

            With dgvMessauftragPalettenlaufBereiche
                ' Every row's BereicheWahl is set to 1, so all declared areas are selected again
                ' for the next pallet. Nothing is done when no areas are declared.
                If Not IsNothing(PalettenDeklarierteBereiche) AndAlso PalettenDeklarierteBereiche.Length > 0 Then
                    For i As Integer = 0 To .RowCount - 1
                        .Rows(i).Cells("BereicheWahl").Value = 1
                    Next
                End If
            End With

            'Add-Ons:Access points
            If InvokeRequired Then
                ' The RunProgramClosed add-on hook must run on the UI thread. From a worker thread
                ' it is marshalled with Invoke; the same arguments are passed either way.
                Invoke(Sub()
                           'Add-On use point: RunProgramClosed
                           RunAddOns(APPSetting.UseAddOns.UseAddOnIfProgramClosed.Use,
                                     APPSetting.UseAddOns.UseAddOnIfProgramClosed.ListOfUsedMethod,
                                     Lng.KommentareFuerMSGBOX(96),
                                     "After closing part program")
                       End Sub)
            Else
                'Add-On use point: RunProgramClosed
                RunAddOns(APPSetting.UseAddOns.UseAddOnIfProgramClosed.Use,
                          APPSetting.UseAddOns.UseAddOnIfProgramClosed.ListOfUsedMethod,
                          Lng.KommentareFuerMSGBOX(96),
                          "After closing part program")
            End If

            ' These four calls run after the add-on hook, so the hook always runs before
            ' DeletePartProgramAndFiles.
            DeletePartProgramAndFiles(Nothing)
            AktuelleWerteUebernahme()
            LokaleVariableSpeichern()
            BereicheNachMessungFreigeben()

            WindowState = APPSetting.curAPP_WindowState

            ' A missing parameter or MRNotFound marks the order as interrupted in light coral, and
            ' both flags are reset so the next run starts clean. Otherwise the status bar turns
            ' light green with the success text.
            If ParameterFehlen Or MRNotFound Then
                StatusText.Text = MessauftragWurdeUnterbrochen
                StatusText.BackColor = Color.LightCoral
                tooStatus.BackColor = Color.LightCoral
                ParameterFehlen = False
                MRNotFound = False
            Else
                StatusText.Text = MessauftragErgfolgreich
                StatusText.BackColor = Color.LightGreen
                tooStatus.BackColor = Color.LightGreen
            End If

            SchowTitle()

            If APPSetting.AufBarCodeFokusSetzen Then
                ' MultiPallet?.Use <> True yields Nothing when MultiPallet is Nothing, and If
                ' treats that as False. So BCAktivieren runs only when MultiPallet exists and its
                ' Use is False.
                If MultiPallet?.Use <> True Then
                    BCAktivieren()
                End If
            End If

            ' PalletComplited becomes True only when every step above has finished. If an
            ' exception is caught, it keeps its earlier value.
            PalletComplited = True

            If DebugMode Then
                WriteLogFile($"PRC: {MethodName}; Last measurement is done", "NachDemLetztenProgrammlaufPalettenlauf")
                WriteLogFile($"PRC: {MethodName}; Start pallet place = {StartSpannplatz}", "NachDemLetztenProgrammlaufPalettenlauf")
                WriteLogFile($"PRC: {MethodName}; Pallet complited = {PalletComplited}", "NachDemLetztenProgrammlaufPalettenlauf")
            End If
        Catch ex As Exception
            ' Errors are logged with their stack trace and not rethrown, so any steps after the
            ' failing one are skipped.
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Returns False while any process named in ProcessList.prl is still running, and True once
    ''' none are running or the file does not exist. If an exception is caught, the function falls
    ''' through and returns the Boolean default, False.
    ''' </summary>
    Private Function AlleProcesseGeschlossen() As Boolean
        Dim MethodName As String = New StackTrace().GetFrame(0).GetMethod().Name

        Try
            Dim bProgStarted As Boolean = False
            ' The list is cleared on every call, so it only ever names processes found running
            ' during this check.
            ListeDerNichtGeschlossenenProzesse = ""
            'Überprüfen ob alle von dem Messprogramm gestartete Prozesse geschlossen wurde
            Dim ProcessList As String = Path.Combine(APPSetting.FolderAlleUserEinstellungen, "ProcessList.prl")
            ' Each line of the file is taken as a process name. For example, lines "A" and "B"
            ' with only B running give "B.exe" and a result of False.
            If File.Exists(ProcessList) Then
                Dim sContent() As String = GetFileContent(MethodName, ProcessList, Nothing)
                If sContent.Count > 0 Then
                    Dim slist As New List(Of String)
                    For Each sName In sContent
                        If ProzesGestartet(sName) Then
                            bProgStarted = True
                            slist.Add(sName & ".exe")
                        End If
                    Next
                    If slist.Count > 0 Then
                        ' Names that are still running are joined with ";" after ".exe" has been
                        ' appended, so the list can be shown to the operator as one string.
                        ListeDerNichtGeschlossenenProzesse = String.Join(";", slist)
                    End If
                End If
                If bProgStarted Then
                    bProgStarted = False
                    Return False
                End If
            End If

            'New name template of part and rrs files when pallet run
            If PalletPlaces?.Count > 0 Then
                ' Only after every listed process has closed is the first pallet place dropped.
                ' Each True result removes exactly one entry, and a False result leaves the list
                ' untouched.
                PalletPlaces.RemoveAt(0)
                If DebugMode Then
                    WriteLogFile($"PRC: {MethodName}; Pallet Places = {If(PalletPlaces IsNot Nothing, String.Join("; ", PalletPlaces), "Nothing")}", "AlleProcesseGeschlossen")
                End If
            End If

            Return True

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Function

    ''' <summary>
    ''' Hier wird der Rahmen der Proszessanzeige Icons farblich entsprechend dem Status geändert.
    ''' </summary>
    Private Sub TimerRahmenFarbeProzesseUmschalten_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerRahmenFarbeProzesseUmschalten.Tick
        Try
            ' The icon frame of FrmAnzeigeDerProzesse is changed, and from a worker thread the
            ' handler calls itself again through Invoke.
            With My.Forms.FrmAnzeigeDerProzesse
                If .InvokeRequired Then
                    .Invoke(Sub()
                                TimerRahmenFarbeProzesseUmschalten_Tick(sender, e)
                            End Sub)
                Else
                    ' Each tick swaps the two colours. The RGB 237,64,74 colour gets opacity 0.5
                    ' and RGB 63,83,90 gets full opacity, so repeated ticks make the frame blink.
                    If .BackColor = Color.FromArgb(237, 64, 74) Then
                        .BackColor = Color.FromArgb(63, 83, 90)
                        .Opacity = 1.0
                    Else
                        .BackColor = Color.FromArgb(237, 64, 74)
                        .Opacity = 0.5
                    End If
                End If
            End With
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub


    ''' <summary>
    ''' Returns the name as given whether or not the .aln file exists. A missing file only triggers
    ''' the InfoAusrichtungExistiertNichtMehr notice, an empty name returns as it is, and an
    ''' exception returns "".
    ''' </summary>
    Private Function AusrichtungIDAusDatei(ByVal DateiName As String) As String
        Try
            If DateiName <> "" Then
                ' WKSFuerPalettenVersatz is cleared only when a name is given. With an empty name
                ' it keeps its earlier value.
                WKSFuerPalettenVersatz = ""
                ' The path is built by direct concatenation, so PfadExterneWKS must already end
                ' with a separator.
                If File.Exists(PfadExterneWKS & DateiName & ".aln") Then
                    Return DateiName
                Else
                    InfoAusrichtungExistiertNichtMehr(PfadExterneWKS & DateiName & ".aln")
                End If
            End If
            Return DateiName
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Mit dem Ablauf des TimerProgrammLaufEnde wird die verstrichene Zeit ohne Progammaktivität geprüft.<BR></BR>
    ''' Wurde die Zeit überschitten bedeutet dies das die PCDMIS Inspection abgeschlossen und automatisch geschlossen wurde.
    ''' </summary>
    Private Sub TimerProgrammLaufEnde_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerProgrammLaufEnde.Tick
        Try
            ' The handler first locks remote control and the execute buttons, so nothing can be
            ' started while the run is being wound up.
            APPSetting.RemotePanelEnabled = False

            ' The timer stops itself at once, so one detected end runs this handler only once.
            TimerSetzen(TimerProgrammLaufEnde, False)

            EnableExecuteButtons(False)

            'Add-Ons:Access points
            If InvokeRequired Then
                ' The BeforeProgramClose add-on hook runs on the UI thread, and it runs before any
                ' end-of-run timer is armed.
                Invoke(Sub()
                           'Add-On use point: BeforeProgramClose
                           RunAddOns(APPSetting.UseAddOns.UseAddOnBeforeProgramClose.Use,
                                     APPSetting.UseAddOns.UseAddOnBeforeProgramClose.ListOfUsedMethod,
                                     Lng.KommentareFuerMSGBOX(95),
                                     "Before closing part program")
                       End Sub)
            Else
                'Add-On use point: BeforeProgramClose
                RunAddOns(APPSetting.UseAddOns.UseAddOnBeforeProgramClose.Use,
                          APPSetting.UseAddOns.UseAddOnBeforeProgramClose.ListOfUsedMethod,
                          Lng.KommentareFuerMSGBOX(95),
                          "Before closing part program")
            End If

            ' Each run type hands over to its own end timer. With a Lauftyp other than these
            ' three, no end timer is started.
            Select Case APPSetting.Lauftyp
                Case "Einfachlauf"
                    ' For a single run, the end timer is skipped while
                    ' ErsterLaufBeimNachmessenImPalettenlauf is set. The flag is not reset in this
                    ' branch.
                    If Not APPSetting.ErsterLaufBeimNachmessenImPalettenlauf Then
                        TimerSetzen(TimerProgrammEndeEinfachlauf, True)
                    End If
                Case "Mehrfachlauf"
                    TimerSetzen(TimerProgrammEndeMehrfachlauf, True)
                Case "Palettenlauf"

                    ' In a pallet run, the first re-measurement run only clears the flag and
                    ' starts no end timer. The next run's end then goes the normal way.
                    If Not APPSetting.ErsterLaufBeimNachmessenImPalettenlauf Then
                        TimerSetzen(TimerProgrammEndePalettenlauf, True)
                    Else
                        APPSetting.ErsterLaufBeimNachmessenImPalettenlauf = False
                    End If

            End Select

            TimerSetzen(TimerTasteranzeigeMonitor, False)
            ' The dialog helper used to start the pallet run is released once the run has ended.
            ExecWinAPI = Nothing

            ' Invoke runs the progress reset on the UI thread and waits for it to finish.
            Invoke(Sub()
                       PP_Fortschritt.Value = 0
                   End Sub)

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Setzt den Text eines Objekts, bei Bedarf über Invoke.
    ''' </summary>
    ''' <param name="ObjectID">Object das angesprochen werden soll</param>
    ''' <param name="sText">Der String der übergeben werden soll</param>
    Private Sub TextSetzen(ByVal ObjectID As Object, ByVal sText As String)
        Try
            If InvokeRequired Then
                ' Called from a worker thread, the method calls itself again on the UI thread
                ' through the StrText delegate. The Text property is set by late binding, so any
                ' object with a Text property works.
                Invoke(New StrText(AddressOf TextSetzen), ObjectID, sText)
            Else
                ObjectID.Text = sText
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub ValueSetzen(ByVal ObjectID As Object, ByVal sText As String)
        Try
            If InvokeRequired Then
                ' The value arrives as a String and is converted by late binding when Value is
                ' assigned. For example, ValueSetzen(PP_Fortschritt, 0) passes "0", which becomes
                ' 0 again.
                Invoke(New ValueText(AddressOf ValueSetzen), ObjectID, sText)
            Else
                ObjectID.Value = sText
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub ObjectEnabled(ByVal ObjectID As Object, ByVal bEnable As Boolean)
        Try
            If InvokeRequired Then
                ' ObjectEnabled uses the same Invoke pattern as TextSetzen, but sets Enabled
                ' through the OE delegate.
                Invoke(New OE(AddressOf ObjectEnabled), ObjectID, bEnable)
            Else
                ObjectID.Enabled = bEnable
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub


    ''' <summary>
    ''' This is the only Public helper of the group, because timers of the form are switched through
    ''' it. Enabled is set on the UI thread, and False stops the timer.
    ''' </summary>
    Public Sub TimerSetzen(ByVal TimerID As Object, ByVal bEnable As Boolean)
        Try
            If InvokeRequired Then
                Invoke(New TS(AddressOf TimerSetzen), TimerID, bEnable)
            Else
                TimerID.Enabled = bEnable
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub SWertSetzen(ByVal ObjektID As Object, ByVal sString As String)
        Try
            If InvokeRequired Then
                ' SWertSetzen works like TextSetzen but goes through the sWertSchreiben delegate.
                Invoke(New sWertSchreiben(AddressOf SWertSetzen), ObjektID, sString)
            Else
                ObjektID.Text = sString
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub BWertSetzen(ByVal ObjektID As Object, ByVal bEnable As Boolean)
        Try
            If InvokeRequired Then
                ' BWertSetzen works like ObjectEnabled but goes through the bWertSchreiben
                ' delegate.
                Invoke(New bWertSchreiben(AddressOf BWertSetzen), ObjektID, bEnable)
            Else
                ObjektID.Enabled = bEnable
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub MYObjektTextSetzen(ByVal ObjektID As Object, ByVal sMyString As String)
        Try
            Dim sMyString2 As String = ""
            ' Line feeds are replaced by spaces, and a leading space is added. For example, "A" &
            ' vbLf & "B" becomes " A B". A string without vbLf is left exactly as it is.
            If Split(sMyString, vbLf).Length > 1 Then
                For i As Integer = 0 To Split(sMyString, vbLf).Length - 1
                    sMyString2 = sMyString2 & " " & Split(sMyString, vbLf)(i)
                Next
                sMyString = sMyString2
            End If
            If InvokeRequired Then
                ' The flattened string is passed on, so the call made through Invoke has no line
                ' feeds left to join.
                Invoke(New MYObjektText(AddressOf MYObjektTextSetzen), ObjektID, sMyString)
            Else
                ObjektID.Text = sMyString
                ' Refresh runs after the text has been set, so the control repaints at once even while
                ' a long task is running.
                ObjektID.Refresh()
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub


    Private Sub ListeMenu_Click(sender As Object, e As EventArgs) Handles ListeMenu.Click
        Try
            ' The submenu state is worked out again from Freigabe each time the list menu is
            ' opened.
            StartargumentlisteEinrichtenMenu.Enabled = Freigabe
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub TimerProgrammAngehalten_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerProgrammAngehalten.Tick
        Try
            ' The timer is one-shot: it stops itself before doing any work.
            TimerSetzen(TimerProgrammAngehalten, False)

            ' The close menu is enabled again only when Freigabe is True.
            If ProgrammSchließenMenu.Enabled = False And Freigabe = True Then
                ProgrammSchließenMenu.Enabled = True
            End If

            WindowState = APPSetting.curAPP_WindowState

            ' The paused-program handling runs only when no PCD_MessageBox is held.
            If PCD_MessageBox Is Nothing Then

                Select Case APPSetting.Lauftyp
                    Case "Einfachlauf"

                        ' For a single run, the areas are released.
                        ' TimerProgrammAngehaltenEinfachlauf is started only when the program is
                        ' to be closed at the end, and remote and execute buttons are locked in
                        ' every case.
                        BereicheNachMessungFreigeben()

                        If APPSetting.ProgrammAmEndeSchliessen Then
                            TimerSetzen(TimerProgrammAngehaltenEinfachlauf, True)
                        End If
                        APPSetting.RemotePanelEnabled = False
                        EnableExecuteButtons(False)
                    Case "Mehrfachlauf"

                        If Freigabe = True Then

                            ' With Freigabe, the operator is asked first. Without it, the program
                            ' is closed without asking.
                            If AbfrageSollProgrammGeschlossenWerden() = vbYes Then

                                If CloseRoutine(False) Then
                                    'Gewisse Zeit warten bis das Progamm geschlossen wurde
                                    System.Threading.Thread.Sleep(APPSetting.Zeit_ProgrammEnde)
                                    ' After a successful close and the Zeit_ProgrammEnde wait, the
                                    ' abort dialog timer is started only if
                                    ' ProgrammAbgebrochenManuellGeschlossen was set. The flag is
                                    ' cleared so the dialog is not started twice.
                                    If ProgrammAbgebrochenManuellGeschlossen Then
                                        ProgrammAbgebrochenManuellGeschlossen = False
                                        TimerSetzen(TimerProgrammAbbruchStarten, True)
                                    End If
                                End If
                                Show()

                                If APPSetting.StartMitBarCodeActiv Then
                                    tbxBarkodeStart.Focus()
                                End If

                            Else

                                ' When the operator keeps the program open and PC-DMIS is
                                ' invisible, only the file and close menus stay usable. The abort
                                ' timer is started in every case.
                                If APPSetting.PCDMIS_Unsichtbar Then
                                    DateiMenu.Enabled = True
                                    ProgrammSchließenMenu.Enabled = True
                                    KonfigurierenMenu.Enabled = False
                                    SpracheMenu.Enabled = False
                                    BeendenMenu.Enabled = False
                                End If
                                TimerSetzen(TimerProgrammAbbruchStarten, True)

                            End If

                        Else
                            If CloseRoutine(False) Then
                                'Gewisse Zeit warten bis das Progamm geschlossen wurde
                                System.Threading.Thread.Sleep(APPSetting.Zeit_ProgrammEnde)
                                If ProgrammAbgebrochenManuellGeschlossen Then
                                    ProgrammAbgebrochenManuellGeschlossen = False
                                    TimerSetzen(TimerProgrammAbbruchStarten, True)
                                End If
                            End If
                        End If

                        ' The progress bar and the remote panel buttons are reset after every
                        ' paused multiple run, whatever the operator chose.
                        ValueSetzen(PP_Fortschritt, 0)

                        RemotePanelButtonsDefaultValues()

                    Case "Palettenlauf"
                        ' A paused pallet run goes straight to the abort dialog.
                        My.Forms.FrmBeimPPAbbruch.Show()
                End Select
            End If

            ' TimerTasteranzeigeMonitor is stopped on the UI thread at the end, for every run
            ' type.
            Invoke(Sub()
                       TimerTasteranzeigeMonitor.Stop()
                   End Sub)

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' One-shot: stops itself, shows the abort form and drops the pallet place queue. The log line
    ''' therefore always reports "Nothing".
    ''' </summary>
    Private Sub TimerProgrammAbbruchStarten_Tick(sender As Object, e As EventArgs) Handles TimerProgrammAbbruchStarten.Tick
        Dim ProcName As String = New StackTrace().GetFrame(0).GetMethod.Name
        Try
            ' --- Ausdruck anzeigen, Formular öffnen und anzeigen
            TimerSetzen(TimerProgrammAbbruchStarten, False)
            FrmBeimPPAbbruch.Show()

            ' --- Wenn nur ein Spannplatz, dann darf es keine PalettenSpannplatz geben
            PalletPlaces = Nothing

            If DebugMode Then WriteLogFile($"PRC: {ProcName}; Pallet Places = {If(Not IsNothing(PalletPlaces), String.Join("; ", PalletPlaces), "Nothing")}", "TimerProgrammAbbruchStarten_Tick")


        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub DateiMenu_Click(sender As Object, e As EventArgs) Handles DateiMenu.Click
        Try
            ' Parts is read again from the running application each time the menu opens. When App
            ' is Nothing, Parts becomes Nothing as well.
            PCD.Parts = PCD.App?.PartPrograms

            ' The close menu is enabled only when at least one part program is open.
            ProgrammSchließenMenu.Enabled = (If(PCD.Parts?.Count, 0) > 0)

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub BereicheVorMessungSperren()
        Try
            ' The method calls itself on the UI thread and returns, so its body always runs on the
            ' UI thread and the ObjectEnabled calls below set Enabled directly.
            If InvokeRequired Then
                Invoke(Sub()
                           BereicheVorMessungSperren()
                       End Sub)
                Exit Sub
            End If

            LblRemote.Visible = True

            Select Case APPSetting.Lauftyp
                ' A single run leaves MessauftragMenu enabled. Multiple and pallet runs lock it as
                ' well.
                Case "Einfachlauf"
                    ObjectEnabled(DateiMenu, False)
                    ObjectEnabled(ListeMenu, False)
                    ObjectEnabled(ExtrasMenu, False)
                    ObjectEnabled(InfoMenu, False)
                    ObjectEnabled(tbxBarkodeStart, False)
                    ObjectEnabled(MenueBarcodeFileReadingActivate, False)
                    ValueSetzen(PP_Fortschritt, 0)

                Case "Mehrfachlauf"
                    ObjectEnabled(DateiMenu, False)
                    ObjectEnabled(ListeMenu, False)
                    ObjectEnabled(MessauftragMenu, False)
                    ObjectEnabled(ExtrasMenu, False)
                    ObjectEnabled(InfoMenu, False)
                    ObjectEnabled(tbxBarkodeStart, False)
                    ObjectEnabled(MenueBarcodeFileReadingActivate, False)
                    ValueSetzen(PP_Fortschritt, 0)

                    ' A multiple run starts counting at 0 each time the screen is locked.
                    AktuellerLauf = 0

                Case "Palettenlauf"
                    ObjectEnabled(DateiMenu, False)
                    ObjectEnabled(ListeMenu, False)
                    ObjectEnabled(MessauftragMenu, False)
                    ObjectEnabled(ExtrasMenu, False)
                    ObjectEnabled(InfoMenu, False)
                    ObjectEnabled(tbxBarkodeStart, False)
                    ObjectEnabled(MenueBarcodeFileReadingActivate, False)
                    ValueSetzen(PP_Fortschritt, 0)

                    ' A pallet run also locks the pallet layout, display mode, alignment list, run
                    ' parameters, start offsets and the load button, so the pallet setup cannot
                    ' change during the run.
                    ObjectEnabled(TlpMultiPallet, False)

                    ObjectEnabled(grpAnzeigemodusPalettenlauf, False)
                    ObjectEnabled(cbx_ListeDerExtAusrichtungen, False)
                    ObjectEnabled(lbl_AusgewaehltesProgramm, False)
                    ObjectEnabled(grb_PalettenLaufParameter, False)
                    ObjectEnabled(grb_StartOffsets, False)

                    ObjectEnabled(BtLoadRoutine, False)
            End Select

            ' The wait cursor is turned on for every Lauftyp, including one that matches none of
            ' the cases above.
            Use_WaitCursor(True)

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

End Class
