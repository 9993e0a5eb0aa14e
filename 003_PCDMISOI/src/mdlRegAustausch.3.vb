' Saves the application's global settings from APPSetting and BarcodeSplitParameter into one INI
' file, whose path is FolderAlleEinstellungen joined to NameInidatei. A single private method
' makes one IniWrite call per value, mostly into the AppSettings section, with the multi-pallet
' values going into a MultiPallet section. Colors are stored as ARGB integer text, nested
' structure fields become dotted key names, and the barcode split arrays become indexed keys.
' Three things break the plain one-call-per-value pattern: the loaded-list keys depend on
' Freigabe, ClampingNumSize gets a default only when it is empty, and any exception stops the
' remaining writes and is passed to WriteError.
Imports System.Security.AccessControl
Imports System.Runtime.InteropServices
Partial Module mdlRegAustausch

    ''' <summary>
    ''' Writes the in-memory settings out and changes none of them. The only read is the IniRead
    ''' probe for ClampingNumSize. Each value is its own IniWrite call with no rollback, so an
    ''' exception partway through leaves the keys before it updated and the keys after it holding
    ''' their old contents.
    ''' </summary>
    Private Sub APP_Ini_Schreiben_WennEinstellungenGlobalSpeichern()

        ' The two Catch blocks report differently. An access denial is reported by its message,
        ' while any other exception is reported by its stack trace.
        Try


            ' Every write inside this block targets the same path, built by plain string
            ' concatenation. FolderAlleEinstellungen must therefore end with a path separator:
            ' "D:\Cfg\" & "a.ini" gives a file inside the folder, but "D:\Cfg" & "a.ini" gives
            ' "D:\Cfga.ini".
            With APPSetting
                ' Key names are what a later IniRead has to match. Renaming a key here, even by
                ' one letter, orphans the value already stored under the old name.
                IniWrite("AppSettings", "ProgrammeFilternNach", .ProgrammeFilternNach, .FolderAlleEinstellungen & NameInidatei)
                IniWrite("AppSettings", "WarningLimit", .WarnGrenze, .FolderAlleEinstellungen & NameInidatei)
                IniWrite("AppSettings", "ShutDownCounter", .ShutDownCounter, .FolderAlleEinstellungen & NameInidatei)
                IniWrite("AppSettings", "WaitTimeOnStartPCDMIS", .WaitTimeOnStartPCDMIS, .FolderAlleEinstellungen & NameInidatei)
                IniWrite("AppSettings", "CancelTraceName", .CancelTraceName, .FolderAlleEinstellungen & NameInidatei)
                ' When Freigabe is False, the four GeladeneListe keys are not written at all.
                ' Whatever the file already holds for them is kept rather than being overwritten
                ' or cleared.
                If Freigabe Then
                    ' Nested fields of GeladeneListe are flattened into dotted key names within
                    ' the AppSettings section. The dots are part of the key text, not separate INI
                    ' sections.
                    IniWrite("AppSettings", "GeladeneListe.Einzellauf", .GeladeneListe.Einzellauf, .FolderAlleEinstellungen & NameInidatei)
                    IniWrite("AppSettings", "GeladeneListe.Mehrfachlauf.Liste", .GeladeneListe.Mehrfachlauf.Liste, .FolderAlleEinstellungen & NameInidatei)
                    IniWrite("AppSettings", "GeladeneListe.Mehrfachlauf.Messauftrag", .GeladeneListe.Mehrfachlauf.Messauftrag, .FolderAlleEinstellungen & NameInidatei)
                    IniWrite("AppSettings", "GeladeneListe.Palettenlauf", .GeladeneListe.Palettenlauf, .FolderAlleEinstellungen & NameInidatei)
                End If

                IniWrite("AppSettings", "SaveCloseProgramOptionEverytime", .SaveCloseProgramOptionEverytime, .FolderAlleEinstellungen & NameInidatei)
                IniWrite("AppSettings", "BarcodeFileForReading", .BarcodeFileForReading, .FolderAlleEinstellungen & NameInidatei)
                IniWrite("AppSettings", "StartBarcodeReadingByHand", .StartBarcodeReadingByHand, .FolderAlleEinstellungen & NameInidatei)
                IniWrite("AppSettings", "ReadBarcodeFromFile", .ReadBarcodeFromFile, .FolderAlleEinstellungen & NameInidatei)
                ' The key text repeats the full property name, including its spelling, so it must
                ' stay identical wherever this value is read back.
                IniWrite("AppSettings", "AnzahlDerZeilenDieBeimVarieblenInsProgrammSchreibenDurchsuchtWerdenObExistieren", .AnzahlDerZeilenDieBeimVarieblenInsProgrammSchreibenDurchsuchtWerdenObExistieren, .FolderAlleEinstellungen & NameInidatei)
                IniWrite("AppSettings", "PCDMIS_AutoStart", .PCDMIS_AutoStart, .FolderAlleEinstellungen & NameInidatei)
                IniWrite("AppSettings", "PCDMIS_Unsichtbar", .PCDMIS_Unsichtbar, .FolderAlleEinstellungen & NameInidatei)
                IniWrite("AppSettings", "BarCodeImmerWaehlbar", .BarCodeImmerWaehlbar, .FolderAlleEinstellungen & NameInidatei)
                IniWrite("AppSettings", "AnzeigeDauerBarcodeStart", .AnzeigeDauerBarcodeStart, .FolderAlleEinstellungen & NameInidatei)
                IniWrite("AppSettings", "BildBeiBCAnzeigen", .BildBeiBCAnzeigen, .FolderAlleEinstellungen & NameInidatei)
                IniWrite("AppSettings", "LogDateiSchreiben", .LogDateiSchreiben, .FolderAlleEinstellungen & NameInidatei)
                ' The key name differs from the property it stores. ProgrammAuswahlSperren is
                ' saved under MehrfaherLaufGesperrt, so the key text must be kept as is.
                IniWrite("AppSettings", "MehrfaherLaufGesperrt", .ProgrammAuswahlSperren, .FolderAlleEinstellungen & NameInidatei)
                IniWrite("AppSettings", "BestaetigungBeiPPStartMitBCOhneBestaetigungEinfachlauf", .BestaetigungBeiPPStartMitBCOhneBestaetigungEinfachlauf, .FolderAlleEinstellungen & NameInidatei)
                ' The Mehrfachlauf variant is stored under the key without a run-type suffix,
                ' unlike its Einfachlauf and Palettenlauf neighbours.
                IniWrite("AppSettings", "BestaetigungBeiPPStartMitBCOhneBestaetigung", .BestaetigungBeiPPStartMitBCOhneBestaetigungMehrfachlauf, .FolderAlleEinstellungen & NameInidatei)
                IniWrite("AppSettings", "BestaetigungBeiPPStartMitBCOhneBestaetigungPalettenlauf", .BestaetigungBeiPPStartMitBCOhneBestaetigungPalettenlauf, .FolderAlleEinstellungen & NameInidatei)
                IniWrite("AppSettings", "BestaetigungBeiPPStartManuellOhneBestaetigungEinfachlauf", .BestaetigungBeiPPStartManuellOhneBestaetigungEinfachlauf, .FolderAlleEinstellungen & NameInidatei)
                IniWrite("AppSettings", "BestaetigungBeiPPStartManuellOhneBestaetigungPalettenlauf", .BestaetigungBeiPPStartManuellOhneBestaetigungPalettenlauf, .FolderAlleEinstellungen & NameInidatei)
                IniWrite("AppSettings", "NachLadenVomProgrammZuVorrichtungWechseln", .NachLadenVomProgrammZuVorrichtungWechseln, .FolderAlleEinstellungen & NameInidatei)
                IniWrite("AppSettings", "ShowImageAfterLoadRoutine", .ShowImageAfterLoadRoutine, .FolderAlleEinstellungen & NameInidatei)
                IniWrite("AppSettings", "ZuletztVerwendeteVariablenwertFuerJedesProgrammVorschlagen", .ZuletztVerwendeteVariablenwertFuerJedesProgrammVorschlagen, .FolderAlleEinstellungen & NameInidatei)
                IniWrite("AppSettings", "ProgrammAmEndeSchliessen", .ProgrammAmEndeSchliessen, .FolderAlleEinstellungen & NameInidatei)
                IniWrite("AppSettings", "VariableCurRunImPPAktuallisieren", .VariableCurRunImPPAktuallisieren, .FolderAlleEinstellungen & NameInidatei)
                IniWrite("AppSettings", "KommentarVariableAktuallisieren", .KommentarVariableAktuallisieren, .FolderAlleEinstellungen & NameInidatei)
                IniWrite("AppSettings", "APPImmerVorne", .APPImmerVorne, .FolderAlleEinstellungen & NameInidatei)
                IniWrite("AppSettings", "APP_Minimieren", .APP_Minimieren, .FolderAlleEinstellungen & NameInidatei)
                IniWrite("AppSettings", "AufBarCodeFokusSetzen", .AufBarCodeFokusSetzen, .FolderAlleEinstellungen & NameInidatei)
                ' ToArgb packs alpha, red, green and blue into one signed Int32, and ToString
                ' writes it in decimal. Any opaque color has alpha 255 and therefore comes out
                ' negative; for example, opaque red 0xFFFF0000 is stored as -65536. Reading it
                ' back needs Color.FromArgb on the parsed integer.
                IniWrite("AppSettings", "FarbeInMessung", .FarbeInMessung.ToArgb.ToString, .FolderAlleEinstellungen & NameInidatei)
                IniWrite("AppSettings", "FarbeGemessenEinzell", .FarbeGemessen_IOEinzell.ToArgb.ToString, .FolderAlleEinstellungen & NameInidatei)
                IniWrite("AppSettings", "FarbeGemessen_NIOEinzell", .FarbeGemessen_NIOEinzell.ToArgb.ToString, .FolderAlleEinstellungen & NameInidatei)
                IniWrite("AppSettings", "FarbeGemessen_CritEinzel", .FarbeGemessen_CritEinzel.ToArgb.ToString, .FolderAlleEinstellungen & NameInidatei)
                IniWrite("AppSettings", "FarbeGemessen", .FarbeGemessen_IO.ToArgb.ToString, .FolderAlleEinstellungen & NameInidatei)
                IniWrite("AppSettings", "FarbeGemessen_NIO", .FarbeGemessen_NIO.ToArgb.ToString, .FolderAlleEinstellungen & NameInidatei)
                IniWrite("AppSettings", "FarbeGemessen_Crit", .FarbeGemessen_Crit.ToArgb.ToString, .FolderAlleEinstellungen & NameInidatei)
                IniWrite("AppSettings", "FarbeMessen", .FarbeMessen.ToArgb.ToString, .FolderAlleEinstellungen & NameInidatei)
                IniWrite("AppSettings", "FarbeNichtMessen", .FarbeNichtMessen.ToArgb.ToString, .FolderAlleEinstellungen & NameInidatei)
                IniWrite("AppSettings", "ProgrammkopieAnlegen", .ProgrammkopieAnlegen, .FolderAlleEinstellungen & NameInidatei)
                IniWrite("AppSettings", "StartMitListeMehrfachlauf", .StartMitListeMehrfachlauf, .FolderAlleEinstellungen & NameInidatei)
                IniWrite("AppSettings", "StartMitListePalettenlauf", .StartMitListePalettenlauf, .FolderAlleEinstellungen & NameInidatei)
                IniWrite("AppSettings", "NachProgrammStartRemotePanelAktivierenEinfachlauf", .NachProgrammStartRemotePanelAktivierenEinfachlauf, .FolderAlleEinstellungen & NameInidatei)
                IniWrite("AppSettings", "NachProgrammStartRemotePanelAktivierenMehrfachlauf", .NachProgrammStartRemotePanelAktivierenMehrfachlauf, .FolderAlleEinstellungen & NameInidatei)
                IniWrite("AppSettings", "NachProgrammStartRemotePanelAktivierenPalettenlauf", .NachProgrammStartRemotePanelAktivierenPalettenlauf, .FolderAlleEinstellungen & NameInidatei)
                IniWrite("AppSettings", "LetzteVariablenAutomatischUebernehmen", .LetzteVariablenAutomatischUebernehmen, .FolderAlleEinstellungen & NameInidatei)
                ' The four names are stored as four separate numbered keys rather than as one
                ' list.
                IniWrite("AppSettings", "Name_1", .Name_1, .FolderAlleEinstellungen & NameInidatei)
                IniWrite("AppSettings", "Name_2", .Name_2, .FolderAlleEinstellungen & NameInidatei)
                IniWrite("AppSettings", "Name_3", .Name_3, .FolderAlleEinstellungen & NameInidatei)
                IniWrite("AppSettings", "Name_4", .Name_4, .FolderAlleEinstellungen & NameInidatei)
                IniWrite("AppSettings", "ProgrammkopiePfadGesetzt", .ProgrammkopiePfadGesetzt, .FolderAlleEinstellungen & NameInidatei)
                ' The path is stored alongside its ProgrammkopiePfadGesetzt flag. Both are written
                ' on every save, regardless of the flag's value.
                IniWrite("AppSettings", "ProgrammkopiePfad", .ProgrammkopiePfad, .FolderAlleEinstellungen & NameInidatei)
                IniWrite("AppSettings", "VerzoegerungsZeitBeimBCStart", .VerzoegerungsZeitBeimBCStart, .FolderAlleEinstellungen & NameInidatei)
                IniWrite("AppSettings", "UebergebenImEinzelllauf", .UebergebenImEinzelllauf, .FolderAlleEinstellungen & NameInidatei)
                IniWrite("AppSettings", "UebergebenImMehrfachlauf", .UebergebenImMehrfachlauf, .FolderAlleEinstellungen & NameInidatei)
                IniWrite("AppSettings", "UebergebenImPalettenlauf", .UebergebenImPalettenlauf, .FolderAlleEinstellungen & NameInidatei)
                IniWrite("AppSettings", "LoadDefaultValuesPallet", .LoadDefaultValuesPallet, .FolderAlleEinstellungen & NameInidatei)
                IniWrite("AppSettings", "KurzberichtAnzeigen", .KurzberichtAnzeigen, .FolderAlleEinstellungen & NameInidatei)
                IniWrite("AppSettings", "ProgrammMitDoppelklickStarten", .ProgrammMitDoppelklickStarten, .FolderAlleEinstellungen & NameInidatei)
                IniWrite("AppSettings", "BarcodeNichtSplitten", .BarcodeNichtSplitten, .FolderAlleEinstellungen & NameInidatei)
                IniWrite("AppSettings", "StartProgrammNameEinfachlauf", .StartProgrammNameEinfachlauf, .FolderAlleEinstellungen & NameInidatei)
                IniWrite("AppSettings", "NachEinscannenImmerEinProgrammStartenEinfachlauf", .NachEinscannenImmerEinProgrammStartenEinfachlauf, .FolderAlleEinstellungen & NameInidatei)
                IniWrite("AppSettings", "StartProgrammNamePalettenlauf", .StartProgrammNamePalettenlauf, .FolderAlleEinstellungen & NameInidatei)
                IniWrite("AppSettings", "NachEinscannenImmerEinProgrammStartenPalettenlauf", .NachEinscannenImmerEinProgrammStartenPalettenlauf, .FolderAlleEinstellungen & NameInidatei)
                IniWrite("AppSettings", "ParameterEingabemoeglichkeitBeiPalettenlaufSperren", .ParameterEingabemoeglichkeitBeiPalettenlaufSperren, .FolderAlleEinstellungen & NameInidatei)
                IniWrite("AppSettings", "ShowClampingNumber", .ShowClampingNumber, .FolderAlleEinstellungen & NameInidatei)
                ' ClampingNumSize is not taken from APPSetting. The file is checked first, and 52
                ' is written only when IniRead returns an empty string, for example on a first
                ' save. Any non-empty value already in the file is left untouched, so a user's
                ' choice survives later saves.
                If IniRead("AppSettings", "ClampingNumSize", "", .FolderAlleEinstellungen & NameInidatei) = "" Then
                    IniWrite("AppSettings", "ClampingNumSize", 52, .FolderAlleEinstellungen & NameInidatei)
                End If

                IniWrite("AppSettings", "OriginAfterAbortMulti", .OriginAfterAbortMulti, .FolderAlleEinstellungen & NameInidatei)
                IniWrite("AppSettings", "OriginAfterAbortPallet", .OriginAfterAbortPallet, .FolderAlleEinstellungen & NameInidatei)
                ' Each field of the AbortOptionsMulti and AbortOptionsPallet structures gets its
                ' own dotted key. Restart, NextMR and Abort are therefore stored independently for
                ' each run type.
                IniWrite("AppSettings", "AbortOptionsMulti.Restart", .AbortOptionsMulti.Restart, .FolderAlleEinstellungen & NameInidatei)
                IniWrite("AppSettings", "AbortOptionsMulti.NextMR", .AbortOptionsMulti.NextMR, .FolderAlleEinstellungen & NameInidatei)
                IniWrite("AppSettings", "AbortOptionsMulti.Abort", .AbortOptionsMulti.Abort, .FolderAlleEinstellungen & NameInidatei)
                IniWrite("AppSettings", "AbortOptionsPallet.Restart", .AbortOptionsPallet.Restart, .FolderAlleEinstellungen & NameInidatei)
                IniWrite("AppSettings", "AbortOptionsPallet.NextMR", .AbortOptionsPallet.NextMR, .FolderAlleEinstellungen & NameInidatei)
                IniWrite("AppSettings", "AbortOptionsPallet.Abort", .AbortOptionsPallet.Abort, .FolderAlleEinstellungen & NameInidatei)
                ' The key names here drop the IgnorePcdMsg prefix, unlike other nested fields such
                ' as AbortOptionsMulti.Restart.
                IniWrite("AppSettings", "IgnoreMsgMoveWristMulti", .IgnorePcdMsg.MoveWristMulti, .FolderAlleEinstellungen & NameInidatei)
                IniWrite("AppSettings", "IgnoreMsgMoveWristPallet", .IgnorePcdMsg.MoveWristPallet, .FolderAlleEinstellungen & NameInidatei)
                IniWrite("AppSettings", "BarCodeStatus.ActivateLastStatus", .BarCodeStatus.ActivateLastStatus, .FolderAlleEinstellungen & NameInidatei)
                IniWrite("AppSettings", "BarCodeStatus.LastStatus", .BarCodeStatus.LastStatus, .FolderAlleEinstellungen & NameInidatei)
                ' PfadBildEinzelllauf has no leading dot, so it is read from outside the With
                ' block, not from APPSetting.
                IniWrite("AppSettings", "PfadBildEinzelllauf", PfadBildEinzelllauf, .FolderAlleEinstellungen & NameInidatei)
                'AddOn Tab
                IniWrite("AppSettings", "UseAddOns.UseAddOnStartOfOperatorInterface", .UseAddOns.UseAddOnStartOfOperatorInterface.Use, .FolderAlleEinstellungen & NameInidatei)
                ' Each add-on hook stores only its Use flag in this group. Its ListOfUsedMethod is
                ' written further down under the same key with ".ListOfUsedMethod" appended, so
                ' adding a hook needs a key in both groups.
                IniWrite("AppSettings", "UseAddOns.UseAddOnBeforeProgramStart", .UseAddOns.UseAddOnBeforeProgramStart.Use, .FolderAlleEinstellungen & NameInidatei)
                IniWrite("AppSettings", "UseAddOns.UseAddOnBeforeProgramClose", .UseAddOns.UseAddOnBeforeProgramClose.Use, .FolderAlleEinstellungen & NameInidatei)
                IniWrite("AppSettings", "UseAddOns.UseAddOnIfProgramClosed", .UseAddOns.UseAddOnIfProgramClosed.Use, .FolderAlleEinstellungen & NameInidatei)
                IniWrite("AppSettings", "UseAddOns.UseAddOnAfterReceivedDataFromBarCodeReader", .UseAddOns.UseAddOnAfterReceivedDataFromBarCodeReader.Use, .FolderAlleEinstellungen & NameInidatei)
                IniWrite("AppSettings", "UseAddOns.UseAddOnAfterReceivedDataFromBarCodeReaderForTextBox", .UseAddOns.UseAddOnAfterReceivedDataFromBarCodeReaderForTextBox.Use, .FolderAlleEinstellungen & NameInidatei)
                IniWrite("AppSettings", "UseAddOns.UseAddOnAfterCreatingFileForSettingsByPalletRun", .UseAddOns.UseAddOnAfterCreatingFileForSettingsByPalletRun.Use, .FolderAlleEinstellungen & NameInidatei)
                IniWrite("AppSettings", "UseAddOns.UseAddOnAfterPartProgramWasOpen", .UseAddOns.UseAddOnAfterPartProgramWasOpen.Use, .FolderAlleEinstellungen & NameInidatei)
                IniWrite("AppSettings", "UseAddOns.UseAddOnAfterClosingOfPictureForm", .UseAddOns.UseAddOnAfterClosingOfPictureForm.Use, .FolderAlleEinstellungen & NameInidatei)
                'Einzele verwendete Methode
                IniWrite("AppSettings", "UseAddOns.UseAddOnStartOfOperatorInterface.ListOfUsedMethod", .UseAddOns.UseAddOnStartOfOperatorInterface.ListOfUsedMethod, .FolderAlleEinstellungen & NameInidatei)
                ' This key is the hook's key from the Use group plus the suffix
                ' ".ListOfUsedMethod", keeping the two values for one hook paired by name.
                IniWrite("AppSettings", "UseAddOns.UseAddOnBeforeProgramStart.ListOfUsedMethod", .UseAddOns.UseAddOnBeforeProgramStart.ListOfUsedMethod, .FolderAlleEinstellungen & NameInidatei)
                IniWrite("AppSettings", "UseAddOns.UseAddOnBeforeProgramClose.ListOfUsedMethod", .UseAddOns.UseAddOnBeforeProgramClose.ListOfUsedMethod, .FolderAlleEinstellungen & NameInidatei)
                IniWrite("AppSettings", "UseAddOns.UseAddOnIfProgramClosed.ListOfUsedMethod", .UseAddOns.UseAddOnIfProgramClosed.ListOfUsedMethod, .FolderAlleEinstellungen & NameInidatei)
                IniWrite("AppSettings", "UseAddOns.UseAddOnAfterReceivedDataFromBarCodeReader.ListOfUsedMethod", .UseAddOns.UseAddOnAfterReceivedDataFromBarCodeReader.ListOfUsedMethod, .FolderAlleEinstellungen & NameInidatei)
                IniWrite("AppSettings", "UseAddOns.UseAddOnAfterReceivedDataFromBarCodeReaderForTextBox.ListOfUsedMethod", .UseAddOns.UseAddOnAfterReceivedDataFromBarCodeReaderForTextBox.ListOfUsedMethod, .FolderAlleEinstellungen & NameInidatei)
                IniWrite("AppSettings", "UseAddOns.UseAddOnAfterCreatingFileForSettingsByPalletRun.ListOfUsedMethod", .UseAddOns.UseAddOnAfterCreatingFileForSettingsByPalletRun.ListOfUsedMethod, .FolderAlleEinstellungen & NameInidatei)
                IniWrite("AppSettings", "UseAddOns.UseAddOnAfterPartProgramWasOpen.ListOfUsedMethod", .UseAddOns.UseAddOnAfterPartProgramWasOpen.ListOfUsedMethod, .FolderAlleEinstellungen & NameInidatei)
                IniWrite("AppSettings", "UseAddOns.UseAddOnAfterClosingOfPictureForm.ListOfUsedMethod", .UseAddOns.UseAddOnAfterClosingOfPictureForm.ListOfUsedMethod, .FolderAlleEinstellungen & NameInidatei)
                'Optional
                IniWrite("AppSettings", "UseOptions", .UseOptions, .FolderAlleEinstellungen & NameInidatei)

                'Multiple Pallet
                IniWrite("MultiPallet", "InitialDir", .MultiplePallet.InitDir, .FolderAlleEinstellungen & NameInidatei)
                ' The multi-pallet values go into a separate MultiPallet section of the same file.
                ' The field InitDir is stored under the key InitialDir, written just above.
                IniWrite("MultiPallet", "Enabled", .MultiplePallet.Enabled, .FolderAlleEinstellungen & NameInidatei)
                IniWrite("MultiPallet", "UseAtStart", .MultiplePallet.UseAtStart, .FolderAlleEinstellungen & NameInidatei)
                IniWrite("MultiPallet", "UseDefinedStartOffset", .MultiplePallet.UseDefinedStartOffset, .FolderAlleEinstellungen & NameInidatei)
                IniWrite("MultiPallet", "PresetDefinedStartOffset", .MultiplePallet.PresetDefinedStartOffset, .FolderAlleEinstellungen & NameInidatei)
                IniWrite("MultiPallet", "IgnoreDefinedStartOffsetCount", .MultiplePallet.IgnoreDefinedStartOffsetCount, .FolderAlleEinstellungen & NameInidatei)
            End With


            '****************Trennmuster***********************

            With BarcodeSplitParameter
                ' Inside this block the With target is BarcodeSplitParameter, so the file path
                ' must be named through APPSetting explicitly. It still resolves to the same file
                ' as above.
                IniWrite("AppSettings", "BarcodeSplitParameter.MusterType", .MusterType, APPSetting.FolderAlleEinstellungen & NameInidatei)
                IniWrite("AppSettings", "BarcodeSplitParameter.TrennString", .TrennString, APPSetting.FolderAlleEinstellungen & NameInidatei)
                ' The count is written before the indexed keys and controls how many the loops
                ' below write. With a count of 3, each array gets keys _0, _1 and _2. With 0, For
                ' 0 To -1 runs no iteration. No key is ever deleted, so higher-index keys from an
                ' earlier, larger save remain in the file.
                IniWrite("AppSettings", "BarcodeSplitParameter.VariablenAnzahl", .VariablenAnzahl, APPSetting.FolderAlleEinstellungen & NameInidatei)

                ' All four loops index their arrays from 0 to VariablenAnzahl - 1, so each array
                ' must hold at least that many elements. A shorter or missing array throws, lands
                ' in the general Catch, and ends the save before the later loops run. The key is
                ' the prefix plus CStr(i); for example, i = 2 gives
                ' "BarcodeSplitParameter.VariablenIDs_2".
                For i = 0 To .VariablenAnzahl - 1
                    ' A Nothing element is written as an empty string instead of being skipped.
                    ' This keeps every index from 0 to count - 1 present as a key, so the indexes
                    ' stay continuous in the file.
                    Select Case IsNothing(.VariablenIDs(i))
                        Case False
                            IniWrite("AppSettings", "BarcodeSplitParameter.VariablenIDs_" & CStr(i), .VariablenIDs(i), APPSetting.FolderAlleEinstellungen & NameInidatei)
                        Case Else
                            IniWrite("AppSettings", "BarcodeSplitParameter.VariablenIDs_" & CStr(i), "", APPSetting.FolderAlleEinstellungen & NameInidatei)
                    End Select

                Next

                ' Same pattern as the VariablenIDs loop. Each index gets a VariablenNummern_i key,
                ' set to an empty string when the element is Nothing.
                For i = 0 To .VariablenAnzahl - 1
                    Select Case IsNothing(.VariablenNummern(i))
                        Case False
                            IniWrite("AppSettings", "BarcodeSplitParameter.VariablenNummern_" & CStr(i), .VariablenNummern(i), APPSetting.FolderAlleEinstellungen & NameInidatei)
                        Case Else
                            IniWrite("AppSettings", "BarcodeSplitParameter.VariablenNummern_" & CStr(i), "", APPSetting.FolderAlleEinstellungen & NameInidatei)
                    End Select

                Next

                ' Same indexed pattern for AbschnittsLaenge. A Nothing entry becomes an empty
                ' value, so the index key still exists.
                For i = 0 To .VariablenAnzahl - 1
                    Select Case IsNothing(.AbschnittsLaenge(i))
                        Case False
                            IniWrite("AppSettings", "BarcodeSplitParameter.AbschnittsLaenge_" & CStr(i), .AbschnittsLaenge(i), APPSetting.FolderAlleEinstellungen & NameInidatei)
                        Case Else
                            IniWrite("AppSettings", "BarcodeSplitParameter.AbschnittsLaenge_" & CStr(i), "", APPSetting.FolderAlleEinstellungen & NameInidatei)
                    End Select

                Next

                ' Same indexed pattern for AbschnittStart. Each index i therefore ends up with
                ' four keys in total: VariablenIDs_i, VariablenNummern_i, AbschnittsLaenge_i and
                ' AbschnittStart_i.
                For i = 0 To .VariablenAnzahl - 1
                    Select Case IsNothing(.AbschnittStart(i))
                        Case False
                            IniWrite("AppSettings", "BarcodeSplitParameter.AbschnittStart_" & CStr(i), .AbschnittStart(i), APPSetting.FolderAlleEinstellungen & NameInidatei)
                        Case Else
                            IniWrite("AppSettings", "BarcodeSplitParameter.AbschnittStart_" & CStr(i), "", APPSetting.FolderAlleEinstellungen & NameInidatei)
                    End Select

                Next

            End With

        Catch ex As UnauthorizedAccessException
            ' Raised, for example, when the INI file is read-only or the folder denies writing.
            ' Only the exception message is passed on.
            WriteError(ex.Message, True, True)
        Catch ex As Exception
            ' Any other failure, such as an index beyond an array's length in the loops above, is
            ' reported by its stack trace instead of its message.
            WriteError(ex.StackTrace, True, True)
        End Try
    End Sub

End Module
