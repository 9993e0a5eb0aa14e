Imports System.ComponentModel
Imports System.IO
Imports Newtonsoft.Json
Imports PCDMIS_OI.Mdl_BarCode
Imports PCDMIS_OI.Engine.CustomNotifications.Ini_Save
Imports PCDMIS_OI.Engine.CustomNotifications.SaveLoadSettings
Imports PCDMIS_OI.Engine.CustomNotifications.FileSelected


Partial Public Class FrmEinstellungen
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Turns a setting string into a non-negative Integer, falling back to DefaultValue when the
    ''' string is not numeric or is exactly "0". For example, "-12.6" gives Abs 12.6 and then 13,
    ''' and "7.5" gives 8 because CInt rounds halves to even. "0.0" passes IsNumeric and is not the
    ''' literal "0", so it returns 0. DefaultValue must itself convert to Integer, because every
    ''' fallback path ends in CInt(DefaultValue).
    ''' </summary>
    Private Function AktuellerWert(curValue As String, DefaultValue As String) As Integer
        Try
            If IsNumeric(curValue) Then
                If curValue = CStr(0) Then
                    Return CInt(DefaultValue)
                Else
                    Return CInt(Math.Abs(CDbl(curValue)))
                End If
            Else
                Return CInt(DefaultValue)
            End If
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
        Return CInt(DefaultValue)
    End Function

#Region "Java_Part"

    ''' <summary>
    ''' Opens the folder picker at the current Listenpfad and stores the choice with exactly one
    ''' trailing backslash. For example, "C:\Lists" becomes "C:\Lists\", while a drive root such as
    ''' "C:\" already ends with one and is kept as is.
    ''' </summary>
    Private Sub But_Listenpfad_Click(sender As Object, e As EventArgs) Handles but_Listenpfad.Click
        Try
            Dim dia As New OpenFolderDialog With {.InitialDirectory = Listenpfad}

            If dia.ShowDialog = DialogResult.OK Then
                If dia.SelectedPath.EndsWith("\") = True Then
                    TbListenpfad.Text = dia.SelectedPath
                Else
                    TbListenpfad.Text = dia.SelectedPath & "\"
                End If
            End If
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Whichever of the two boxes raised the event, that box is checked
    ''' and corrected.
    ''' </summary>
    Private Sub Tbx_AnzeigeDauerBeiBarcodestart_TextChanged(sender As Object, e As EventArgs) Handles tbx_AnzeigeDauerBeiBarcodestart.TextChanged, txtVerzoegerungszeitBeiBCStart.TextChanged
        Try
            With CType(sender, Control)
                ' Non-numeric input such as "abc" or a lone "-" is replaced by "0". Setting Text
                ' raises TextChanged again, and that second pass finds a valid number and stops.
                If Not IsNumeric(.Text) Then .Text = 0
                ' A leading minus is removed, so "-5" becomes "5". The re-raised event then sees a
                ' positive number and leaves it alone.
                If Strings.Left(.Text, 1) = "-" Then
                    .Text = Strings.Right(.Text, .Text.Length - 1)
                End If
            End With

        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a colour dialog preselected with the given colour. SolidColorOnly restricts the
    ''' choice to solid colours. The caller disposes nothing and reads only Color after OK.
    ''' </summary>
    Private Function Color_Dialog(definedColor As System.Drawing.Color) As ColorDialog
        Return New ColorDialog With {.Color = definedColor, .AnyColor = False, .SolidColorOnly = True}
    End Function

    ''' <summary>
    ''' The dialog always opens at the stored APPSetting colour, not at the swatch's current
    ''' BackColor. Reopening it after an unsaved pick therefore starts from the saved value. Cancel
    ''' leaves the swatch unchanged.
    ''' </summary>
    Private Sub Anz_Markiert_Click(sender As Object, e As EventArgs) Handles anz_Markiert.Click
        Try
            Dim Color As ColorDialog = Color_Dialog(APPSetting.FarbeMessen)
            If Color.ShowDialog = DialogResult.OK Then
                anz_Markiert.BackColor = Color.Color
            End If
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern as above, seeded from FarbeNichtMessen.
    ''' </summary>
    Private Sub Anz_Demarkiert_Click(sender As Object, e As EventArgs) Handles anz_Demarkiert.Click
        Try
            Dim Color As ColorDialog = Color_Dialog(APPSetting.FarbeNichtMessen)
            If Color.ShowDialog = DialogResult.OK Then
                anz_Demarkiert.BackColor = Color.Color
            End If
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern, seeded from FarbeGemessen_IO.
    ''' </summary>
    Private Sub Anz_Abgeschlossen_Click(sender As Object, e As EventArgs) Handles anz_Abgeschlossen.Click
        Try
            Dim Color As ColorDialog = Color_Dialog(APPSetting.FarbeGemessen_IO)
            If Color.ShowDialog = DialogResult.OK Then
                anz_Abgeschlossen.BackColor = Color.Color
            End If
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern, seeded from FarbeGemessen_Crit.
    ''' </summary>
    Private Sub Anz_AbgeschlossenMasseCrit_Click(sender As Object, e As EventArgs) Handles anz_AbgeschlossenMasseCrit.Click
        Try
            Dim Color As ColorDialog = Color_Dialog(APPSetting.FarbeGemessen_Crit)
            If Color.ShowDialog = DialogResult.OK Then
                anz_AbgeschlossenMasseCrit.BackColor = Color.Color
            End If
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern, seeded from FarbeGemessen_NIO.
    ''' </summary>
    Private Sub Anz_AbgeschlossenMasseOOT_Click(sender As Object, e As EventArgs) Handles anz_AbgeschlossenMasseOOT.Click
        Try
            Dim Color As ColorDialog = Color_Dialog(APPSetting.FarbeGemessen_NIO)
            If Color.ShowDialog = DialogResult.OK Then
                anz_AbgeschlossenMasseOOT.BackColor = Color.Color
            End If
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern, seeded from FarbeInMessung.
    ''' </summary>
    Private Sub Anz_MessungLaeuft_Click(sender As Object, e As EventArgs) Handles anz_MessungLaeuft.Click
        Try
            Dim Color As ColorDialog = Color_Dialog(APPSetting.FarbeInMessung)
            If Color.ShowDialog = DialogResult.OK Then
                anz_MessungLaeuft.BackColor = Color.Color
            End If
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' The name panel follows this checkbox. The path button is enabled only when both this box and
    ''' chk_ProgrammHauptAuswaehlen are checked, so unchecking here always disables it.
    ''' </summary>
    Private Sub Chk_ProgrammkopieAnlegen_CheckedChanged(sender As Object, e As EventArgs) Handles chk_ProgrammkopieAnlegen.CheckedChanged
        Try
            With CType(sender, CheckBox)
                PanName.Enabled = .Checked
                If .Checked = True Then
                    but_PfadSaetzen.Enabled = chk_ProgrammHauptAuswaehlen.Checked
                Else
                    but_PfadSaetzen.Enabled = False
                End If
            End With
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds boxes 2 to 4 from box 1's items, leaving out box 1's selected entry but keeping
    ''' empty entries. For example, with items {"", A, B, C} and A selected, boxes 2 to 4 get {"",
    ''' B, C}.
    ''' </summary>
    Private Sub Cbx_Name_1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbx_Name_1.SelectedIndexChanged
        Try
            Dim cbx As ComboBox = CType(sender, ComboBox)

            cbx_Name_2.Items.Clear()
            cbx_Name_3.Items.Clear()
            cbx_Name_4.Items.Clear()

            For i As Integer = 0 To cbx.Items.Count - 1
                If cbx.SelectedIndex <> i Or cbx_Name_1.Items(i) = "" Then
                    cbx_Name_2.Items.Add(cbx.Items(i))
                    cbx_Name_3.Items.Add(cbx.Items(i))
                    cbx_Name_4.Items.Add(cbx.Items(i))
                End If
            Next

            ' Assigning SelectedIndex fires cbx_Name_2's handler, which rebuilds boxes 3 and 4 in
            ' turn, so one change here cascades down the whole chain. During list loading the
            ' stored index is restored, and it refers to the shortened list. An index beyond that
            ' list throws, the exception is logged, and the cascade stops there.
            If ListeWirdGeladen = True Then
                cbx_Name_2.SelectedIndex = APPSetting.Name_2
            Else
                cbx_Name_2.SelectedIndex = 0
            End If

        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Second link of the cascade: boxes 3 and 4 are rebuilt from box 2's items without its
    ''' selection. Box 3's handler then refills box 4.
    ''' </summary>
    Private Sub Cbx_Name_2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbx_Name_2.SelectedIndexChanged
        Try
            Dim cbx As ComboBox = CType(sender, ComboBox)

            cbx_Name_3.Items.Clear()
            cbx_Name_4.Items.Clear()

            For i As Integer = 0 To cbx.Items.Count - 1
                If cbx.SelectedIndex <> i Or cbx.Items(i) = "" Then
                    cbx_Name_3.Items.Add(cbx.Items(i))
                    cbx_Name_4.Items.Add(cbx.Items(i))
                End If
            Next

            If ListeWirdGeladen = True Then
                cbx_Name_3.SelectedIndex = APPSetting.Name_3
            Else
                cbx_Name_3.SelectedIndex = 0
            End If

        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Last link of the cascade: only box 4 is rebuilt, and setting its index triggers nothing
    ''' further in this form.
    ''' </summary>
    Private Sub Cbx_Name_3_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbx_Name_3.SelectedIndexChanged
        Try
            Dim cbx As ComboBox = CType(sender, ComboBox)

            cbx_Name_4.Items.Clear()

            For i As Integer = 0 To cbx.Items.Count - 1
                If cbx.SelectedIndex <> i Or cbx.Items(i) = "" Then
                    cbx_Name_4.Items.Add(cbx.Items(i))
                End If
            Next

            If ListeWirdGeladen = True Then
                cbx_Name_4.SelectedIndex = APPSetting.Name_4
            Else
                cbx_Name_4.SelectedIndex = 0
            End If
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' The picker starts at the stored ProgrammkopiePfad. The result goes only to the text box,
    ''' without the trailing backslash that But_Listenpfad_Click adds.
    ''' </summary>
    Private Sub But_PfadSaetzen_Click(sender As Object, e As EventArgs) Handles but_PfadSaetzen.Click
        Try
            Dim dia As New Engine.OpenFolderDialog With {.InitialDirectory = APPSetting.ProgrammkopiePfad}

            If dia.ShowDialog = DialogResult.OK Then
                TbRoutineKopiePath.Text = dia.SelectedPath
            End If
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Unchecking clears the path text, and rechecking reloads the stored APPSetting path rather
    ''' than anything typed before.
    ''' </summary>
    Private Sub Chk_ProgrammHauptAuswaehlen_CheckedChanged(sender As Object, e As EventArgs) Handles chk_ProgrammHauptAuswaehlen.CheckedChanged
        Try
            With CType(sender, CheckBox)
                but_PfadSaetzen.Enabled = .Checked AndAlso chk_ProgrammkopieAnlegen.Checked
                TbRoutineKopiePath.Enabled = .Checked
                TbRoutineKopiePath.Text = If(.Checked, APPSetting.ProgrammkopiePfad, Nothing)
            End With
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub Chk_BestaetigungBeiPPStartMitBCOhneBestaetigung_CheckedChanged(sender As Object, e As EventArgs) Handles chk_BestaetigungBeiPPStartMitBCOhneBestaetigungMehrfachlauf.CheckedChanged

    End Sub

    Private Sub Chk_BildBeiBCAnzeigen_CheckedChanged(sender As Object, e As EventArgs) Handles chk_BildBeiBCAnzeigen.CheckedChanged
        ChkColorWhenPictureShouldShowing()
    End Sub

    ''' <summary>
    ''' Only the text colour changes: white when pictures are shown on barcode start, grey
    ''' otherwise. Both confirmation checkboxes stay enabled and clickable either way.
    ''' </summary>
    Private Sub ChkColorWhenPictureShouldShowing()
        Select Case chk_BildBeiBCAnzeigen.Checked
            Case True
                chkBestaetigungBeiPPStartMitBCOhneBestaetigungEinfachlauf.ForeColor = Drawing.Color.White
                chk_BestaetigungBeiPPStartMitBCOhneBestaetigungPalettenlauf.ForeColor = Drawing.Color.White
            Case Else
                chkBestaetigungBeiPPStartMitBCOhneBestaetigungEinfachlauf.ForeColor = Drawing.Color.Gray
                chk_BestaetigungBeiPPStartMitBCOhneBestaetigungPalettenlauf.ForeColor = Drawing.Color.Gray
        End Select
    End Sub

    ''' <summary>
    ''' Reacts only to the left button. It passes False as rbCheckedChanged, so if the operator
    ''' declines the change, the radio buttons stay as they are and only the path text is restored.
    ''' </summary>
    Private Sub But_APPEinstellungenPfadSetzen_MouseDown(sender As Object, e As MouseEventArgs) Handles but_APPEinstellungenPfadSetzen.MouseDown
        Try
            If e.Button = MouseButtons.Left Then
                Dim dia As New Engine.OpenFolderDialog With {.InitialDirectory = APPSetting.FolderAlleEinstellungen}
                If dia.ShowDialog = DialogResult.OK Then
                    ChangeSettingsLocation(RbFile, dia.SelectedPath, False)
                End If
            End If
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the ini file as &lt;FolderAlleEinstellungen&gt;\&lt;ProductName&gt;.ini; for example,
    ''' "D:\Cfg\" and "Tool" give "D:\Cfg\Tool.ini". SetSettings and EinstellungenSchreiben(False)
    ''' run only after SaveIniFile returns True.
    ''' </summary>
    Private Sub BtSaveIni_MouseDown(sender As Object, e As MouseEventArgs) Handles BtSaveIni.MouseDown
        Try
            If e.Button <> MouseButtons.Left Then Exit Sub
            If Not SaveIniFile(Path.Combine(APPSetting.FolderAlleEinstellungen, String.Format("{0}.ini", Application.ProductName))) Then Exit Sub
            SetSettings()
            EinstellungenSchreiben(False)
            ' Switching TopMost on for 10 ms and off again raises the form above other windows
            ' without leaving it pinned there. The Wait blocks the UI thread for that time.
            TopMost = True
            Task.Delay(10).Wait()
            TopMost = False
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Moves the ini file back to the default folder kept in the text box's Hint, with the same
    ''' prompt and rollback as a folder chosen by hand.
    ''' </summary>
    Private Sub BtDefaultSettingsPath_MouseDown(sender As Object, e As MouseEventArgs) Handles BtDefaultSettingsPath.MouseDown
        If e.Button <> MouseButtons.Left Then Exit Sub
        ChangeSettingsLocation(RbFile, TbEinstellungenpfad.Hint, False)
    End Sub

    ''' <summary>
    ''' CheckedChanged Methode, die beim Wechsel des Ablageorts der Einstellungen den neuen Ablageort übernimmt.
    ''' </summary>
    Private Sub RbSettingsLocation_CheckedChanged(sender As Object, e As EventArgs) Handles RbRegistry.CheckedChanged, RbFile.CheckedChanged
        Dim rb = CType(sender, RadioButton)
        ' Switching options raises CheckedChanged on both buttons. Ignoring the one that became
        ' unchecked makes the switch run only once.
        If rb.Checked = False Then Return
        ' Keeps the current folder, so only the kind of storage changes, not the location.
        ChangeSettingsLocation(rb, APPSetting.FolderAlleEinstellungen, True)
    End Sub


    ''' <summary>
    ''' Ändert den Ablageort der Einstellungsdaten auf Festplatte.
    ''' </summary>
    Private Sub ChangeSettingsLocation(rb As RadioButton, iniFilePath As String, rbCheckedChanged As Boolean)
        Try
            Dim rbName = CType(Nothing, Object)
            ' CbValue is read from RbFile, not from rb, so it is the only thing that decides file
            ' versus registry storage.
            Dim CbValue = RbFile.Checked
            ' Normalizes the folder to end in a backslash, so "D:\Cfg" and "D:\Cfg\" lead to the
            ' same ini path.
            If Not iniFilePath.EndsWith("\") Then iniFilePath &= "\"
            If FormLoaded Then
                'Wurde neues Programm-Verzeichnis gewählt? dann Einstellungen neu laden...
                If CbValue Then
                    ' The confirmation names the full ini path for file storage. For registry
                    ' storage it shows a text taken from Lng.KommentareFuerMSGBOX.
                    rbName = Path.Combine(iniFilePath, String.Format("{0}.ini", Application.ProductName))
                Else
                    rbName = Lng.KommentareFuerMSGBOX(111)
                End If

                'Abfrage, ob die Einstellungen die Verzeichnisse in die Registry überschrieben
                ' dürfen. Wenn nein, werden die Verzeichnisse in der Registry auf den alten
                ' Wert zurückgesetzt.
                RemoveHandler RbFile.CheckedChanged, AddressOf RbSettingsLocation_CheckedChanged
                ' The handlers are detached so that resetting a radio button in the decline branch
                ' cannot re-enter this method. They are reattached below on every path that does
                ' not throw.
                RemoveHandler RbRegistry.CheckedChanged, AddressOf RbSettingsLocation_CheckedChanged

                If MsgChangeSettingsTarget(rbName) Then
                    SubKey = "\Settings\"
                    ' The new folder is put into APPSetting before the registry writes and the
                    ' reload, so both run with it already in place.
                    APPSetting.FolderAlleEinstellungen = iniFilePath
                    ' Interaction.SaveSetting stores the storage mode and folder in the registry
                    ' under MainKey and SubKey, then the settings are read again and applied to
                    ' the form.
                    SaveSetting(MainKey, SubKey, "APPEinstellungenPfadWaehlbar", CbValue)
                    SaveSetting(MainKey, SubKey, "FolderAlleEinstellungen", APPSetting.FolderAlleEinstellungen)
                    EinstellungenLesen()
                    AktiviereEinstellungen()

                Else
                    ' A decline caused by a radio click flips the buttons back and re-reads
                    ' CbValue, so the visibility below matches the restored mode.
                    If rbCheckedChanged Then
                        If rb Is RbRegistry Then
                            RbFile.Checked = True
                        ElseIf rb Is RbFile Then
                            RbRegistry.Checked = True
                        End If
                        CbValue = RbFile.Checked
                    End If
                    ' On decline, the path reverts to what the text box already showed, and that
                    ' value is written back to APPSetting at the end of the method.
                    iniFilePath = TbEinstellungenpfad.Text
                End If

                AddHandler RbFile.CheckedChanged, AddressOf RbSettingsLocation_CheckedChanged
                AddHandler RbRegistry.CheckedChanged, AddressOf RbSettingsLocation_CheckedChanged

                APPSetting.APPEinstellungenPfadWaehlbar = CbValue
                TopMost = True
                Task.Delay(10).Wait()
                TopMost = False
            End If

            ' These controls matter only for file storage, so they are hidden while registry
            ' storage is selected, whether or not the form has loaded.
            BtSaveIni.Visible = CbValue
            ChSettingsReadOnly.Visible = CbValue
            TbEinstellungenpfad.Visible = CbValue
            BtDefaultSettingsPath.Visible = Cbvalue
            but_APPEinstellungenPfadSetzen.Visible = CbValue

            TbEinstellungenpfad.Text = iniFilePath
            ' Runs on every call that does not throw, so APPSetting.FolderAlleEinstellungen always
            ' ends up matching the text box.
            APPSetting.FolderAlleEinstellungen = iniFilePath

        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Kopiert alle Daten aus dem user-Verzeichnis in das neu festgelegte Programm - Verzeichnis.
    ''' In dieser Methode werden bewusst NICHT die Einstellungen für die Unter-Programme (APps) und der CommandRunner kopiert!!!
    ''' </summary>
    Private Sub CopyAppFilesToNewLocation()
        ' Copies a fixed set of list and parameter files from the user settings folder into the
        ' current settings folder, overwriting existing copies. Source files that do not exist are
        ' skipped.
        Try
            '' Pfade normalisieren
            Dim sourceDir As String = APPSetting.FolderAlleUserEinstellungen
            Dim targetDir As String = APPSetting.FolderAlleEinstellungen

            '' Sicherstellen, dass beide Pfade mit einem Backslash enden
            If Not sourceDir.EndsWith("\") Then sourceDir &= "\"
            ' Because both paths are normalized first, "C:\Cfg" and "c:\cfg\" count as the same
            ' folder and nothing is copied.
            If Not targetDir.EndsWith("\") Then targetDir &= "\"

            '' Prüfen, ob beide Pfade identisch sind (ohne Berücksichtigung der Groß-/Kleinschreibung)
            If targetDir.Equals(sourceDir, StringComparison.OrdinalIgnoreCase) Then
                '' Keine Aktion ausführen – Quell- und Zielpfad sind identisch.
            Else
                '' Dateinamen, die übertragen werden sollen
                Dim fileNames As String() = {
                    "EinzellaufEinrichtung.ini",
                    "ListenListe.ini",
                    "PalettenprogrammeListe.ini",
                    "PalettenprogrammeListenListe.ini",
                    "ListePalettenprogrammeListenListe.ini",
                    "RunParameters.ini",
                    "LastUsedValues.dat"
                }

                For Each fileName As String In fileNames
                    Dim sourceFile As String = System.IO.Path.Combine(sourceDir, fileName)
                    Dim targetFile As String = System.IO.Path.Combine(targetDir, fileName)

                    '' Kopiere die Datei, falls sie existiert; vorhandene Zieldateien werden überschrieben (Option True).
                    If System.IO.File.Exists(sourceFile) Then
                        ' An exception on one file leaves the loop, so the remaining files are not
                        ' copied. An access error logs only its message, while any other error
                        ' logs its stack trace.
                        System.IO.File.Copy(sourceFile, targetFile, True)
                    End If
                Next
            End If

        Catch ex As UnauthorizedAccessException
            Mdl_ErrorLog.WriteError(ex.Message, True, False)
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub TbEinstellungenpfad_TextChanged(sender As Object, e As EventArgs) Handles TbEinstellungenpfad.TextChanged
        Dim tb As CustControl.CustomTextBox = CType(sender, CustControl.CustomTextBox)
        If Not String.IsNullOrEmpty(tb.Text) Then
            ' Ensure the path ends with a "\"
            Dim directoryPath As String = tb.Text
            If Not directoryPath.EndsWith("\") Then
                directoryPath &= "\"
            End If

            ' Extract the directory part of the path
            directoryPath = Path.GetDirectoryName(directoryPath)
        End If
    End Sub

    ''' <summary>
    ''' The temporary folder box and its button are usable only while measuring runs from a local
    ''' program copy.
    ''' </summary>
    Private Sub ChkMessungMitLokalerProgrammKopie_CheckedChanged(sender As Object, e As EventArgs) Handles chkMessungMitLokalerProgrammKopie.CheckedChanged
        Try
            TbTempOrdnerFuerMessablauf.Enabled = chkMessungMitLokalerProgrammKopie.Checked
            butTempOrdnerFuerMessablauf.Enabled = chkMessungMitLokalerProgrammKopie.Checked
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

#End Region

End Class
