' Loads the application's settings from one ini file into the shared APPSetting structure, the
' global PfadBildEinzelllauf and BarcodeSplitParameter. The file name is the product name plus
' ".ini", and it is always read from APPSetting.FolderAlleEinstellungen, so that folder must be
' set before the sub runs. Each IniRead call passes section, key, a fallback value and the file
' path, and Visual Basic converts the returned value to the target member's type where they
' differ. Assignments run top to bottom inside one Try, so an exception leaves the earlier members
' filled and the later ones at whatever values they held before.
Option Explicit On
Imports System.Drawing.Color

Partial Module mdlRegAustausch

    ''' <summary>
    ''' Built once, when the module is first used, from the product name the application reports; a
    ''' product named Messung gives "Messung.ini". Every IniRead below appends it to
    ''' FolderAlleEinstellungen by plain concatenation, so that folder path has to end in a path
    ''' separator.
    ''' </summary>
    Private ReadOnly NameInidatei As String = String.Concat(Application.ProductName.ToString, ".ini")

    ''' <summary>
    ''' Reads every setting with a fallback for each missing key, so a missing or partial ini file
    ''' still leaves each member read before any failure holding a value.
    ''' </summary>
    Public Sub APP_Ini_Lesen_WennEinstellungenGlobalSpeichern()
        Try
            ' Each call builds the ini path again, but nothing inside this block assigns
            ' FolderAlleEinstellungen, so every call targets the same file.
            With APPSetting

                ' The fallback 2 is used when the key is missing; every key up to the MultiPallet
                ' block further down comes from the "AppSettings" section.
                .ProgrammeFilternNach = IniRead("AppSettings", "ProgrammeFilternNach", 2, .FolderAlleEinstellungen & NameInidatei)

                ' No fallback is passed for this entry and the three GeladeneListe entries that
                ' follow, so the optional default that IniRead itself declares applies when a key
                ' is missing.
                .GeladeneListe.Einzellauf = IniRead("AppSettings", "GeladeneListe.Einzellauf", , .FolderAlleEinstellungen & NameInidatei)                 'True/False

                .GeladeneListe.Mehrfachlauf.Liste = IniRead("AppSettings", "GeladeneListe.Mehrfachlauf.Liste", , .FolderAlleEinstellungen & NameInidatei)                 'Pfad für 3 Einzelmessaufträge

                .GeladeneListe.Mehrfachlauf.Messauftrag = IniRead("AppSettings", "GeladeneListe.Mehrfachlauf.Messauftrag", , .FolderAlleEinstellungen & NameInidatei)                 'Pfad für 1 Messauftrag

                .GeladeneListe.Palettenlauf = IniRead("AppSettings", "GeladeneListe.Palettenlauf", , .FolderAlleEinstellungen & NameInidatei)                 'Pfad für Liste mit Paletten

                .SaveCloseProgramOptionEverytime = IniRead("AppSettings", "SaveCloseProgramOptionEverytime", True, .FolderAlleEinstellungen & NameInidatei)

                ' The fallback is built from the settings folder, so a missing key points at
                ' BarcodeStartFile.txt next to the ini file rather than at a fixed location.
                .BarcodeFileForReading = IniRead("AppSettings", "BarcodeFileForReading", .FolderAlleEinstellungen & "BarcodeStartFile.txt", .FolderAlleEinstellungen & NameInidatei)

                .StartBarcodeReadingByHand = IniRead("AppSettings", "StartBarcodeReadingByHand", True, .FolderAlleEinstellungen & NameInidatei)

                .ReadBarcodeFromFile = IniRead("AppSettings", "ReadBarcodeFromFile", False, .FolderAlleEinstellungen & NameInidatei)

                .MessungMitLokalerProgrammKopie = .MessungMitLokalerProgrammKopie

                .ShutDownCounter = IniRead("AppSettings", "ShutDownCounter", 0, .FolderAlleEinstellungen & NameInidatei)                 'Wieviel mal programm schließen bevor PCDMIS geschlossen wird

                .WaitTimeOnStartPCDMIS = IniRead("AppSettings", "WaitTimeOnStartPCDMIS", 5, .FolderAlleEinstellungen & NameInidatei)                 'Warten 5 Sekunden bevor PCDMIS gestartet wird (weil Variable)

                .CancelTraceName = IniRead("AppSettings", "CancelTraceName", "", .FolderAlleEinstellungen & NameInidatei)                 'Name für USB Abfrage (erzeugt keinen Fehler, leert Fehler) wird in checkNichtMessvorlageGeschlossen abgefragt

                ' The key in the file is "WarningLimit" while the member is WarnGrenze; renaming
                ' either side must keep the stored key, or existing files fall back to the empty
                ' string.
                .WarnGrenze = IniRead("AppSettings", "WarningLimit", "", .FolderAlleEinstellungen & NameInidatei)                 'Wann wird beim Speichervorgang gewarnt

                .AnzahlDerZeilenDieBeimVarieblenInsProgrammSchreibenDurchsuchtWerdenObExistieren = IniRead("AppSettings", "AnzahlDerZeilenDieBeimVarieblenInsProgrammSchreibenDurchsuchtWerdenObExistieren", 10, .FolderAlleEinstellungen & NameInidatei)

                .PCDMIS_AutoStart = IniRead("AppSettings", "PCDMIS_AutoStart", False, .FolderAlleEinstellungen & NameInidatei)

                .PCDMIS_Unsichtbar = IniRead("AppSettings", "PCDMIS_Unsichtbar", False, .FolderAlleEinstellungen & NameInidatei)

                .BarCodeImmerWaehlbar = IniRead("AppSettings", "BarCodeImmerWaehlbar", True, .FolderAlleEinstellungen & NameInidatei)

                .AnzeigeDauerBarcodeStart = IniRead("AppSettings", "AnzeigeDauerBarcodeStart", 1, .FolderAlleEinstellungen & NameInidatei)                 'Meldung wird 1 Sekunde angezeigt, danach wird ausgeblendet. Schließt nicht, ist trotzdem noch da

                .BildBeiBCAnzeigen = IniRead("AppSettings", "BildBeiBCAnzeigen", True, .FolderAlleEinstellungen & NameInidatei)

                .LogDateiSchreiben = IniRead("AppSettings", "LogDateiSchreiben", False, .FolderAlleEinstellungen & NameInidatei)

                .APPImmerVorne = IniRead("AppSettings", "APPImmerVorne", False, .FolderAlleEinstellungen & NameInidatei)

                .APP_Minimieren = IniRead("AppSettings", "APP_Minimieren", False, .FolderAlleEinstellungen & NameInidatei)

                .AufBarCodeFokusSetzen = IniRead("AppSettings", "AufBarCodeFokusSetzen", False, .FolderAlleEinstellungen & NameInidatei)

                ' Colours are stored as the signed 32-bit ARGB integer written as text; opaque
                ' colours have alpha 255 in the top byte, so their stored number is negative. The
                ' fallback is the built-in colour's ARGB, and FromArgb turns the number read back
                ' into a Color that carries no known-colour name.
                .FarbeInMessung = FromArgb(IniRead("AppSettings", "FarbeInMessung", Orange.ToArgb.ToString, .FolderAlleEinstellungen & NameInidatei))

                ' Stored under the key "FarbeGemessen", without the _IO suffix of the member; the
                ' single-run variant further down is likewise stored as "FarbeGemessenEinzell".
                .FarbeGemessen_IO = FromArgb(IniRead("AppSettings", "FarbeGemessen", GreenYellow.ToArgb.ToString, .FolderAlleEinstellungen & NameInidatei))

                .FarbeGemessen_NIO = FromArgb(IniRead("AppSettings", "FarbeGemessen_NIO", Red.ToArgb.ToString, .FolderAlleEinstellungen & NameInidatei))

                .FarbeGemessen_Crit = FromArgb(IniRead("AppSettings", "FarbeGemessen_Crit", Yellow.ToArgb.ToString, .FolderAlleEinstellungen & NameInidatei))

                .FarbeGemessen_IOEinzell = FromArgb(IniRead("AppSettings", "FarbeGemessenEinzell", GreenYellow.ToArgb.ToString, .FolderAlleEinstellungen & NameInidatei))

                .FarbeGemessen_NIOEinzell = FromArgb(IniRead("AppSettings", "FarbeGemessen_NIOEinzell", Red.ToArgb.ToString, .FolderAlleEinstellungen & NameInidatei))
                ' The Crit colours fall back to yellow and the NIO colours to red, for both the
                ' general and the single-run variants.
                .FarbeGemessen_CritEinzel = FromArgb(IniRead("AppSettings", "FarbeGemessen_CritEinzel", Yellow.ToArgb.ToString, .FolderAlleEinstellungen & NameInidatei))

                ' The FarbeMessen and FarbeInMessung values read here are the ones the
                ' SettingsMovedToPublic check just below may replace.
                .FarbeMessen = FromArgb(IniRead("AppSettings", "FarbeMessen", YellowGreen.ToArgb.ToString, .FolderAlleEinstellungen & NameInidatei))

                .FarbeNichtMessen = FromArgb(IniRead("AppSettings", "FarbeNichtMessen", Red.ToArgb.ToString, .FolderAlleEinstellungen & NameInidatei))

                ' When SettingsMovedToPublic is set, two colours that equal particular old values
                ' are swapped: a FarbeMessen of dark green becomes turquoise and a FarbeInMessung
                ' of yellow becomes orange. Any other stored colour is kept unchanged.
                If SettingsMovedToPublic Then
                    ' The reference colour also goes through FromArgb because Color equality
                    ' compares the known-colour identity and name as well as the ARGB; comparing
                    ' the unnamed colour read from the file against DarkGreen itself would not
                    ' match even with the same ARGB value.
                    If .FarbeMessen = FromArgb(DarkGreen.ToArgb.ToString) Then .FarbeMessen = FromArgb(Turquoise.ToArgb.ToString)
                    If .FarbeInMessung = FromArgb(Yellow.ToArgb.ToString) Then .FarbeInMessung = FromArgb(Orange.ToArgb.ToString)
                End If

                .ProgrammkopieAnlegen = IniRead("AppSettings", "ProgrammkopieAnlegen", False, .FolderAlleEinstellungen & NameInidatei)

                ' Both StartMitListe flags fall back to True.
                .StartMitListeMehrfachlauf = IniRead("AppSettings", "StartMitListeMehrfachlauf", True, .FolderAlleEinstellungen & NameInidatei)

                .StartMitListePalettenlauf = IniRead("AppSettings", "StartMitListePalettenlauf", True, .FolderAlleEinstellungen & NameInidatei)

                ' The remote panel flags for all three run types fall back to True.
                .NachProgrammStartRemotePanelAktivierenEinfachlauf = IniRead("AppSettings", "NachProgrammStartRemotePanelAktivierenEinfachlauf", True, .FolderAlleEinstellungen & NameInidatei)

                .NachProgrammStartRemotePanelAktivierenMehrfachlauf = IniRead("AppSettings", "NachProgrammStartRemotePanelAktivierenMehrfachlauf", True, .FolderAlleEinstellungen & NameInidatei)

                .NachProgrammStartRemotePanelAktivierenPalettenlauf = IniRead("AppSettings", "NachProgrammStartRemotePanelAktivierenPalettenlauf", True, .FolderAlleEinstellungen & NameInidatei)

                .LetzteVariablenAutomatischUebernehmen = IniRead("AppSettings", "LetzteVariablenAutomatischUebernehmen", False, .FolderAlleEinstellungen & NameInidatei)

                ' The four Name_ entries share the fallback 0 and are read in order 1 to 4.
                .Name_1 = IniRead("AppSettings", "Name_1", 0, .FolderAlleEinstellungen & NameInidatei)

                .Name_2 = IniRead("AppSettings", "Name_2", 0, .FolderAlleEinstellungen & NameInidatei)

                .Name_3 = IniRead("AppSettings", "Name_3", 0, .FolderAlleEinstellungen & NameInidatei)

                .Name_4 = IniRead("AppSettings", "Name_4", 0, .FolderAlleEinstellungen & NameInidatei)

                ' The flag and the path are read independently, with fallbacks False and an empty
                ' string; nothing in this sub checks that they agree.
                .ProgrammkopiePfadGesetzt = IniRead("AppSettings", "ProgrammkopiePfadGesetzt", False, .FolderAlleEinstellungen & NameInidatei)

                .ProgrammkopiePfad = IniRead("AppSettings", "ProgrammkopiePfad", "", .FolderAlleEinstellungen & NameInidatei)

                .VerzoegerungsZeitBeimBCStart = IniRead("AppSettings", "VerzoegerungsZeitBeimBCStart", 1, .FolderAlleEinstellungen & NameInidatei)

                ' The three Uebergeben flags differ in fallback: False for the single and multiple
                ' runs, True for the pallet run.
                .UebergebenImEinzelllauf = IniRead("AppSettings", "UebergebenImEinzelllauf", False, .FolderAlleEinstellungen & NameInidatei)

                .UebergebenImMehrfachlauf = IniRead("AppSettings", "UebergebenImMehrfachlauf", False, .FolderAlleEinstellungen & NameInidatei)

                .UebergebenImPalettenlauf = IniRead("AppSettings", "UebergebenImPalettenlauf", True, .FolderAlleEinstellungen & NameInidatei)

                .LoadDefaultValuesPallet = IniRead("AppSettings", "LoadDefaultValuesPallet", False, .FolderAlleEinstellungen & NameInidatei)

                .KurzberichtAnzeigen = IniRead("AppSettings", "KurzberichtAnzeigen", True, .FolderAlleEinstellungen & NameInidatei)

                .ProgrammMitDoppelklickStarten = IniRead("AppSettings", "ProgrammMitDoppelklickStarten", False, .FolderAlleEinstellungen & NameInidatei)

                .BarcodeNichtSplitten = IniRead("AppSettings", "BarcodeNichtSplitten", True, .FolderAlleEinstellungen & NameInidatei)

                ' A missing start program name yields the literal "..." rather than an empty
                ' string, for both the single and the pallet run.
                .StartProgrammNameEinfachlauf = IniRead("AppSettings", "StartProgrammNameEinfachlauf", "...", .FolderAlleEinstellungen & NameInidatei)

                .NachEinscannenImmerEinProgrammStartenEinfachlauf = IniRead("AppSettings", "NachEinscannenImmerEinProgrammStartenEinfachlauf", False, .FolderAlleEinstellungen & NameInidatei)

                .StartProgrammNamePalettenlauf = IniRead("AppSettings", "StartProgrammNamePalettenlauf", "...", .FolderAlleEinstellungen & NameInidatei)

                .NachEinscannenImmerEinProgrammStartenPalettenlauf = IniRead("AppSettings", "NachEinscannenImmerEinProgrammStartenPalettenlauf", False, .FolderAlleEinstellungen & NameInidatei)

                .BestaetigungBeiPPStartMitBCOhneBestaetigungEinfachlauf = IniRead("AppSettings", "BestaetigungBeiPPStartMitBCOhneBestaetigungEinfachlauf", False, .FolderAlleEinstellungen & NameInidatei)

                ' The multiple-run value is stored under the key without the Mehrfachlauf suffix,
                ' unlike its single and pallet counterparts, so the file must use that shorter
                ' name.
                .BestaetigungBeiPPStartMitBCOhneBestaetigungMehrfachlauf = IniRead("AppSettings", "BestaetigungBeiPPStartMitBCOhneBestaetigung", False, .FolderAlleEinstellungen & NameInidatei)

                .BestaetigungBeiPPStartMitBCOhneBestaetigungPalettenlauf = IniRead("AppSettings", "BestaetigungBeiPPStartMitBCOhneBestaetigungPalettenlauf", False, .FolderAlleEinstellungen & NameInidatei)

                .BestaetigungBeiPPStartManuellOhneBestaetigungEinfachlauf = IniRead("AppSettings", "BestaetigungBeiPPStartManuellOhneBestaetigungEinfachlauf", False, .FolderAlleEinstellungen & NameInidatei)

                .BestaetigungBeiPPStartManuellOhneBestaetigungPalettenlauf = IniRead("AppSettings", "BestaetigungBeiPPStartManuellOhneBestaetigungPalettenlauf", False, .FolderAlleEinstellungen & NameInidatei)

                .NachLadenVomProgrammZuVorrichtungWechseln = IniRead("AppSettings", "NachLadenVomProgrammZuVorrichtungWechseln", False, .FolderAlleEinstellungen & NameInidatei)

                .ShowImageAfterLoadRoutine = IniRead("AppSettings", "ShowImageAfterLoadRoutine", False, .FolderAlleEinstellungen & NameInidatei)

                .ZuletztVerwendeteVariablenwertFuerJedesProgrammVorschlagen = IniRead("AppSettings", "ZuletztVerwendeteVariablenwertFuerJedesProgrammVorschlagen", False, .FolderAlleEinstellungen & NameInidatei)

                .ParameterEingabemoeglichkeitBeiPalettenlaufSperren = IniRead("AppSettings", "ParameterEingabemoeglichkeitBeiPalettenlaufSperren", False, .FolderAlleEinstellungen & NameInidatei)

                .ShowClampingNumber = IniRead("AppSettings", "ShowClampingNumber", False, .FolderAlleEinstellungen & NameInidatei)

                .ClampingNumSize = IniRead("AppSettings", "ClampingNumSize", 52, .FolderAlleEinstellungen & NameInidatei)

                ' ProgrammAuswahlSperren is stored under the key "MehrfaherLaufGesperrt", spelled
                ' exactly so; changing that spelling would make existing files fall back to False.
                .ProgrammAuswahlSperren = IniRead("AppSettings", "MehrfaherLaufGesperrt", False, .FolderAlleEinstellungen & NameInidatei)

                .OriginAfterAbortMulti = IniRead("AppSettings", "OriginAfterAbortMulti", False, .FolderAlleEinstellungen & NameInidatei)

                .OriginAfterAbortPallet = IniRead("AppSettings", "OriginAfterAbortPallet", False, .FolderAlleEinstellungen & NameInidatei)

                ' All six abort options, three per run type, fall back to True, so every choice is
                ' offered when the file holds none of them.
                .AbortOptionsMulti.Restart = IniRead("AppSettings", "AbortOptionsMulti.Restart", True, .FolderAlleEinstellungen & NameInidatei)

                .AbortOptionsMulti.NextMR = IniRead("AppSettings", "AbortOptionsMulti.NextMR", True, .FolderAlleEinstellungen & NameInidatei)

                .AbortOptionsMulti.Abort = IniRead("AppSettings", "AbortOptionsMulti.Abort", True, .FolderAlleEinstellungen & NameInidatei)                 'Für die Rückmeldung beim Abort

                .AbortOptionsPallet.Restart = IniRead("AppSettings", "AbortOptionsPallet.Restart", True, .FolderAlleEinstellungen & NameInidatei)

                .AbortOptionsPallet.NextMR = IniRead("AppSettings", "AbortOptionsPallet.NextMR", True, .FolderAlleEinstellungen & NameInidatei)

                .AbortOptionsPallet.Abort = IniRead("AppSettings", "AbortOptionsPallet.Abort", True, .FolderAlleEinstellungen & NameInidatei)                'Für die Rückmeldung beim Abort

                ' The ini keys here drop the IgnorePcdMsg prefix and read
                ' "IgnoreMsgMoveWristMulti" and "IgnoreMsgMoveWristPallet".
                .IgnorePcdMsg.MoveWristMulti = IniRead("AppSettings", "IgnoreMsgMoveWristMulti", False, .FolderAlleEinstellungen & NameInidatei)

                .IgnorePcdMsg.MoveWristPallet = IniRead("AppSettings", "IgnoreMsgMoveWristPallet", False, .FolderAlleEinstellungen & NameInidatei)

                ' Each add-on hook has an enable flag read here with fallback False, and further
                ' down a method list with fallback "Main"; the flag keys are the member path
                ' without the trailing .Use.
                .UseAddOns.UseAddOnStartOfOperatorInterface.Use = IniRead("AppSettings", "UseAddOns.UseAddOnStartOfOperatorInterface", False, .FolderAlleEinstellungen & NameInidatei)

                .UseAddOns.UseAddOnBeforeProgramStart.Use = IniRead("AppSettings", "UseAddOns.UseAddOnBeforeProgramStart", False, .FolderAlleEinstellungen & NameInidatei)

                .UseAddOns.UseAddOnBeforeProgramClose.Use = IniRead("AppSettings", "UseAddOns.UseAddOnBeforeProgramClose", False, .FolderAlleEinstellungen & NameInidatei)

                .UseAddOns.UseAddOnIfProgramClosed.Use = IniRead("AppSettings", "UseAddOns.UseAddOnIfProgramClosed", False, .FolderAlleEinstellungen & NameInidatei)

                .UseAddOns.UseAddOnAfterReceivedDataFromBarCodeReader.Use = IniRead("AppSettings", "UseAddOns.UseAddOnAfterReceivedDataFromBarCodeReader", False, .FolderAlleEinstellungen & NameInidatei)

                .UseAddOns.UseAddOnAfterCreatingFileForSettingsByPalletRun.Use = IniRead("AppSettings", "UseAddOns.UseAddOnAfterCreatingFileForSettingsByPalletRun", False, .FolderAlleEinstellungen & NameInidatei)

                .UseAddOns.UseAddOnAfterReceivedDataFromBarCodeReaderForTextBox.Use = IniRead("AppSettings", "UseAddOns.UseAddOnAfterReceivedDataFromBarCodeReaderForTextBox", False, .FolderAlleEinstellungen & NameInidatei)

                .UseAddOns.UseAddOnAfterPartProgramWasOpen.Use = IniRead("AppSettings", "UseAddOns.UseAddOnAfterPartProgramWasOpen", False, .FolderAlleEinstellungen & NameInidatei)

                .UseAddOns.UseAddOnAfterClosingOfPictureForm.Use = IniRead("AppSettings", "UseAddOns.UseAddOnAfterClosingOfPictureForm", False, .FolderAlleEinstellungen & NameInidatei)

                ' This key lacks the "UseAddOns." prefix that the other ListOfUsedMethod keys
                ' carry, so it has to be written to the file exactly as here.
                .UseAddOns.UseAddOnStartOfOperatorInterface.ListOfUsedMethod = IniRead("AppSettings", "UseAddOnStartOfOperatorInterface.ListOfUsedMethod", "Main", .FolderAlleEinstellungen & NameInidatei)

                .UseAddOns.UseAddOnBeforeProgramStart.ListOfUsedMethod = IniRead("AppSettings", "UseAddOns.UseAddOnBeforeProgramStart.ListOfUsedMethod", "Main", .FolderAlleEinstellungen & NameInidatei)

                .UseAddOns.UseAddOnBeforeProgramClose.ListOfUsedMethod = IniRead("AppSettings", "UseAddOns.UseAddOnBeforeProgramClose.ListOfUsedMethod", "Main", .FolderAlleEinstellungen & NameInidatei)

                .UseAddOns.UseAddOnIfProgramClosed.ListOfUsedMethod = IniRead("AppSettings", "UseAddOns.UseAddOnIfProgramClosed.ListOfUsedMethod", "Main", .FolderAlleEinstellungen & NameInidatei)

                .UseAddOns.UseAddOnAfterReceivedDataFromBarCodeReader.ListOfUsedMethod = IniRead("AppSettings", "UseAddOns.UseAddOnAfterReceivedDataFromBarCodeReader.ListOfUsedMethod", "Main", .FolderAlleEinstellungen & NameInidatei)

                .UseAddOns.UseAddOnAfterReceivedDataFromBarCodeReaderForTextBox.ListOfUsedMethod = IniRead("AppSettings", "UseAddOns.UseAddOnAfterReceivedDataFromBarCodeReaderForTextBox.ListOfUsedMethod", "Main", .FolderAlleEinstellungen & NameInidatei)

                .UseAddOns.UseAddOnAfterCreatingFileForSettingsByPalletRun.ListOfUsedMethod = IniRead("AppSettings", "UseAddOns.UseAddOnAfterCreatingFileForSettingsByPalletRun.ListOfUsedMethod", "Main", .FolderAlleEinstellungen & NameInidatei)

                .UseAddOns.UseAddOnAfterPartProgramWasOpen.ListOfUsedMethod = IniRead("AppSettings", "UseAddOns.UseAddOnAfterPartProgramWasOpen.ListOfUsedMethod", "Main", .FolderAlleEinstellungen & NameInidatei)

                .UseAddOns.UseAddOnAfterPartProgramWasOpen.ListOfUsedMethod = IniRead("AppSettings", "UseAddOns.UseAddOnAfterPartProgramWasOpen.ListOfUsedMethod", "Main", .FolderAlleEinstellungen & NameInidatei)

                .UseAddOns.UseAddOnAfterClosingOfPictureForm.ListOfUsedMethod = IniRead("AppSettings", "UseAddOns.UseAddOnAfterClosingOfPictureForm.ListOfUsedMethod", "Main", .FolderAlleEinstellungen & NameInidatei)

                ' Both BarCodeStatus values fall back to False.
                .BarCodeStatus.ActivateLastStatus = IniRead("AppSettings", "BarCodeStatus.ActivateLastStatus", False, .FolderAlleEinstellungen & NameInidatei)
                .BarCodeStatus.LastStatus = IniRead("AppSettings", "BarCodeStatus.LastStatus", False, .FolderAlleEinstellungen & NameInidatei)

                ' A fresh ClsUse supplies the fallback for UseOptions: its Options joined with
                ' commas, so options A, B and C give "A,B,C" when the key is missing.
                Dim mUseOptions As New ClsUse

                .UseOptions = IniRead("AppSettings", "UseOptions", String.Join(",", mUseOptions.Options), .FolderAlleEinstellungen & NameInidatei)                 'Liste Verwenden

                ' From here the keys come from the separate "MultiPallet" section of the same
                ' file; InitDir falls back to an empty string.
                .MultiplePallet.InitDir = IniRead("MultiPallet", "InitialDir", "", .FolderAlleEinstellungen & NameInidatei)                    'Letztes Programm laden

                .MultiplePallet.Enabled = IniRead("MultiPallet", "Enabled", True, .FolderAlleEinstellungen & NameInidatei)               'ist er aktiv

                .MultiplePallet.UseAtStart = IniRead("MultiPallet", "UseAtStart", False, .FolderAlleEinstellungen & NameInidatei)             'wird er mit gestartet

                .MultiplePallet.UseDefinedStartOffset = IniRead("MultiPallet", "UseDefinedStartOffset", False, .FolderAlleEinstellungen & NameInidatei)     'Wird bei Programmstart der Anfangsstartpunkt gesetzt

                .MultiplePallet.PresetDefinedStartOffset = IniRead("MultiPallet", "PresetDefinedStartOffset", True, .FolderAlleEinstellungen & NameInidatei)     'Wird der Anfangsstartpunkt als Variable angefordert

                .MultiplePallet.IgnoreDefinedStartOffsetCount = IniRead("MultiPallet", "IgnoreDefinedStartOffsetCount", False, .FolderAlleEinstellungen & NameInidatei)     'Erhöhung des Startpunktes pro gemessenem Teil ignorieren

            End With

            ' Read after the With block but from the same file; the fallback is the user settings
            ' folder FolderAlleUserEinstellungen, not the common folder the ini file lives in.
            PfadBildEinzelllauf = IniRead("AppSettings", "PfadBildEinzelllauf", APPSetting.FolderAlleUserEinstellungen, APPSetting.FolderAlleEinstellungen & NameInidatei)

            ' BarcodeSplitParameter is a separate global, filled from the same AppSettings section
            ' with keys prefixed "BarcodeSplitParameter.".
            With BarcodeSplitParameter
                ' Without the key, MusterType is MusterTypes.NachTrennzeichen, the TrennString is "-", and the
                ' count is 0, so all split arrays stay empty.
                .MusterType = IniRead("AppSettings", "BarcodeSplitParameter.MusterType", MusterTypes.NachTrennzeichen, APPSetting.FolderAlleEinstellungen & NameInidatei)
                .TrennString = IniRead("AppSettings", "BarcodeSplitParameter.TrennString", "-", APPSetting.FolderAlleEinstellungen & NameInidatei)
                ' The count is read before the ReDim statements below because it fixes the length
                ' of all four arrays.
                .VariablenAnzahl = IniRead("AppSettings", "BarcodeSplitParameter.VariablenAnzahl", 0, APPSetting.FolderAlleEinstellungen & NameInidatei)

                ' ReDim to VariablenAnzahl - 1 sizes the array to exactly VariablenAnzahl slots; a
                ' count of 0 gives ReDim with upper bound -1, a zero-length array, and the loop 0
                ' To -1 then runs no times. A count below 0 cannot be sized and throws into the
                ' Catch.
                ReDim .VariablenIDs(.VariablenAnzahl - 1)
                ' With VariablenAnzahl 3 the loop reads the keys
                ' BarcodeSplitParameter.VariablenIDs_0, _1 and _2 into indices 0 to 2; a missing
                ' key gives an empty string.
                For i_Variablen_Anzahl As Integer = 0 To .VariablenAnzahl - 1
                    .VariablenIDs(i_Variablen_Anzahl) = IniRead("AppSettings", "BarcodeSplitParameter.VariablenIDs_" & i_Variablen_Anzahl, "", APPSetting.FolderAlleEinstellungen & NameInidatei)                      'gelesene Abschnittslänge wird für ID beim Startbildschirm abgefragt
                Next

                ' VariablenNummern, AbschnittsLaenge and AbschnittStart are sized and filled the
                ' same way, so all four arrays share one length and index i in each belongs to the
                ' same barcode variable.
                ReDim .VariablenNummern(.VariablenAnzahl - 1)
                For i_Variablen_Anzahl As Integer = 0 To .VariablenAnzahl - 1
                    .VariablenNummern(i_Variablen_Anzahl) = IniRead("AppSettings", "BarcodeSplitParameter.VariablenNummern_" & i_Variablen_Anzahl, "", APPSetting.FolderAlleEinstellungen & NameInidatei)                      'gelesene Abschnittslänge wird für ID beim Startbildschirm abgefragt
                Next

                ReDim .AbschnittsLaenge(.VariablenAnzahl - 1)
                For i_Variablen_Anzahl As Integer = 0 To .VariablenAnzahl - 1
                    .AbschnittsLaenge(i_Variablen_Anzahl) = IniRead("AppSettings", "BarcodeSplitParameter.AbschnittsLaenge_" & i_Variablen_Anzahl, "", APPSetting.FolderAlleEinstellungen & NameInidatei)
                Next

                ReDim .AbschnittStart(.VariablenAnzahl - 1)
                For i_Variablen_Anzahl As Integer = 0 To .VariablenAnzahl - 1
                    .AbschnittStart(i_Variablen_Anzahl) = IniRead("AppSettings", "BarcodeSplitParameter.AbschnittStart_" & i_Variablen_Anzahl, "", APPSetting.FolderAlleEinstellungen & NameInidatei)
                Next
            End With
        Catch ex As Exception
            ' Only the stack trace of the exception is logged, not its message, and nothing is
            ' rethrown, so the caller carries on with whatever was loaded before the failure.
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, True)
        End Try

    End Sub


End Module
