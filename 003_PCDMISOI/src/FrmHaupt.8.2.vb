' Ends, aborts and clean-up of measurement runs on the main form. The tick handlers for run end
' and program halt stop their own timer first, so each acts once. They then branch on
' APPSetting.Lauftyp ("Einfachlauf", "Mehrfachlauf", "Palettenlauf") and start a follow-up timer,
' ask the user, or show FrmBeimPPAbbruch. NachDemLetztenProgrammlaufPalettenlauf resets the state
' shared with the run start: the start snapshot, the pallet grids, PalletPlaces and the
' ParameterFehlen/MRNotFound flags. The small setters re-enter themselves through Invoke when
' called off the UI thread, so timers, add-on calls and control writes all land on the form's
' thread.
Imports System.Windows.Forms.Design.AxImporter
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.Window
Imports PCDLRN
Imports PCDMIS_OI.CustControl

Partial Public Class FrmHaupt
    Inherits System.Windows.Forms.Form

#Region "Wird beim letzten Programmlauf ausgeführt (Palettenlauf)"

    ''' <summary>
    ''' Steps run in a fixed order: save and close the routine, wait, restore the start fields,
    ''' reset flags and grids, run the add-ons, delete files, store values and unlock the form.
    ''' Everything sits in one Try, so an exception at any step skips all later steps and only its
    ''' stack trace is written.
    ''' </summary>
    Private Sub NachDemLetztenProgrammlaufPalettenlauf()
        ' Frame 0 of a new stack trace is this method itself, so ProcName holds its own name for
        ' the debug log lines.
        Dim ProcName As String = New StackTrace().GetFrame(0).GetMethod.Name
        Try

            ' --- Wenn nur ein Spannplatz, dann darf es keine PalettenSpannplatz geben
            PalletPlaces = Nothing

            ' --- Das aktuelle Prg speichert werden
            If PCD.Part Is Nothing Then
            Else
                ' Saves under the active program's current full path, using the first schema
                ' returned by GetAvailableSchemasForSaveAs(True). An empty schema array raises an
                ' exception at index 0, which jumps to the Catch and skips the rest of the
                ' clean-up.
                PCD.Part.SaveAs3(PCD.App?.ActivePartProgram?.FullName, PCD.Part?.GetAvailableSchemasForSaveAs(True)(0), False)
            End If

            ' --- Alle Routinen schliessen
            CloseRoutine()
            ' --- Wartezeit, ob alle Routinen vollständig geschlossen sind
            Threading.Thread.Sleep(APPSetting.Zeit_ProgrammEnde)

            ' --- Laufparameter wieder zurücksetzen
            With GesetzteParameterAmMessauftragStartPalettenlauf
                ' Restores the start place and part count the user entered when the order started.
                ' This must happen before the snapshot is set to Nothing a few lines below.
                tbx_AktuellerLauf.Text = .StartPlatz
                tbx_AnzahlDerTeile.Text = .AnzahlDerTeile
            End With

            ' --- Haupaparameter auf Standard
            MessauftragLaeuft = False
            ' Defaults for the next order: the pallet starts again at place 1 with a part count of
            ' 0.
            StartSpannplatz = 1
            AnzahlDerTeile = 0

            ' --- Laufparameter löschen
            GesetzteParameterAmMessauftragStartPalettenlauf = Nothing

            ' --- Die letzte oder zweite Wert löschen
            With dgvMessauftragPalettenlaufVariablenShow
                ' Only the value column is emptied; the rows and their variable names stay in the
                ' grid for the next run.
                If LaufvariablenPalettenlauf.Length > 0 Then
                    For ZeilenZähler As Integer = 0 To .RowCount - 1
                        .Rows(ZeilenZähler).Cells("VariablenWerte").Value = ""
                    Next
                End If
            End With

            ' --- Die alle BereicheWahl auf 1
            With dgvMessauftragPalettenlaufBereiche
                ' The Nothing check comes first so that reading Length cannot fail; every row's
                ' BereicheWahl is then set back to 1.
                If Not IsNothing(PalettenDeklarierteBereiche) Then
                    If PalettenDeklarierteBereiche.Length > 0 Then
                        For ZeilenZähler As Integer = 0 To .RowCount - 1
                            .Rows(ZeilenZähler).Cells("BereicheWahl").Value = 1
                        Next
                    End If
                End If
            End With

            ' ---- Event OnEndOfProgramWasRun  9  der AddOn DLL herausrufen, nachdem das letzte Prg geschlossen ist
            If Me.InvokeRequired Then
                ' The add-on call is marshalled to the UI thread when this runs on a background
                ' thread; its Boolean result is not used here.
                Me.Invoke(Sub()
                              Dim UseAddOn_AfterClosingPartProgram As Boolean = RunAddOns(APPSetting.UseAddOns.UseAddOnIfProgramClosed.Use, APPSetting.UseAddOns.UseAddOnIfProgramClosed.ListOfUsedMethod, Lng.KommentareFuerMSGBOX(96), "After closing part program")
                          End Sub)
            Else
                ' Same add-on call when already on the UI thread.
                Dim UseAddOn_AfterClosingPartProgram As Boolean = RunAddOns(APPSetting.UseAddOns.UseAddOnIfProgramClosed.Use, APPSetting.UseAddOns.UseAddOnIfProgramClosed.ListOfUsedMethod, Lng.KommentareFuerMSGBOX(96), "After closing part program")
            End If
            ' ----

            ' --- Alle TEP-Files löschen
            DeletePartProgramAndFiles(Nothing)

            ' --- Alle Werte übernehmen
            AktuelleWerteUebernahme()
            ' --- Lokale Variablen in Register abspeichern
            LokaleVariableSpeichern()

            ' Areas are unlocked only after the current values and local variables have been
            ' stored above.
            BereicheNachMessungFreigeben()

            ' --- Fenster nach Config
            Me.WindowState = APPSetting.curAPP_WindowState

            ' --- Status und Text - Farbe - ändern (OK ---> grün, X  ---> rot)
            If ParameterFehlen Or MRNotFound Then
                ' Either flag marks the order as interrupted and turns the status red. Both flags
                ' are cleared here so the next order starts neutral; in the green branch both are
                ' already False.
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

            ' --- Form Titel neu schreiben
            SchowTitle()

            ' The barcode field gets focus only when configured and multi-pallet is not in use. If
            ' MultiPallet is Nothing, the nullable comparison yields Nothing, If treats that as
            ' False, and BCAktivieren is skipped as well.
            If APPSetting.AufBarCodeFokusSetzen Then
                If Not MultiPallet?.Use = True Then
                    BCAktivieren()
                End If
            End If
            ' Set after all clean-up, so a True value means every step above completed without an
            ' exception.
            PalletComplited = True

            If DebugMode Then
                WriteLogFile($"PRC: {ProcName}; Last measurement is done", "NachDemLetztenProgrammlaufPalettenlauf")
                WriteLogFile($"PRC: {ProcName}; Start pallet place = {StartSpannplatz}", "NachDemLetztenProgrammlaufPalettenlauf")
                WriteLogFile($"PRC: {ProcName}; Pallet complited = {PalletComplited}", "NachDemLetztenProgrammlaufPalettenlauf")
            End If

        Catch ex As Exception
            ' Errors are reported by stack trace only; the exception message is not passed on.
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub
#End Region

#Region "Sind alle Routinen geschlossen"

    ''' <summary>
    ''' Returns False while any process named in ProcessList.prl is still running, and puts those
    ''' names, each with ".exe" added and joined by ";", in ListeDerNichtGeschlossenenProzesse. A
    ''' missing file counts as nothing running. Each True result also removes the first pallet
    ''' place, so every call that returns True consumes one place. After an exception the function
    ''' falls through and returns the Boolean default False.
    ''' </summary>
    Private Function AlleProcesseGeschlossen() As Boolean
        Dim ProcName As String = New StackTrace().GetFrame(0).GetMethod.Name
        Try

            Dim ProzessAktiv As Boolean = False

            ' Cleared on every call so that names from an earlier check do not remain.
            ListeDerNichtGeschlossenenProzesse = ""

            Dim TermProzesslistenDateiPfad As String = IO.Path.Combine(APPSetting.FolderAlleUserEinstellungen, "ProcessList.prl")

            If IO.File.Exists(TermProzesslistenDateiPfad) Then

                Dim AllProcessList() As String = GetFileContent(ProcName, TermProzesslistenDateiPfad, Nothing) ' Liste der Namen aller PCDMIS-Prozesse

                ' Count on the array is the LINQ extension; an empty file leaves the list empty
                ' and the result True.
                If AllProcessList.Count > 0 Then
                    Dim listOfNoClosedPCDMISProgramms As New List(Of String)
                    For Each PCDMIS_Prozess As String In AllProcessList
                        ' Example: file lines "A" and "B" with only A running give the list
                        ' "A.exe" and a return value of False.
                        If ProzesGestartet(PCDMIS_Prozess) Then
                            ProzessAktiv = True
                            listOfNoClosedPCDMISProgramms.Add(PCDMIS_Prozess & ".exe")
                        End If
                    Next

                    If listOfNoClosedPCDMISProgramms.Count > 0 Then
                        ListeDerNichtGeschlossenenProzesse = String.Join(";", listOfNoClosedPCDMISProgramms)
                    End If
                End If

                If ProzessAktiv Then
                    ProzessAktiv = False
                    Return False
                End If
            End If
            ' Reached only when no listed process runs. Example: places {3, 4, 5} become {4, 5},
            ' so the next place moves to index 0.
            If Not PalletPlaces Is Nothing Then
                If PalletPlaces.Count > 0 Then
                    PalletPlaces.RemoveAt(0)
                    If DebugMode Then WriteLogFile($"PRC: {ProcName}; Pallet Places = {If(Not IsNothing(PalletPlaces), String.Join("; ", PalletPlaces), "Nothing")}", "AlleProcesseGeschlossen")
                End If
            End If
            Return True

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Function
#End Region

    ''' <summary>
    ''' Each tick flips FrmAnzeigeDerProzesse between half-transparent red and opaque dark, so one
    ''' full blink takes two timer intervals. Any colour other than the red one switches to red, so
    ''' an initially neutral form turns red on the first tick.
    ''' </summary>
    Private Sub TimerRahmenFarbeProzesseUmschalten_Tick(sender As Object, e As EventArgs) Handles TimerRahmenFarbeProzesseUmschalten.Tick
        ' Ein/Ausschalten die Rahmenfarbe auf dem Form "FrmAnzeigeDerProzesse"
        ' Für das Anzeigen der noch nicht geschlossenen Prozesse

        Dim InvokeReq As Boolean = True
        Try

            With FrmAnzeigeDerProzesse
                ' InvokeReq is always True, so this reads simply as "if Invoke is required"; both
                ' branches do the same toggle.
                If .InvokeRequired = InvokeReq Then
                    .Invoke(Sub()
                                ' The equality holds because both colours are made by
                                ' Color.FromArgb with the same values; Color equality also
                                ' compares the name state, so a named colour with the same ARGB
                                ' value would not match.
                                If .BackColor = Color.FromArgb(237, 64, 74) Then
                                    .BackColor = Color.FromArgb(63, 83, 90)
                                    .Opacity = 1
                                Else
                                    .BackColor = Color.FromArgb(237, 64, 74)
                                    .Opacity = 0.5
                                End If

                            End Sub)
                Else
                    If .BackColor = Color.FromArgb(237, 64, 74) Then
                        .BackColor = Color.FromArgb(63, 83, 90)
                        .Opacity = 1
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
    ''' Returns DateiName whether or not the .aln file exists; a missing file only triggers the info
    ''' message. An empty name returns "" and leaves WKSFuerPalettenVersatz unchanged; "" also comes
    ''' back after an exception.
    ''' </summary>
    Private Function AusrichtungIDAusDatei(DateiName As String) As String
        ' --- Die Extra Ausrichtung - WKS aus dem Dateinamen (txt-Datei) holen
        ' --- Die txt-Datei - Dateiname entspricht die Extra Ausrichtung - Name der WKS
        Try

            If Not DateiName = "" Then
                WKSFuerPalettenVersatz = ""
                ' The path is plain concatenation, so PfadExterneWKS must end with a separator.
                ' Example: "WKS\" and "A1" give "WKS\A1.aln".
                If IO.File.Exists(PfadExterneWKS & DateiName & ".aln") Then
                    Return DateiName
                Else
                    ' --- Es ist kein WKS als Datei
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
    ''' Fires when a run has ended. It stops itself and the execute buttons so the end is handled
    ''' once, calls the before-close add-ons, then hands over to the end timer of the current run
    ''' type.
    ''' </summary>
    Private Sub TimerProgrammLaufEnde_Tick(sender As Object, e As EventArgs) Handles TimerProgrammLaufEnde.Tick
        ' --- Event das Programmende überwachen
        Try

            ' --- Timer stoppen
            APPSetting.RemotePanelEnabled = False
            TimerSetzen(TimerProgrammLaufEnde, False)
            EnableExecuteButtons(False)

            ' ---- Event OnBeforeClosingPrgFile  8  der AddOn DLL herausrufen, bevor das letzte Prg geschlossen ist
            If Me.InvokeRequired Then
                Me.Invoke(Sub()
                              Dim UseAddOn_BeforeClosingPartProgram As Boolean = RunAddOns(APPSetting.UseAddOns.UseAddOnBeforeProgramClose.Use, APPSetting.UseAddOns.UseAddOnBeforeProgramClose.ListOfUsedMethod, Lng.KommentareFuerMSGBOX(95), "Before closing part program")
                          End Sub)
            Else
                Dim UseAddOn_BeforeClosingPartProgram As Boolean = RunAddOns(APPSetting.UseAddOns.UseAddOnBeforeProgramClose.Use, APPSetting.UseAddOns.UseAddOnBeforeProgramClose.ListOfUsedMethod, Lng.KommentareFuerMSGBOX(95), "Before closing part program")
            End If
            ' ----

            Select Case APPSetting.Lauftyp
                Case "Einfachlauf"
                    ' In single runs the end timer is skipped while the first-rerun flag is set,
                    ' and this branch leaves the flag as it is.
                    If Not APPSetting.ErsterLaufBeimNachmessenImPalettenlauf Then TimerSetzen(TimerProgrammEndeEinfachlauf, True)
                    Exit Select
                Case "Mehrfachlauf"
                    TimerSetzen(TimerProgrammEndeMehrfachlauf, True)
                    Exit Select
                Case "Palettenlauf"
                    ' In pallet runs the flag is consumed: only the first end after a re-measure
                    ' skips TimerProgrammEndePalettenlauf, and later ends start it again. An
                    ' unknown Lauftyp starts no timer at all.
                    If Not APPSetting.ErsterLaufBeimNachmessenImPalettenlauf Then
                        TimerSetzen(TimerProgrammEndePalettenlauf, True)
                    Else
                        APPSetting.ErsterLaufBeimNachmessenImPalettenlauf = False
                    End If
                    Exit Select
            End Select

            TimerSetzen(TimerTasteranzeigeMonitor, False)
            ' Cleared so the next run starts without the previous run's reference.
            ExecWinAPI = Nothing

            ' Invoke from the UI thread itself runs the delegate at once, so this works from
            ' either thread.
            Me.Invoke(Sub()
                          PP_Fortschritt.Value = 0
                      End Sub)

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try

    End Sub

    ''' <summary>
    ''' Off the UI thread the method calls itself again through the StrText delegate with the same
    ''' arguments; that second call takes the Else branch. The Text write is late bound, so any
    ''' object with a Text property works, and any other object raises an exception that is logged.
    ''' </summary>
    Private Sub TextSetzen(ObjectID As Object, sText As String)
        'Wird aufgerufen, um Steuerlementen and SubRoutines diesen ein Text zu setzen

        Try
            If Me.InvokeRequired Then
                Me.Invoke(New StrText(AddressOf TextSetzen), {ObjectID, sText})
            Else
                ObjectID.text = sText
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub
    ''' <summary>
    ''' Value is set late bound from a string, so the string must convert to the control's value
    ''' type; for example "0" resets a progress bar, while non-numeric text throws and is logged.
    ''' </summary>
    Private Sub ValueSetzen(ObjectID As Object, sText As String)
        'Wird aufgerufen, um Progressbars diesen ein Wert zu setzen

        Try
            If Me.InvokeRequired Then
                Me.Invoke(New ValueText(AddressOf ValueSetzen), {ObjectID, sText})
            Else
                ObjectID.Value = sText
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Same self-invoking pattern as TextSetzen, writing Enabled through the OE delegate.
    ''' </summary>
    Private Sub ObjectEnabled(ObjectID As Object, bEnable As Boolean)
        'Wird aufgerufen, um Steuerlementen and SubRoutines zu aktivieren oder de-Aktivieren

        Try
            If Me.InvokeRequired Then
                Me.Invoke(New OE(AddressOf ObjectEnabled), {ObjectID, bEnable})
            Else
                ObjectID.Enabled = bEnable
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub
    ''' <summary>
    ''' Public so other code can switch this form's timers. Enabling through Invoke starts the timer
    ''' on the form's thread, whose message loop drives its Tick events.
    ''' </summary>
    Public Sub TimerSetzen(TimerID As Object, bEnable As Boolean)
        'Steuerlemente aktivieren 
        'Me --> zu welchem Formular gehört der Timer, mit alle!!!! von Invoke, 
        'wenn im Hintergrund das Timer gestartet werden soll

        Try
            If Me.InvokeRequired Then
                Me.Invoke(New TS(AddressOf TimerSetzen), {TimerID, bEnable})
            Else
                TimerID.Enabled = bEnable
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Writes Text through the sWertSchreiben delegate, in the same way as TextSetzen.
    ''' </summary>
    Private Sub SWertSetzen(ObjektID As Object, sString As String)
        'Wird aufgerufen, um Textkästen den Sting zu schreiben
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New sWertSchreiben(AddressOf SWertSetzen), {ObjektID, sString})
            Else
                ObjektID.Text = sString
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Writes Enabled, not a value, through its own bWertSchreiben delegate; the effect matches
    ''' ObjectEnabled.
    ''' </summary>
    Private Sub BWertSetzen(ObjektID As Object, bEnable As Boolean)

        'Wird aufgerufen, um Steuerlementen ein Wert zu schreiben
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New bWertSchreiben(AddressOf BWertSetzen), {ObjektID, bEnable})
            Else
                ObjektID.Enabled = bEnable
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Flattens multi-line text before marshalling, so the re-entered call already sees a single
    ''' line. Every piece gets a leading space: "A" &amp; vbLf &amp; "B" becomes " A B". With CR-LF
    ''' input the vbCr stays on each piece. Refresh repaints the control at once.
    ''' </summary>
    Private Sub MYObjektTextSetzen(ObjektID As Object, sMyString As String)
        'Wird aufgerufen, um Steuerlementen ein Wert zu schreiben

        Try
            Dim sMyOneLineString As String = ""

            If Split(sMyString, vbLf).Length > 1 Then
                For iteration As Integer = 0 To Split(sMyString, vbLf).Length - 1
                    sMyOneLineString = sMyOneLineString & " " & Split(sMyString, vbLf)(iteration)
                Next
                sMyString = sMyOneLineString
            End If

            If Me.InvokeRequired Then
                Me.Invoke(New MYObjektText(AddressOf MYObjektTextSetzen), {ObjektID, sMyString})
            Else
                ObjektID.Text = sMyString
                ObjektID.Refresh()
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub
    Private Sub ListeMenu_Click(sender As Object, e As EventArgs) Handles ListeMenu.Click
        Try
            ' The entry's enabled state is taken from Freigabe each time the list menu is opened.
            StartargumentlisteEinrichtenMenu.Enabled = Freigabe
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Runs once after PC-DMIS halts the program, and only when no PCD_MessageBox is open. Single
    ''' runs unlock areas and may start the single-run close timer. Multiple runs ask, or close
    ''' directly without Freigabe. Pallet runs show the abort form. The probe monitor timer is
    ''' stopped in every case.
    ''' </summary>
    Private Sub TimerProgrammAngehalten_Tick(sender As Object, e As EventArgs) Handles TimerProgrammAngehalten.Tick
        'Nach dem der PC-DMIS Prg geschlossen wurde
        Try
            ' --- Timer stoppen 
            TimerSetzen(TimerProgrammAngehalten, False)

            ' --- Die Kontrolle - Freigabe - Fenster öffnen
            If ProgrammSchließenMenu.Enabled = False And Freigabe Then ProgrammSchließenMenu.Enabled = True

            ' --- Das Happtfenster anzeigen, wenn es nach PCD minimiert wurde
            Me.WindowState = APPSetting.curAPP_WindowState

            If PCD_MessageBox Is Nothing Then

                Select Case APPSetting.Lauftyp
                    Case "Einfachlauf"
                        ' --- Die überprüften Bereiche und Daten wieder freigeben
                        BereicheNachMessungFreigeben()

                        If APPSetting.ProgrammAmEndeSchliessen Then
                            TimerSetzen(TimerProgrammAngehaltenEinfachlauf, True)
                        End If
                        ' --- Remote-Panel Buttons nach PCDMIS schliessen wieder deaktivieren
                        APPSetting.RemotePanelEnabled = False
                        EnableExecuteButtons(False)

                    Case "Mehrfachlauf"
                        If Freigabe Then
                            ' Only a user with Freigabe is asked; without it the routine is closed
                            ' with no question.
                            Dim combutState = AbfrageSollProgrammGeschlossenWerden()
                            If combutState = DialogResult.Yes Then

                                ' The wait and the abort timer depend on CloseRoutine returning
                                ' True. The manual-close flag is cleared before the timer starts
                                ' so the abort dialog is raised once.
                                If CloseRoutine() Then
                                    Threading.Thread.Sleep(APPSetting.Zeit_ProgrammEnde)
                                    If ProgrammAbgebrochenManuellGeschlossen Then
                                        ProgrammAbgebrochenManuellGeschlossen = False
                                        TimerSetzen(TimerProgrammAbbruchStarten, True)
                                    End If
                                End If
                                ' The main form is shown again after closing, and the barcode
                                ' field gets focus when start by barcode is configured.
                                Me.Show()

                                If APPSetting.StartMitBarCodeActiv Then
                                    tbxBarkodeStart.Focus()
                                End If
                            Else
                                ' Declining keeps the program open. With PC-DMIS hidden, only file
                                ' handling and close stay usable, while configuration, language
                                ' and exit are blocked until the program closes.
                                If APPSetting.PCDMIS_Unsichtbar Then
                                    DateiMenu.Enabled = True
                                    ProgrammSchließenMenu.Enabled = True
                                    KonfigurierenMenu.Enabled = False
                                    SpracheMenu.Enabled = False
                                    BeendenMenu.Enabled = False
                                End If
                                ' On "No" the abort timer is started directly.
                                TimerSetzen(TimerProgrammAbbruchStarten, True)
                            End If

                        Else
                            ' Without Freigabe the routine is closed directly and follows the same
                            ' wait and abort-timer steps as the "Yes" path.
                            If CloseRoutine() Then
                                Threading.Thread.Sleep(APPSetting.Zeit_ProgrammEnde)
                                If ProgrammAbgebrochenManuellGeschlossen Then
                                    ProgrammAbgebrochenManuellGeschlossen = False
                                    TimerSetzen(TimerProgrammAbbruchStarten, True)
                                End If
                            End If

                        End If

                        ' --- Fortschrittsbalken auf 0 stellen
                        ValueSetzen(PP_Fortschritt, 0)

                        ' --- Ein muss für die Online Panel Benutzung
                        RemotePanelButtonsDefaultValues()

                    ' For pallet runs the abort form handles all further steps.
                    Case "Palettenlauf"
                        FrmBeimPPAbbruch.Show()
                End Select
            End If


            ' --- Tasteranzeige-Monitor stoppen
            Me.Invoke(Sub()
                          ' Stop runs through Invoke so it executes on the thread that owns the
                          ' timer.
                          TimerTasteranzeigeMonitor.Stop()
                      End Sub)


        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Wenn der Programmabbruch erkannt wird, wird es sofort abgefragt ob die Inspaction geröffnet werden soll.
    ''' Vorher war es im Menu integriert und führte zu Problemem
    ''' </summary>
    Private Sub TimerProgrammAbbruchStarten_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerProgrammAbbruchStarten.Tick
        Dim MethodName As String = New StackTrace().GetFrame(0).GetMethod().Name
        Try
            ' The timer is stopped first, so the abort dialog is shown once per start.
            TimerSetzen(TimerProgrammAbbruchStarten, False)
            ' Uses the default form instance.
            My.Forms.FrmBeimPPAbbruch.Show()

            'New name template of part and rrs files when pallet run
            PalletPlaces = Nothing

            ' PalletPlaces has just been cleared, so this log line shows "Nothing".
            If DebugMode Then
                WriteLogFile($"PRC: {MethodName}; Pallet Places = {If(PalletPlaces IsNot Nothing, String.Join("; ", PalletPlaces), "Nothing")}", "TimerProgrammAbbruchStarten_Tick")
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub DateiMenu_Click(sender As Object, e As EventArgs) Handles DateiMenu.Click
        Try
            ' Refreshes the cached program collection each time the menu opens.
            PCD.Parts = PCD.App?.PartPrograms
            ' The If operator gives a Boolean, so Nothing becomes False. The close entry is
            ' enabled only when at least one part program is open, and it stays disabled when no
            ' application is connected.
            ProgrammSchließenMenu.Enabled = If(PCD.Parts Is Nothing, Nothing, PCD.Parts.Count > 0)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Locks the menus and inputs for the run type before measuring. Off the UI thread the method
    ''' re-invokes itself and returns, so the body runs once on the UI thread, where the
    ''' ObjectEnabled calls then take their direct branch.
    ''' </summary>
    Private Sub BereicheVorMessungSperren()

        Try
            If Me.InvokeRequired Then
                Me.Invoke(Sub()
                              BereicheVorMessungSperren()
                          End Sub)
                Return
            End If
            LblRemote.Visible = True
            ' --- Datenfelder Sperren, dass Keine Eingaben erfolgen vor dem Anmelden
            Select Case APPSetting.Lauftyp
                Case "Einfachlauf"
                    ObjectEnabled(DateiMenu, False)
                    ObjectEnabled(ListeMenu, False)
                    ObjectEnabled(ExtrasMenu, False)
                    ObjectEnabled(InfoMenu, False)
                    ObjectEnabled(tbxBarkodeStart, False)
                    ObjectEnabled(MenueBarcodeFileReadingActivate, False)
                    ValueSetzen(PP_Fortschritt, 0)
                    Exit Select
                Case "Mehrfachlauf"
                    ObjectEnabled(DateiMenu, False)
                    ObjectEnabled(ListeMenu, False)
                    ObjectEnabled(MessauftragMenu, False)
                    ObjectEnabled(ExtrasMenu, False)
                    ObjectEnabled(InfoMenu, False)
                    ObjectEnabled(tbxBarkodeStart, False)
                    ObjectEnabled(MenueBarcodeFileReadingActivate, False)
                    ValueSetzen(PP_Fortschritt, 0)
                    ' Multiple runs also reset the run counter to 0 so the count starts fresh.
                    AktuellerLauf = 0
                    Exit Select
                Case "Palettenlauf"
                    ObjectEnabled(DateiMenu, False)
                    ObjectEnabled(ListeMenu, False)
                    ObjectEnabled(MessauftragMenu, False)
                    ObjectEnabled(ExtrasMenu, False)
                    ObjectEnabled(InfoMenu, False)
                    ObjectEnabled(tbxBarkodeStart, False)
                    ObjectEnabled(MenueBarcodeFileReadingActivate, False)
                    ValueSetzen(PP_Fortschritt, 0)
                    ' Pallet runs additionally lock the multi-pallet, alignment, parameter and
                    ' offset controls and the load button, so the pallet setup cannot change
                    ' during the run.
                    ObjectEnabled(TlpMultiPallet, False)
                    ObjectEnabled(grpAnzeigemodusPalettenlauf, False)
                    ObjectEnabled(cbx_ListeDerExtAusrichtungen, False)
                    ObjectEnabled(lbl_AusgewaehltesProgramm, False)
                    ObjectEnabled(grb_PalettenLaufParameter, False)
                    ObjectEnabled(grb_StartOffsets, False)
                    ObjectEnabled(BtLoadRoutine, False)
                    Exit Select
            End Select
            ' The wait cursor is switched on for every Lauftyp, including values that match no
            ' Case.
            Use_WaitCursor(True)

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

End Class
