' Loads the stored application settings into this settings form and keeps dependent controls
' consistent while the user edits them. AktiviereEinstellungen copies the APPSetting values into
' the controls, fills the four name combos and binds the start-offset grid. It is called again
' after the user switches where settings are stored. The name combos cascade: picking an entry in
' cbx_Name_2 or cbx_Name_3 rebuilds the lists below it without that entry, and ListeWirdGeladen
' decides whether the stored index or the first entry is then selected. Folder buttons open
' Engine.OpenFolderDialog, and most methods catch exceptions and pass the stack trace to
' WriteError instead of raising them.
Imports System.ComponentModel
Partial Public Class FrmEinstellungen
    Inherits Form

    ''' <summary>
    ''' Rebuilds cbx_Name_3 and cbx_Name_4 from cbx_Name_2's items minus its current selection, so
    ''' the same entry cannot be picked twice down the chain. Both targets are cleared first, so
    ''' repeated selections never pile up duplicates.
    ''' </summary>
    Private Sub Cbx_Name_2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbx_Name_2.SelectedIndexChanged
        Try
            Dim MyComboBox As ComboBox = sender
            cbx_Name_3.Items.Clear()
            cbx_Name_4.Items.Clear()
            '--->leere Combo auffüllen
            For i = 0 To MyComboBox.Items.Count - 1
                ' Not applies only to the comparison, so an item is copied when it is not the
                ' selected one or when it is the blank entry, which is therefore always kept.
                ' Example: items A, B, C, D, blank with index 1 selected give A, C, D, blank.
                If Not MyComboBox.SelectedIndex = i Or MyComboBox.Items(i) = "" Then
                    cbx_Name_3.Items.Add(MyComboBox.Items(i))
                    cbx_Name_4.Items.Add(MyComboBox.Items(i))
                End If
            Next
            '--->Wenn die Liste gerade geladen wird die Werte anders einstellen
            If ListeWirdGeladen Then
                ' Assigning SelectedIndex raises cbx_Name_3's SelectedIndexChanged, which rebuilds
                ' cbx_Name_4 from this shortened list. While loading, the stored index is restored
                ' and must lie within the shortened list, or the assignment throws and the Catch
                ' logs it; otherwise the first remaining entry is chosen.
                cbx_Name_3.SelectedIndex = APPSetting.Name_3
            Else
                cbx_Name_3.SelectedIndex = 0
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Applies the same filter one level down: cbx_Name_4 receives cbx_Name_3's items except the
    ''' selected one, with the blank entry always kept.
    ''' </summary>
    Private Sub Cbx_Name_3_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbx_Name_3.SelectedIndexChanged
        Try
            Dim MyComboBox As ComboBox = sender
            cbx_Name_4.Items.Clear()
            '--->leere Combo auffüllen
            For i = 0 To MyComboBox.Items.Count - 1
                If Not MyComboBox.SelectedIndex = i Or MyComboBox.Items(i) = "" Then
                    cbx_Name_4.Items.Add(MyComboBox.Items(i))
                End If
            Next
            '--->Wenn die Liste gerade geladen wird die Werte anders einstellen
            If ListeWirdGeladen Then
                ' Restores the stored fourth name during loading; any other change resets
                ' cbx_Name_4 to its first entry.
                cbx_Name_4.SelectedIndex = APPSetting.Name_4
            Else
                cbx_Name_4.SelectedIndex = 0
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub


    Private Sub But_PfadSaetzen_Click(sender As Object, e As EventArgs) Handles but_PfadSaetzen.Click
        Try
            '--->Pfad auswählen
            Dim o As New Engine.OpenFolderDialog
            o.InitialDirectory = APPSetting.ProgrammkopiePfad
            If o.ShowDialog() = DialogResult.OK Then
                TbRoutineKopiePath.Text = o.SelectedPath
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub Chk_ProgrammHauptAuswaehlen_CheckedChanged(sender As Object, e As EventArgs) Handles chk_ProgrammHauptAuswaehlen.CheckedChanged

        Try
            Dim MyControl As CheckBox = sender
            ' The folder button needs both this box and chk_ProgrammkopieAnlegen checked, while
            ' the text box depends on this box alone.
            but_PfadSaetzen.Enabled = MyControl.Checked AndAlso chk_ProgrammkopieAnlegen.Checked
            TbRoutineKopiePath.Enabled = MyControl.Checked
            ' Unchecking clears the path text. Checking again reloads the saved
            ' APPSetting.ProgrammkopiePfad, so a folder picked but not yet stored is dropped.
            TbRoutineKopiePath.Text = If(MyControl.Checked = True, APPSetting.ProgrammkopiePfad, Nothing)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub


    Private Sub Chk_BestaetigungBeiPPStartMitBCOhneBestaetigung_CheckedChanged(sender As Object, e As EventArgs) Handles chk_BestaetigungBeiPPStartMitBCOhneBestaetigungMehrfachlauf.CheckedChanged
        Try
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Reapplies the confirmation boxes' colors whenever the image option toggles.
    ''' AktiviereEinstellungen also sets this checkbox, which raises this handler when the value
    ''' actually changes.
    ''' </summary>
    Private Sub Chk_BildBeiBCAnzeigen_CheckedChanged(sender As Object, e As EventArgs) Handles chk_BildBeiBCAnzeigen.CheckedChanged
        ChkColorWhenPictureShouldShowing()
    End Sub

    ''' <summary>
    ''' Marks through text color, not Enabled, whether the two confirmation boxes apply: white when
    ''' an image is shown on barcode start, gray otherwise. Both boxes stay clickable either way.
    ''' </summary>
    Private Sub ChkColorWhenPictureShouldShowing()
        Select Case chk_BildBeiBCAnzeigen.Checked
            Case True
                chkBestaetigungBeiPPStartMitBCOhneBestaetigungEinfachlauf.ForeColor = Color.White
                chk_BestaetigungBeiPPStartMitBCOhneBestaetigungPalettenlauf.ForeColor = Color.White
            Case False
                chkBestaetigungBeiPPStartMitBCOhneBestaetigungEinfachlauf.ForeColor = Color.Gray
                chk_BestaetigungBeiPPStartMitBCOhneBestaetigungPalettenlauf.ForeColor = Color.Gray
        End Select
    End Sub

    Private Sub But_APPEinstellungenPfadSetzen_Click(sender As Object, e As EventArgs) Handles but_APPEinstellungenPfadSetzen.Click
        Try
            '--->Pfad auswählen
            Dim o As New Engine.OpenFolderDialog
            o.InitialDirectory = APPSetting.FolderAlleEinstellungen
            If o.ShowDialog() = DialogResult.OK Then
                Select Case True
                    ' Normalises the folder to end in exactly one backslash, e.g. a selection of
                    ' D:\Settings becomes D:\Settings\, whether or not the dialog returned a
                    ' trailing separator.
                    Case o.SelectedPath.EndsWith("\")
                        lbl_Einstellungenpfad.Text = o.SelectedPath
                    Case Else
                        lbl_Einstellungenpfad.Text = o.SelectedPath & "\"
                End Select
                ' Unlike the program copy folder, this choice is written to APPSetting
                ' immediately.
                APPSetting.FolderAlleEinstellungen = lbl_Einstellungenpfad.Text
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub Chk_APPEinstellungenPfadWaehlbar_CheckedChanged(sender As Object, e As EventArgs) Handles chk_APPEinstellungenPfadWaehlbar.CheckedChanged
        Try
            Dim MyControl As CheckBox = sender
            ' During loading the checkbox is only being set from the stored value and must not
            ' prompt. Only a change made by the user runs the confirmation and reload below.
            If ListeWirdGeladen = False Then

                Dim AskUserText
                ' Message 110 is asked when the box turns on, and message 111 when it turns off.
                Select Case True
                    Case MyControl.Checked = True
                        AskUserText = Lng.KommentareFuerMSGBOX(110)
                    Case MyControl.Checked = False
                        AskUserText = Lng.KommentareFuerMSGBOX(111)
                End Select

                ' The handler detaches itself so that flipping the box back on rejection, and the
                ' Checked assignment inside AktiviereEinstellungen, do not fire this prompt again
                ' recursively.
                RemoveHandler MyControl.CheckedChanged, AddressOf Chk_APPEinstellungenPfadWaehlbar_CheckedChanged
                Dim UserAntwort As Boolean = MsgChangeSettingsTarget(AskUserText)
                If UserAntwort = True Then
                    APPSetting.APPEinstellungenPfadWaehlbar = MyControl.Checked
                    ' On confirmation the new mode is stored first and local variables are reread.
                    ' Settings then come from the matching source: the INI readers when the path
                    ' is selectable, otherwise the local store under the "\Settings\" subkey.
                    ' AktiviereEinstellungen then pushes the freshly read values into every
                    ' control.
                    mdlRegAustausch.LokaleVariableLesen()

                    Select Case True
                        Case APPSetting.APPEinstellungenPfadWaehlbar = True
                            mdlRegAustausch.APP_Ini_Lesen_WennEinstellungenGlobalSpeichern()
                            mdlRegAustausch.PCDOIINILesen()
                        Case Else
                            mdlRegAustausch.SubKey = "\Settings\"
                            mdlRegAustausch.LesenEinstellungenLokal()
                    End Select
                    AktiviereEinstellungen()
                Else
                    ' Rejection restores the previous state; with the handler detached this does
                    ' not ask again.
                    MyControl.Checked = Not MyControl.Checked
                End If

                ' Briefly setting TopMost brings the form back to the front after the message box
                ' without keeping it above other windows.
                Me.TopMost = True
                System.Threading.Thread.Sleep(10)
                Me.TopMost = False


                AddHandler MyControl.CheckedChanged, AddressOf Chk_APPEinstellungenPfadWaehlbar_CheckedChanged

            End If

            ' Runs in both the loading path and the user path, so the path label and its button
            ' always follow the checkbox's final state.
            lbl_Einstellungenpfad.Enabled = MyControl.Checked
            but_APPEinstellungenPfadSetzen.Enabled = MyControl.Checked

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub ChkMessungMitLokalerProgrammKopie_CheckedChanged(sender As Object, e As EventArgs) Handles chkMessungMitLokalerProgrammKopie.CheckedChanged
        Try
            ' The temp folder label and its button are usable only while measuring from a local
            ' program copy.
            lblTempOrdnerFuerMessablauf.Enabled = chkMessungMitLokalerProgrammKopie.Checked
            butTempOrdnerFuerMessablauf.Enabled = chkMessungMitLokalerProgrammKopie.Checked

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Copies every stored setting into its control. Because it runs at load and again after the
    ''' storage location changes, it clears the name combos and the data bindings before refilling
    ''' them instead of appending.
    ''' </summary>
    Private Sub AktiviereEinstellungen()
        Try
            '--->Combos befüllen wenn Listen geladen sind
            cbx_Name_1.Items.Clear()
            cbx_Name_2.Items.Clear()
            cbx_Name_3.Items.Clear()
            cbx_Name_4.Items.Clear()
            '--->Warngrenze einstellen 
            tbxWarningLimit.Text = APPSetting.WarnGrenze
            '--->ShutdownCounter einstellen 
            tbxShutDownCounter.Text = APPSetting.ShutDownCounter
            tbxWaitTimeOnStartPCDMIS.Text = APPSetting.WaitTimeOnStartPCDMIS

            TbCancelTraceField.Text = APPSetting.CancelTraceName
            chkNachEinscannenImmerEinProgrammStartenEinfachlauf.Checked = APPSetting.NachEinscannenImmerEinProgrammStartenEinfachlauf
            '--->Anzeige Startprogramm wählen aktivieren
            lblStartProgrammNameEinfachlauf.Enabled = APPSetting.NachEinscannenImmerEinProgrammStartenEinfachlauf
            lblStartProgrammNameEinfachlauf.Text = APPSetting.StartProgrammNameEinfachlauf

            butProgrammSetzenEinfachlauf.Enabled = APPSetting.NachEinscannenImmerEinProgrammStartenEinfachlauf

            '--->Anzeige Startprogramm wählen aktivieren
            lblStartProgrammNamePalettenlauf.Text = APPSetting.StartProgrammNamePalettenlauf
            '--->Prüfen ob gespeicherter File vorhanden ist ansonsten den Haken entfernen und kein Text
            If System.IO.File.Exists(lblStartProgrammNamePalettenlauf.Text) Then
                ' The Palettenlauf start program is kept only when its file exists. Otherwise the
                ' option is switched off and both the label and APPSetting get the "..."
                ' placeholder, so the reset is stored as well. The Einfachlauf program gets no
                ' such check.
                chkNachEinscannenImmerEinProgrammStartenPalettenlauf.Checked = APPSetting.NachEinscannenImmerEinProgrammStartenPalettenlauf
            Else
                APPSetting.NachEinscannenImmerEinProgrammStartenPalettenlauf = False
                chkNachEinscannenImmerEinProgrammStartenPalettenlauf.Checked = False
                lblStartProgrammNamePalettenlauf.Text = "..."
                APPSetting.StartProgrammNamePalettenlauf = "..."
            End If
            '--->Anzeige Startprogramm wählen aktivieren
            lblStartProgrammNamePalettenlauf.Enabled = APPSetting.NachEinscannenImmerEinProgrammStartenPalettenlauf
            butProgrammSetzenPalettenlauf.Enabled = APPSetting.NachEinscannenImmerEinProgrammStartenPalettenlauf


            chkSaveCloseProgramOptionEverytime.Checked = APPSetting.SaveCloseProgramOptionEverytime
            chkStartBarcodeReadingByHand.Checked = APPSetting.StartBarcodeReadingByHand
            '--->Kurzbericht: anzeigen  Active Checkbox   
            cbx_KurzberichtAnzeigen.Enabled = License.EKLizenzGueltig
            cbx_KurzberichtAnzeigen.Checked = APPSetting.KurzberichtAnzeigen

            '--->AutoStart aktivieren
            Chk_PcdAutoStart.Checked = APPSetting.PCDMIS_AutoStart
            '--->Unsichtbar aktivieren
            chk_Unsichtbar.Checked = APPSetting.PCDMIS_Unsichtbar
            '--->Farbe DemarkiertAnzeigefeld einstellen
            anz_Markiert.BackColor = APPSetting.FarbeMessen
            anz_Demarkiert.BackColor = APPSetting.FarbeNichtMessen
            '--->chk_APPImmerVorne aktivieren
            chk_APPImmerVorne.Checked = APPSetting.APPImmerVorne
            chk_BarCodeImmerWaehlbar.Checked = APPSetting.BarCodeImmerWaehlbar
            '--->chk_APPMinimieren aktivieren
            chk_APPMinimieren.Checked = APPSetting.APP_Minimieren
            '--->chk_BildBeiBCAnzeigen aktivieren
            chk_BildBeiBCAnzeigen.Checked = APPSetting.BildBeiBCAnzeigen
            '--->Farbe IO Gemessen-Einzelllauf einstellen
            anz_AbgeschlossenEinzell.BackColor = APPSetting.FarbeGemessen_IOEinzell
            '--->Farbe NIO Gemessen-Einzelllauf einstellen
            anz_AbgeschlossenMasseOOTEinzell.BackColor = APPSetting.FarbeGemessen_NIOEinzell
            '--->Farbe Crit Gemessen-Einzelllauf einstellen
            anz_AbgeschlossenMasseCritEinzel.BackColor = APPSetting.FarbeGemessen_CritEinzel
            '--->Farbe Gemessen IO einstellen
            anz_Abgeschlossen.BackColor = APPSetting.FarbeGemessen_IO
            '--->Farbe Gemessen NIO einstellen
            anz_AbgeschlossenMasseOOT.BackColor = APPSetting.FarbeGemessen_NIO
            anz_AbgeschlossenMasseCrit.BackColor = APPSetting.FarbeGemessen_Crit
            '--->Farbe In Messung einstellen
            anz_MessungLaeuft.BackColor = APPSetting.FarbeInMessung

            '--->Timer einstellen
            txtVerzoegerungszeitBeiBCStart.Text = APPSetting.VerzoegerungsZeitBeimBCStart
            '--->chkBestaetigungBeiPPStartMitBCOhneBestaetigungEinfachlauf aktivieren
            chkBestaetigungBeiPPStartMitBCOhneBestaetigungEinfachlauf.Checked = APPSetting.BestaetigungBeiPPStartMitBCOhneBestaetigungEinfachlauf
            '--->chk_BestaetigungBeiPPStartMitBCOhneBestaetigungMehrfachlauf aktivieren
            chk_BestaetigungBeiPPStartMitBCOhneBestaetigungMehrfachlauf.Checked = APPSetting.BestaetigungBeiPPStartMitBCOhneBestaetigungMehrfachlauf
            '--->chk_BestaetigungBeiPPStartMitBCOhneBestaetigungPalettenlauf aktivieren
            chk_BestaetigungBeiPPStartMitBCOhneBestaetigungPalettenlauf.Checked = APPSetting.BestaetigungBeiPPStartMitBCOhneBestaetigungPalettenlauf
            '--->BestaetigungBeiPPStartManuellOhneBestaetigungEinfachlauf aktivieren
            chkBestaetigungBeiPPStartManuellOhneBestaetigungEinfachlauf.Checked = APPSetting.BestaetigungBeiPPStartManuellOhneBestaetigungEinfachlauf
            '--->BestaetigungBeiPPStartManuellOhneBestaetigungPalettenlauf aktivieren
            chk_BestaetigungBeiPPStartManuellOhneBestaetigungPalettenlauf.Checked = APPSetting.BestaetigungBeiPPStartManuellOhneBestaetigungPalettenlauf
            '--->NachLadenVomProgrammZuVorrichtungWechseln aktivieren
            chkNachLadenVomProgrammZuVorrichtungWechseln.Checked = APPSetting.NachLadenVomProgrammZuVorrichtungWechseln
            chkZuletztVerwendeteVariablenwertFuerJedesProgrammVorschlagen.Checked = APPSetting.ZuletztVerwendeteVariablenwertFuerJedesProgrammVorschlagen
            rbtNurEinmal.Checked = APPSetting.LetzteVariablenAutomatischUebernehmen
            '--->  ShowImageAfterLoadRoutine aktivieren
            ChShowImageAfterLoadRoutine.Checked = APPSetting.ShowImageAfterLoadRoutine
            '--->Cbx einstellen
            lbl_Listenpfad.Text = Listenpfad
            LblListPath.Text = Lng.Einstellungen(16)  ' "Liste laden von" 
            '--->chk_AufBarCodeFokusSetzen aktivieren
            chk_AufBarCodeFokusSetzen.Checked = APPSetting.AufBarCodeFokusSetzen
            chk_PPLogdateiSchreiben.Checked = APPSetting.LogDateiSchreiben

            tbx_AnzeigeDauerBeiBarcodestart.Text = APPSetting.AnzeigeDauerBarcodeStart

            chk_ProgrammkopieAnlegen.Checked = APPSetting.ProgrammkopieAnlegen
            chkProgrammMitDoppelklickStarten.Checked = APPSetting.ProgrammMitDoppelklickStarten


            ' BarcodeNichtSplitten is stored negated, so the split-pattern box and its button show
            ' the opposite of the stored flag.
            ChkUseSplittPattern.Checked = Not APPSetting.BarcodeNichtSplitten
            butTrennmusterDefinieren.Enabled = Not APPSetting.BarcodeNichtSplitten

            chkMessungMitLokalerProgrammKopie.Checked = APPSetting.MessungMitLokalerProgrammKopie
            lblTempOrdnerFuerMessablauf.Text = APPSetting.ProgrammDefaultPath
            lblTempOrdnerFuerMessablauf.Enabled = APPSetting.MessungMitLokalerProgrammKopie
            butTempOrdnerFuerMessablauf.Enabled = APPSetting.MessungMitLokalerProgrammKopie

            txtVerzoegerungszeitBeiBCStart.Text = APPSetting.VerzoegerungsZeitBeimBCStart

            chkEinzelllauf.Checked = APPSetting.UebergebenImEinzelllauf
            chkMehrfachlauf.Checked = APPSetting.UebergebenImMehrfachlauf
            rbtImmer.Enabled = APPSetting.UebergebenImMehrfachlauf
            rbtNurEinmal.Enabled = APPSetting.UebergebenImMehrfachlauf
            chkPalettenlauf.Checked = APPSetting.UebergebenImPalettenlauf

            ChkLoadDefaultValPallet.Checked = APPSetting.LoadDefaultValuesPallet

            chkNachProgrammStartRemotePanelAktivierenEinfachlauf.Checked = APPSetting.NachProgrammStartRemotePanelAktivierenEinfachlauf
            chkNachProgrammStartRemotePanelAktivierenMehrfachlauf.Checked = APPSetting.NachProgrammStartRemotePanelAktivierenMehrfachlauf
            chkNachProgrammStartRemotePanelAktivierenPalettenlauf.Checked = APPSetting.NachProgrammStartRemotePanelAktivierenPalettenlauf

            chkReadBarcodeFromFile.Checked = APPSetting.ReadBarcodeFromFile

            chkActivateLastStatus.Checked = APPSetting.BarCodeStatus.ActivateLastStatus
            ' Restoring the last barcode status is offered only when barcodes are read from a file
            ' and reading is not started by hand.
            chkActivateLastStatus.Enabled = chkReadBarcodeFromFile.Checked AndAlso (Not chkStartBarcodeReadingByHand.Checked)

            chkStartBarcodeReadingByHand.Enabled = chkReadBarcodeFromFile.Checked

            lblAplicationFullName.Text = APPSetting.RunExternalApplication.AplicationFullName
            chkAplicationRun.Checked = APPSetting.RunExternalApplication.Run

            butApplikationPfadSetzen.Enabled = APPSetting.RunExternalApplication.Run

            lblAplicationFullName.Enabled = APPSetting.RunExternalApplication.Run

            chk_APPEinstellungenPfadWaehlbar.Checked = APPSetting.APPEinstellungenPfadWaehlbar
            lbl_Einstellungenpfad.Enabled = APPSetting.APPEinstellungenPfadWaehlbar
            but_APPEinstellungenPfadSetzen.Enabled = APPSetting.APPEinstellungenPfadWaehlbar

            lbl_Einstellungenpfad.Text = APPSetting.FolderAlleEinstellungen


            '--->Programmkopiefunktion
            PanName.Enabled = APPSetting.ProgrammkopieAnlegen

            chk_ProgrammHauptAuswaehlen.Checked = APPSetting.ProgrammkopiePfadGesetzt
            ' The leading True And leaves the result equal to ProgrammkopiePfadGesetzt And
            ' ProgrammkopieAnlegen. This is the same pair of conditions the
            ' chk_ProgrammHauptAuswaehlen handler uses for this button.
            but_PfadSaetzen.Enabled = True And (APPSetting.ProgrammkopiePfadGesetzt And APPSetting.ProgrammkopieAnlegen)

            ChkProgrammAuswahlSperren.Checked = APPSetting.ProgrammAuswahlSperren

            TbRoutineKopiePath.Hint = Lng.Einstellungen(23) 'Programmkopiepfad wählen
            ' The text is left empty when no copy path has been set, matching the unchecked state
            ' of chk_ProgrammHauptAuswaehlen.
            TbRoutineKopiePath.Text = If(APPSetting.ProgrammkopiePfadGesetzt, APPSetting.ProgrammkopiePfad, Nothing)

            '--->combos befüllen
            cbx_Name_1.Items.Add(Lng.Einstellungen(24))
            cbx_Name_1.Items.Add(Lng.Einstellungen(25))
            cbx_Name_1.Items.Add(Lng.Einstellungen(26))
            cbx_Name_1.Items.Add(Lng.Einstellungen(27))

            ' The cascade filters never drop the blank entry, so every combo in the chain keeps an
            ' empty choice.
            cbx_Name_1.Items.Add("")

            ' Order matters here. Setting cbx_Name_2 fills cbx_Name_3 and cbx_Name_4 through its
            ' handler, and setting cbx_Name_3 refills cbx_Name_4, so each list is rebuilt before
            ' its own index is assigned. A stored index beyond the current item count throws and
            ' ends the method in the Catch, leaving the controls below unset.
            cbx_Name_1.SelectedIndex = APPSetting.Name_1
            cbx_Name_2.SelectedIndex = APPSetting.Name_2
            cbx_Name_3.SelectedIndex = APPSetting.Name_3
            cbx_Name_4.SelectedIndex = APPSetting.Name_4
            chk_ParameterEingabemoeglichkeitBeiPalettenlaufSperren.Checked = APPSetting.ParameterEingabemoeglichkeitBeiPalettenlaufSperren

            Chk_ShowClampingNumber.Checked = APPSetting.ShowClampingNumber
            Chk_OriginAfterAbortMulti.Checked = APPSetting.OriginAfterAbortMulti
            Chk_OriginAfterAbortPallet.Checked = APPSetting.OriginAfterAbortPallet

            ChkRestartMulti.Checked = APPSetting.AbortOptionsMulti.Restart
            ChkNextMrMulti.Checked = APPSetting.AbortOptionsMulti.NextMR
            ChkAbortMulti.Checked = APPSetting.AbortOptionsMulti.Abort

            ChkRestartPallet.Checked = APPSetting.AbortOptionsPallet.Restart
            ChkNextMrPallet.Checked = APPSetting.AbortOptionsPallet.NextMR
            ChkAbortPallet.Checked = APPSetting.AbortOptionsPallet.Abort

            rbtListeMehrfachlauf.Checked = APPSetting.StartMitListeMehrfachlauf
            ' Each radio pair gets complementary values, so exactly one button of each pair is
            ' checked.
            rbtEinstellungenMehrfachlauf.Checked = Not APPSetting.StartMitListeMehrfachlauf
            rbtListePalettenlauf.Checked = APPSetting.StartMitListePalettenlauf
            rbtEinstellungenPalettenlauf.Checked = Not APPSetting.StartMitListePalettenlauf

            chkReadBarcodeFromFile.Checked = APPSetting.ReadBarcodeFromFile
            lblBarcodeStartFile.Text = APPSetting.BarcodeFileForReading

            ChkMsgMoveWristMulti.Checked = APPSetting.IgnorePcdMsg.MoveWristMulti
            ChkMsgMoveWristPallet.Checked = APPSetting.IgnorePcdMsg.MoveWristPallet

            ChbEnableMultiPallet.Checked = APPSetting.MultiplePallet.Enabled

            Dim ret As Boolean = SetAllAddOnsSettings()


            ' Every grid inside GrpUseAddOns gets the shared DgvFormat styling once the add-on
            ' settings are loaded.
            For Each myDgv In GrpUseAddOns.Controls.OfType(Of DataGridView)
                DgvFormat(myDgv)
            Next

            With ChkUseDefinedStartOffset
                ' Existing bindings are removed first, because adding a second Checked binding to
                ' the same control raises an error on the repeated call. OnPropertyChanged writes
                ' each click straight into MultiPallet.
                .DataBindings.Clear()
                .DataBindings.Add("Checked", MultiPallet, "UseDefinedOffset", True, DataSourceUpdateMode.OnPropertyChanged)
            End With

            With ChkPresetDefinedStartOffset
                .DataBindings.Clear()
                .DataBindings.Add("Checked", MultiPallet, "PresetDefinedOffset", True, DataSourceUpdateMode.OnPropertyChanged)
            End With

            FillDgvStartOffset(myStartOffset)

            With Me.ChkUseDefinedStartOffset
                ' Derives the grid's enabled state and the preset box's white or gray color from
                ' the now-bound checkbox. This follows the same color convention
                ' ChkColorWhenPictureShouldShowing uses.
                DgvStartOffsets.Enabled = .Checked
                ChkPresetDefinedStartOffset.ForeColor = If(.Checked, Color.White, Color.Gray)
            End With

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Binds the start offsets to DgvStartOffsets through a fresh BindingSource and restyles the
    ''' grid. Removing the DataError handler before adding it keeps repeated calls to a single
    ''' subscription.
    ''' </summary>
    Private Sub FillDgvStartOffset(source As BindingList(Of PalletRun.Cls_StartOffset))
        Try
            With DgvStartOffsets
                RemoveHandler .DataError, AddressOf Dgv_DataError
                DgvFormat(DgvStartOffsets)
                AddHandler .DataError, AddressOf Dgv_DataError
                ' The old source is detached before restyling. After the new BindingSource is set,
                ' the first column is made to fill the width, which needs the bound type to yield
                ' at least one column; otherwise the Catch logs the error.
                .DataSource = Nothing
                .Font = New Font("Open Sans", 9.75!, FontStyle.Regular)
                .ColumnHeadersDefaultCellStyle.Font = New Font("Open Sans", 10.25!, FontStyle.Bold)
                .DefaultCellStyle.Font = New Font("Open Sans", 9.75!, FontStyle.Regular)
                .RowsDefaultCellStyle.Font = New Font("Open Sans", 9.75!, FontStyle.Regular)
                .RowTemplate.DefaultCellStyle.Font = New Font("Open Sans", 9.75!, FontStyle.Regular)

                .DataSource = New BindingSource(source, Nothing)
                .Columns.Item(0).MinimumWidth = 150
                .Columns.Item(0).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill

                ' The grid is editable only when MultiPallet.UseDefinedOffset is set, the same
                ' property ChkUseDefinedStartOffset is bound to.
                .Enabled = MultiPallet.UseDefinedOffset
            End With
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the placeholder row for new entries from being selected. If it appears among the
    ''' selected rows, the whole selection is cleared and the loop stops.
    ''' </summary>
    Private Sub DgvStartOffsets_SelectionChanged(sender As Object, e As EventArgs) Handles DgvStartOffsets.SelectionChanged
        For Each Row As DataGridViewRow In DgvStartOffsets.SelectedRows
            If Row.IsNewRow Then
                DgvStartOffsets.ClearSelection()
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' Joins the first cell of each row with "|" and no trailing separator; for example, rows A, B,
    ''' C give "A|B|C". With no rows the loop never runs and Nothing is returned. "Main" comes back
    ''' only when an exception is caught.
    ''' </summary>
    Private Function CreateStringWithAllAddOns(ByVal MyDataGridView As DataGridView)
        Try
            With MyDataGridView
                Dim AddOnString As String = Nothing
                For i = 0 To .Rows.Count - 1
                    Select Case i
                        Case Is = .Rows.Count - 1
                            AddOnString &= .Rows.Item(i).Cells(0).Value
                        Case Else
                            AddOnString &= .Rows.Item(i).Cells(0).Value & "|"
                    End Select
                Next
                Return AddOnString
            End With
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        Return "Main"
    End Function

    Private Sub But_TempOrdnerFuerMessablauf_Click(sender As Object, e As EventArgs) Handles butTempOrdnerFuerMessablauf.Click
        Dim tmpPath As String
        Try
            '--->Pfad auswählen
            Dim o As New Engine.OpenFolderDialog
            ' The dialog opens at ProgrammDefaultPath, and the result gets a trailing backslash as
            ' in the settings-folder button. Only the label is updated;
            ' APPSetting.ProgrammDefaultPath is not written here.
            o.InitialDirectory = APPSetting.ProgrammDefaultPath
            If o.ShowDialog() = DialogResult.OK Then
                Select Case True
                    Case o.SelectedPath.EndsWith("\")
                        tmpPath = o.SelectedPath
                    Case Else
                        tmpPath = o.SelectedPath & "\"
                End Select
                lblTempOrdnerFuerMessablauf.Text = tmpPath
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try

    End Sub

End Class
