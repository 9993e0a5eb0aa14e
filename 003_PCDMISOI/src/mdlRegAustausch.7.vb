' Persists the application's local settings and builds a masked version string.
' SchreibenEinstellungenLokal copies fields of the shared APPSetting object, along with the
' module-level PfadBildEinzelllauf, into per-user registry values through VB's SaveSetting, using
' MainKey as the application name and the caller's SubKey as the section. Once every value is
' written, it calls PCDOIINISchreiben. Both routines catch their own exceptions, report them
' through WriteError and never pass them on to the caller.
Partial Module mdlRegAustausch
    Function ProductVersionString() As String
        Try
            ' Split is called twice on the same text; a version with fewer than four parts makes
            ' index 3 throw IndexOutOfRangeException, which the Catch below handles.
            Return Split(Application.ProductVersion, ".")(0) & ".XXXX.X." & Split(Application.ProductVersion, ".")(3)
        Catch ex As Exception
            ' The stack trace is logged instead of the message, so the log shows where the failure
            ' happened.
            WriteError(ex.StackTrace, True, True)
        End Try
        ' Reached only after an exception, so callers get an empty string rather than a partial
        ' version.
        Return String.Empty
    End Function

#Region "Einstellungen lokal"
    ''' <summary>
    ''' SubKey has no declared type and is passed straight to SaveSetting as the section name.
    ''' Non-string values are converted to text implicitly, so Booleans are stored as their string
    ''' form and numbers in their current-culture text form.
    ''' </summary>
    Private Sub SchreibenEinstellungenLokal(SubKey)
        Try
            SaveSetting(MainKey, SubKey, "StartBarcodeReadingByHand", APPSetting.StartBarcodeReadingByHand)
            SaveSetting(MainKey, SubKey, "ReadBarcodeFromFile", APPSetting.ReadBarcodeFromFile)
            SaveSetting(MainKey, SubKey, "BarcodeFileForReading", APPSetting.BarcodeFileForReading)

            ' The registry key name matches the property name exactly, so a reader that looks it
            ' up by this string finds it.
            SaveSetting(MainKey, SubKey, "AnzahlDerZeilenDieBeimVarieblenInsProgrammSchreibenDurchsuchtWerdenObExistieren", APPSetting.AnzahlDerZeilenDieBeimVarieblenInsProgrammSchreibenDurchsuchtWerdenObExistieren)

            ' Colours are stored as the decimal text of their ARGB integer; opaque red
            ' (0xFFFF0000) is written as "-65536".
            SaveSetting(MainKey, SubKey, "FarbeInMessung", APPSetting.FarbeInMessung.ToArgb.ToString)
            ' The key name drops the "_IO" that appears in the property name; any reading code
            ' must use this exact key, "FarbeGemessenEinzell".
            SaveSetting(MainKey, SubKey, "FarbeGemessenEinzell", APPSetting.FarbeGemessen_IOEinzell.ToArgb.ToString)
            SaveSetting(MainKey, SubKey, "FarbeGemessen_NIOEinzell", APPSetting.FarbeGemessen_NIOEinzell.ToArgb.ToString)
            SaveSetting(MainKey, SubKey, "FarbeGemessen_CritEinzel", APPSetting.FarbeGemessen_CritEinzel.ToArgb.ToString)
            ' Same pattern: the key "FarbeGemessen" holds FarbeGemessen_IO, so renaming either
            ' side separates the stored value from the setting.
            SaveSetting(MainKey, SubKey, "FarbeGemessen", APPSetting.FarbeGemessen_IO.ToArgb.ToString)
            SaveSetting(MainKey, SubKey, "FarbeGemessen_NIO", APPSetting.FarbeGemessen_NIO.ToArgb.ToString)
            SaveSetting(MainKey, SubKey, "FarbeGemessen_Crit", APPSetting.FarbeGemessen_Crit.ToArgb.ToString)
            SaveSetting(MainKey, SubKey, "FarbeMessen", APPSetting.FarbeMessen.ToArgb.ToString)
            SaveSetting(MainKey, SubKey, "FarbeNichtMessen", APPSetting.FarbeNichtMessen.ToArgb.ToString)
            SaveSetting(MainKey, SubKey, "APPImmerVorne", APPSetting.APPImmerVorne)
            ' An English key name holds the property WarnGrenze.
            SaveSetting(MainKey, SubKey, "WarningLimit", APPSetting.WarnGrenze)
            SaveSetting(MainKey, SubKey, "APP_Minimieren", APPSetting.APP_Minimieren)
            ' This value comes from a module-level variable, not from APPSetting.
            SaveSetting(MainKey, SubKey, "PfadBildEinzelllauf", PfadBildEinzelllauf)
            SaveSetting(MainKey, SubKey, "AufBarCodeFokusSetzen", APPSetting.AufBarCodeFokusSetzen)

            SaveSetting(MainKey, SubKey, "ProgrammkopieAnlegen", APPSetting.ProgrammkopieAnlegen)

            SaveSetting(MainKey, SubKey, "StartMitListeMehrfachlauf", APPSetting.StartMitListeMehrfachlauf)

            SaveSetting(MainKey, SubKey, "StartMitListePalettenlauf", APPSetting.StartMitListePalettenlauf)

            SaveSetting(MainKey, SubKey, "NachProgrammStartRemotePanelAktivierenEinfachlauf", APPSetting.NachProgrammStartRemotePanelAktivierenEinfachlauf)

            SaveSetting(MainKey, SubKey, "NachProgrammStartRemotePanelAktivierenMehrfachlauf", APPSetting.NachProgrammStartRemotePanelAktivierenMehrfachlauf)

            SaveSetting(MainKey, SubKey, "NachProgrammStartRemotePanelAktivierenPalettenlauf", APPSetting.NachProgrammStartRemotePanelAktivierenPalettenlauf)


            SaveSetting(MainKey, SubKey, "LetzteVariablenAutomatischUebernehmen", APPSetting.LetzteVariablenAutomatischUebernehmen)

            SaveSetting(MainKey, SubKey, "Name_1", APPSetting.Name_1)
            SaveSetting(MainKey, SubKey, "Name_2", APPSetting.Name_2)
            SaveSetting(MainKey, SubKey, "Name_3", APPSetting.Name_3)
            SaveSetting(MainKey, SubKey, "Name_4", APPSetting.Name_4)

            SaveSetting(MainKey, SubKey, "ProgrammkopiePfadGesetzt", APPSetting.ProgrammkopiePfadGesetzt)
            SaveSetting(MainKey, SubKey, "ProgrammkopiePfad", APPSetting.ProgrammkopiePfad)

            SaveSetting(MainKey, SubKey, "VerzoegerungsZeitBeimBCStart", APPSetting.VerzoegerungsZeitBeimBCStart)

            SaveSetting(MainKey, SubKey, "ZuletztVerwendeteVariablenwertFuerJedesProgrammVorschlagen", APPSetting.ZuletztVerwendeteVariablenwertFuerJedesProgrammVorschlagen)

            ' These lines write "" back into APPSetting itself whenever a list name is Nothing,
            ' even if Freigabe is False, so the in-memory settings change as a side effect of
            ' saving.
            If IsNothing(APPSetting.GeladeneListe.Einzellauf) Then APPSetting.GeladeneListe.Einzellauf = ""
            If IsNothing(APPSetting.GeladeneListe.Mehrfachlauf.Liste) Then APPSetting.GeladeneListe.Mehrfachlauf.Liste = ""
            If IsNothing(APPSetting.GeladeneListe.Mehrfachlauf.Messauftrag) Then APPSetting.GeladeneListe.Mehrfachlauf.Messauftrag = ""
            If IsNothing(APPSetting.GeladeneListe.Palettenlauf) Then APPSetting.GeladeneListe.Palettenlauf = ""
            ' The names of the loaded lists are saved only when Freigabe is True; otherwise the
            ' registry keeps whatever was stored before.
            If Freigabe = True Then
                SaveSetting(MainKey, SubKey, "GeladeneListe.Einzellauf", APPSetting.GeladeneListe.Einzellauf)
                SaveSetting(MainKey, SubKey, "GeladeneListe.Mehrfachlauf.Liste", APPSetting.GeladeneListe.Mehrfachlauf.Liste)
                SaveSetting(MainKey, SubKey, "GeladeneListe.Mehrfachlauf.Messauftrag", APPSetting.GeladeneListe.Mehrfachlauf.Messauftrag)
                SaveSetting(MainKey, SubKey, "GeladeneListe.Palettenlauf", APPSetting.GeladeneListe.Palettenlauf)
            End If

            ' Only the Use flag of each add-on hook is written here; each hook's method list is
            ' stored under the same key with the suffix ".ListOfUsedMethod" further down.
            SaveSetting(MainKey, SubKey, "UseAddOns.UseAddOnStartOfOperatorInterface", APPSetting.UseAddOns.UseAddOnStartOfOperatorInterface.Use)
            SaveSetting(MainKey, SubKey, "UseAddOns.UseAddOnBeforeProgramStart", APPSetting.UseAddOns.UseAddOnBeforeProgramStart.Use)
            SaveSetting(MainKey, SubKey, "UseAddOns.UseAddOnBeforeProgramClose", APPSetting.UseAddOns.UseAddOnBeforeProgramClose.Use)
            SaveSetting(MainKey, SubKey, "UseAddOns.UseAddOnIfProgramClosed", APPSetting.UseAddOns.UseAddOnIfProgramClosed.Use)
            SaveSetting(MainKey, SubKey, "UseAddOns.UseAddOnAfterReceivedDataFromBarCodeReader", APPSetting.UseAddOns.UseAddOnAfterReceivedDataFromBarCodeReader.Use)
            SaveSetting(MainKey, SubKey, "UseAddOns.UseAddOnAfterReceivedDataFromBarCodeReaderForTextBox", APPSetting.UseAddOns.UseAddOnAfterReceivedDataFromBarCodeReaderForTextBox.Use)
            SaveSetting(MainKey, SubKey, "UseAddOns.UseAddOnAfterCreatingFileForSettingsByPalletRun", APPSetting.UseAddOns.UseAddOnAfterCreatingFileForSettingsByPalletRun.Use)
            SaveSetting(MainKey, SubKey, "UseAddOns.UseAddOnAfterPartProgramWasOpen", APPSetting.UseAddOns.UseAddOnAfterPartProgramWasOpen.Use)
            SaveSetting(MainKey, SubKey, "UseAddOns.UseAddOnAfterClosingOfPictureForm", APPSetting.UseAddOns.UseAddOnAfterClosingOfPictureForm.Use)

            ' Stores whether the last barcode status should be reactivated, together with that
            ' status value.
            SaveSetting(MainKey, SubKey, "BarCodeStatus.ActivateLastStatus", APPSetting.BarCodeStatus.ActivateLastStatus)
            SaveSetting(MainKey, SubKey, "BarCodeStatus.LastStatus", APPSetting.BarCodeStatus.LastStatus)

            SaveSetting(MainKey, SubKey, "UseAddOns.UseAddOnStartOfOperatorInterface.ListOfUsedMethod", APPSetting.UseAddOns.UseAddOnStartOfOperatorInterface.ListOfUsedMethod)
            SaveSetting(MainKey, SubKey, "UseAddOns.UseAddOnBeforeProgramStart.ListOfUsedMethod", APPSetting.UseAddOns.UseAddOnBeforeProgramStart.ListOfUsedMethod)
            SaveSetting(MainKey, SubKey, "UseAddOns.UseAddOnBeforeProgramClose.ListOfUsedMethod", APPSetting.UseAddOns.UseAddOnBeforeProgramClose.ListOfUsedMethod)
            SaveSetting(MainKey, SubKey, "UseAddOns.UseAddOnIfProgramClosed.ListOfUsedMethod", APPSetting.UseAddOns.UseAddOnIfProgramClosed.ListOfUsedMethod)
            SaveSetting(MainKey, SubKey, "UseAddOns.UseAddOnAfterReceivedDataFromBarCodeReader.ListOfUsedMethod", APPSetting.UseAddOns.UseAddOnAfterReceivedDataFromBarCodeReader.ListOfUsedMethod)
            SaveSetting(MainKey, SubKey, "UseAddOns.UseAddOnAfterReceivedDataFromBarCodeReaderForTextBox.ListOfUsedMethod", APPSetting.UseAddOns.UseAddOnAfterReceivedDataFromBarCodeReaderForTextBox.ListOfUsedMethod)
            SaveSetting(MainKey, SubKey, "UseAddOns.UseAddOnAfterCreatingFileForSettingsByPalletRun.ListOfUsedMethod", APPSetting.UseAddOns.UseAddOnAfterCreatingFileForSettingsByPalletRun.ListOfUsedMethod)
            SaveSetting(MainKey, SubKey, "UseAddOns.UseAddOnAfterPartProgramWasOpen.ListOfUsedMethod", APPSetting.UseAddOns.UseAddOnAfterPartProgramWasOpen.ListOfUsedMethod)
            SaveSetting(MainKey, SubKey, "UseAddOns.UseAddOnAfterClosingOfPictureForm.ListOfUsedMethod", APPSetting.UseAddOns.UseAddOnAfterClosingOfPictureForm.ListOfUsedMethod)

            ' UseOptions is stored as one value in whatever form SaveSetting converts it to.
            SaveSetting(MainKey, SubKey, "UseOptions", APPSetting.UseOptions)
            ' The MultiplePallet fields use short key names with no prefix, such as "Enabled", so
            ' any other setting in this section that uses the same name would overwrite them.
            SaveSetting(MainKey, SubKey, "InitialDir", APPSetting.MultiplePallet.InitDir)
            SaveSetting(MainKey, SubKey, "Enabled", APPSetting.MultiplePallet.Enabled)
            SaveSetting(MainKey, SubKey, "UseDefinedStartOffset", APPSetting.MultiplePallet.UseDefinedStartOffset)
            SaveSetting(MainKey, SubKey, "PresetDefinedStartOffset", APPSetting.MultiplePallet.PresetDefinedStartOffset)
            SaveSetting(MainKey, SubKey, "UseAtStart", APPSetting.MultiplePallet.UseAtStart)
            SaveSetting(MainKey, SubKey, "IgnoreDefinedStartOffsetCount", APPSetting.MultiplePallet.IgnoreDefinedStartOffsetCount)
            ' Runs only after every SaveSetting above has succeeded; an exception at any earlier
            ' line skips it.
            PCDOIINISchreiben()
        Catch ex As System.UnauthorizedAccessException
            ' Access-denied errors record only the message, because the stack trace adds little
            ' for a permissions problem.
            WriteError(ex.Message, True, True)
        Catch ex As Exception
            ' Any other failure is logged with its stack trace. The settings written before the
            ' failure stay in the registry, so the registry may end up only partly updated.
            WriteError(ex.StackTrace, True, True)
        End Try
    End Sub

#End Region

End Module
