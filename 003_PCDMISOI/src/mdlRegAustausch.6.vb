' Loads and saves the operator-interface settings held in the shared APPSetting object, using
' three stores: a PCDOI.xml file, the PCDOI.ini file in the all-users settings folder, and the
' per-key store read through RegKey. LesenEinstellungenLokal reads the RegKey values first and
' then calls PCDOIINILesen. Because of that order, the file value wins wherever both set a
' property, as ZuletztVerwendeteVariablenwertFuerJedesProgrammVorschlagen shows when the INI
' branch runs with APPEinstellungenPfadWaehlbar False. PCDOIINILesen reads PCDOI.xml when it
' exists and then deletes it; otherwise it reads PCDOI.ini. PCDOIINISchreiben rebuilds the INI
' file from APPSetting. Most file values move only while APPEinstellungenPfadWaehlbar is False,
' but the settings password does not depend on that flag.
Imports System.IO
Imports System.Net.Sockets
Imports System.IO.Directory
Imports System.Net.Mail
Imports System.Xml.Serialization
Imports Newtonsoft.Json
Imports System.Security.Cryptography.X509Certificates
Imports System.Security.Cryptography
Partial Module mdlRegAustausch

    ''' <summary>
    ''' Deletes PCDOI.ini first, so afterwards the file holds only the keys written in this call.
    ''' With APPEinstellungenPfadWaehlbar False, seventeen keys go into section Einstellungen. With
    ''' it True, only EinstellungenPasswort is written, so the rebuilt file has that single key. One
    ''' Try covers the delete and every write. A failure partway through leaves a file holding only
    ''' the keys written before it.
    ''' </summary>
    Private Sub PCDOIINISchreiben()
        Try
            With APPSetting
                ' Kill raises an error when no file matches, so the delete only runs after the
                ' existence check.
                If File.Exists(.FolderAlleUserEinstellungen & "PCDOI.ini") Then
                    Kill(.FolderAlleUserEinstellungen & "PCDOI.ini")
                End If


                If Not .APPEinstellungenPfadWaehlbar Then

                    ' The value is the running application's product version, not an APPSetting
                    ' property. No reader in this module reads this key back.
                    IniWrite("Einstellungen", "Settings_mooved_to_public_folder", Application.ProductVersion.ToString, .FolderAlleUserEinstellungen & "PCDOI.ini")
                End If

                If Not .APPEinstellungenPfadWaehlbar Then
                    ' Each key sits behind its own copy of the same flag check. A new key that
                    ' should follow the flag needs the check too, and the matching read in
                    ' PCDOIINILesen.
                    IniWrite("Einstellungen", "PCDMIS_AutoStart", .PCDMIS_AutoStart, .FolderAlleUserEinstellungen & "PCDOI.ini")
                End If

                If Not .APPEinstellungenPfadWaehlbar Then
                    IniWrite("Einstellungen", "PCDMIS_Unsichtbar", .PCDMIS_Unsichtbar, .FolderAlleUserEinstellungen & "PCDOI.ini")
                End If

                If Not .APPEinstellungenPfadWaehlbar Then
                    IniWrite("Einstellungen", "BarCodeImmerWaehlbar", .BarCodeImmerWaehlbar, .FolderAlleUserEinstellungen & "PCDOI.ini")
                End If

                If Not .APPEinstellungenPfadWaehlbar Then
                    IniWrite("Einstellungen", "AnzeigeDauerBarcodeStart", .AnzeigeDauerBarcodeStart, .FolderAlleUserEinstellungen & "PCDOI.ini")
                End If

                If Not .APPEinstellungenPfadWaehlbar Then
                    IniWrite("Einstellungen", "BildBeiBCAnzeigen", .BildBeiBCAnzeigen, .FolderAlleUserEinstellungen & "PCDOI.ini")
                End If

                If Not .APPEinstellungenPfadWaehlbar Then
                    IniWrite("Einstellungen", "LogDateiSchreiben", .LogDateiSchreiben, .FolderAlleUserEinstellungen & "PCDOI.ini")
                End If

                ' Written whatever APPEinstellungenPfadWaehlbar holds, matching the unconditional
                ' read in the INI branch of PCDOIINILesen.
                IniWrite("Einstellungen", "EinstellungenPasswort", .EinstellungenPasswort, .FolderAlleUserEinstellungen & "PCDOI.ini")

                If Not .APPEinstellungenPfadWaehlbar Then
                    ' The key name "MehrfaherLaufGesperrt" differs from the property
                    ' ProgrammAuswahlSperren. Both readers use this same key, so all three places
                    ' must change together.
                    IniWrite("Einstellungen", "MehrfaherLaufGesperrt", .ProgrammAuswahlSperren, .FolderAlleUserEinstellungen & "PCDOI.ini")
                End If

                If Not .APPEinstellungenPfadWaehlbar Then
                    IniWrite("Einstellungen", "BestaetigungBeiPPStartMitBCOhneBestaetigungEinfachlauf", .BestaetigungBeiPPStartMitBCOhneBestaetigungEinfachlauf, .FolderAlleUserEinstellungen & "PCDOI.ini")
                End If

                If Not .APPEinstellungenPfadWaehlbar Then
                    ' The key has no "Mehrfachlauf" suffix, but it carries the Mehrfachlauf
                    ' property. The XML and INI readers map it back under this exact name.
                    IniWrite("Einstellungen", "BestaetigungBeiPPStartMitBCOhneBestaetigung", .BestaetigungBeiPPStartMitBCOhneBestaetigungMehrfachlauf, .FolderAlleUserEinstellungen & "PCDOI.ini")
                End If

                If Not .APPEinstellungenPfadWaehlbar Then
                    IniWrite("Einstellungen", "BestaetigungBeiPPStartMitBCOhneBestaetigungPalettenlauf", .BestaetigungBeiPPStartMitBCOhneBestaetigungPalettenlauf, .FolderAlleUserEinstellungen & "PCDOI.ini")
                End If

                If Not .APPEinstellungenPfadWaehlbar Then
                    IniWrite("Einstellungen", "BestaetigungBeiPPStartManuellOhneBestaetigungEinfachlauf", .BestaetigungBeiPPStartManuellOhneBestaetigungEinfachlauf, .FolderAlleUserEinstellungen & "PCDOI.ini")
                End If

                If Not .APPEinstellungenPfadWaehlbar Then
                    IniWrite("Einstellungen", "BestaetigungBeiPPStartManuellOhneBestaetigungPalettenlauf", .BestaetigungBeiPPStartManuellOhneBestaetigungPalettenlauf, .FolderAlleUserEinstellungen & "PCDOI.ini")
                End If

                If Not .APPEinstellungenPfadWaehlbar Then
                    IniWrite("Einstellungen", "NachLadenVomProgrammZuVorrichtungWechseln", .NachLadenVomProgrammZuVorrichtungWechseln, .FolderAlleUserEinstellungen & "PCDOI.ini")
                End If

                If Not .APPEinstellungenPfadWaehlbar Then
                    IniWrite("Einstellungen", "ShowImageAfterLoadRoutine", .ShowImageAfterLoadRoutine, .FolderAlleUserEinstellungen & "PCDOI.ini")
                End If

                If Not .APPEinstellungenPfadWaehlbar Then
                    IniWrite("Einstellungen", "ZuletztVerwendeteVariablenwertFuerJedesProgrammVorschlagen", .ZuletztVerwendeteVariablenwertFuerJedesProgrammVorschlagen, .FolderAlleUserEinstellungen & "PCDOI.ini")
                End If

            End With

        Catch ex As UnauthorizedAccessException

            ' Access denial logs only the exception message. The general handler below logs the
            ' stack trace. The specific Catch must come first, or it would never be reached.
            WriteError(ex.Message, True, True)
        Catch ex As System.Exception
            WriteError(ex.StackTrace, True, True)

        End Try
    End Sub

    ''' <summary>
    ''' When PCDOI.xml exists, its elements are copied into APPSetting and the file is deleted, so
    ''' later calls take the INI branch. The XML values are not written to the INI file here.
    ''' Otherwise the INI file is read key by key.
    ''' </summary>
    Public Sub PCDOIINILesen()
        Try


            If IO.File.Exists(APPSetting.FolderAlleUserEinstellungen & "PCDOI.xml") Then


                ' The reader walks the file forward only. Each loop turn below sees one node.
                Dim myXmlReader As Xml.XmlReader = Xml.XmlReader.Create(APPSetting.FolderAlleUserEinstellungen & "PCDOI.xml")
                myXmlReader.MoveToElement()


                ' Read returns False at the end of the file, which ends the loop. Elements of any
                ' depth are matched by name alone.
                While myXmlReader.Read
                    ' Only element start nodes are looked at. Text, comments and end tags pass
                    ' through without effect.
                    If myXmlReader.NodeType = Xml.XmlNodeType.Element Then

                        ' Element names not listed in the Select are skipped. This includes the
                        ' root element and the three newer keys that exist only in the INI file.
                        Select Case myXmlReader.Name
                            Case "PCDMIS_AutoStart"
                                ' ReadString returns the element's text. The assignment converts
                                ' that text to the property's type, for example "True" to a
                                ' Boolean.
                                If Not APPSetting.APPEinstellungenPfadWaehlbar Then APPSetting.PCDMIS_AutoStart = myXmlReader.ReadString()

                            Case "PCDMIS_Unsichtbar"
                                If Not APPSetting.APPEinstellungenPfadWaehlbar Then APPSetting.PCDMIS_Unsichtbar = myXmlReader.ReadString()


                            Case "BarCodeImmerWaehlbar"
                                If Not APPSetting.APPEinstellungenPfadWaehlbar Then APPSetting.BarCodeImmerWaehlbar = myXmlReader.ReadString()


                            Case "AnzeigeDauerBarcodeStart"
                                If Not APPSetting.APPEinstellungenPfadWaehlbar Then APPSetting.AnzeigeDauerBarcodeStart = myXmlReader.ReadString()

                            Case "BildBeiBCAnzeigen"
                                If Not APPSetting.APPEinstellungenPfadWaehlbar Then APPSetting.BildBeiBCAnzeigen = myXmlReader.ReadString()

                            Case "LogDateiSchreiben"
                                If Not APPSetting.APPEinstellungenPfadWaehlbar Then APPSetting.LogDateiSchreiben = myXmlReader.ReadString()

                            Case "EinstellungenPasswort"
                                ' The password element is taken only while Freigabe equals
                                ' AlteFreigabe. Otherwise EinstellungenPasswort keeps its current
                                ' value. This check is separate from APPEinstellungenPfadWaehlbar.
                                If Freigabe = AlteFreigabe Then
                                    APPSetting.EinstellungenPasswort = myXmlReader.ReadString()
                                    AlteFreigabe = Freigabe
                                End If
                            ' XML element names match the INI key names, including
                            ' "MehrfaherLaufGesperrt" for ProgrammAuswahlSperren.
                            Case "MehrfaherLaufGesperrt"
                                If Not APPSetting.APPEinstellungenPfadWaehlbar Then APPSetting.ProgrammAuswahlSperren = myXmlReader.ReadString()

                            Case "BestaetigungBeiPPStartMitBCOhneBestaetigungEinfachlauf"
                                If Not APPSetting.APPEinstellungenPfadWaehlbar Then APPSetting.BestaetigungBeiPPStartMitBCOhneBestaetigungEinfachlauf = myXmlReader.ReadString()

                            Case "BestaetigungBeiPPStartMitBCOhneBestaetigung"
                                ' The element without a suffix feeds the Mehrfachlauf property, as
                                ' in the INI file.
                                If Not APPSetting.APPEinstellungenPfadWaehlbar Then APPSetting.BestaetigungBeiPPStartMitBCOhneBestaetigungMehrfachlauf = myXmlReader.ReadString()

                            Case "BestaetigungBeiPPStartMitBCOhneBestaetigungPalettenlauf"
                                If Not APPSetting.APPEinstellungenPfadWaehlbar Then APPSetting.BestaetigungBeiPPStartMitBCOhneBestaetigungPalettenlauf = myXmlReader.ReadString()

                            Case "BestaetigungBeiPPStartManuellOhneBestaetigungEinfachlauf"
                                If Not APPSetting.APPEinstellungenPfadWaehlbar Then APPSetting.BestaetigungBeiPPStartManuellOhneBestaetigungEinfachlauf = myXmlReader.ReadString()

                            Case "BestaetigungBeiPPStartManuellOhneBestaetigungPalettenlauf"
                                ' On this branch, NachLadenVomProgrammZuVorrichtungWechseln,
                                ' ShowImageAfterLoadRoutine and
                                ' ZuletztVerwendeteVariablenwertFuerJedesProgrammVorschlagen are
                                ' not touched. They keep whatever they held before this call.
                                If Not APPSetting.APPEinstellungenPfadWaehlbar Then APPSetting.BestaetigungBeiPPStartManuellOhneBestaetigungPalettenlauf = myXmlReader.ReadString()

                        End Select

                    End If

                End While
                ' The reader is closed before the delete so its open handle on the file does not
                ' block Kill.
                myXmlReader.Close()

                ' After the delete, the next call takes the INI branch.
                Kill(APPSetting.FolderAlleUserEinstellungen & "PCDOI.xml")
            Else

                With APPSetting
                    ' The third argument differs per key: False for most of them, True for three,
                    ' 5 for the barcode display time and empty text for the password.
                    If Not .APPEinstellungenPfadWaehlbar Then .PCDMIS_AutoStart = IniRead("Einstellungen", "PCDMIS_AutoStart", False, .FolderAlleUserEinstellungen & "PCDOI.ini")
                    If Not .APPEinstellungenPfadWaehlbar Then .PCDMIS_Unsichtbar = IniRead("Einstellungen", "PCDMIS_Unsichtbar", False, .FolderAlleUserEinstellungen & "PCDOI.ini")
                    ' One of the three keys given True, along with BildBeiBCAnzeigen and
                    ' ZuletztVerwendeteVariablenwertFuerJedesProgrammVorschlagen.
                    If Not .APPEinstellungenPfadWaehlbar Then .BarCodeImmerWaehlbar = IniRead("Einstellungen", "BarCodeImmerWaehlbar", True, .FolderAlleUserEinstellungen & "PCDOI.ini")
                    ' The only numeric argument in this block. The result is assigned to
                    ' AnzeigeDauerBarcodeStart like the others.
                    If Not .APPEinstellungenPfadWaehlbar Then .AnzeigeDauerBarcodeStart = IniRead("Einstellungen", "AnzeigeDauerBarcodeStart", 5, .FolderAlleUserEinstellungen & "PCDOI.ini")
                    If Not .APPEinstellungenPfadWaehlbar Then .BildBeiBCAnzeigen = IniRead("Einstellungen", "BildBeiBCAnzeigen", True, .FolderAlleUserEinstellungen & "PCDOI.ini")
                    If Not .APPEinstellungenPfadWaehlbar Then .LogDateiSchreiben = IniRead("Einstellungen", "LogDateiSchreiben", False, .FolderAlleUserEinstellungen & "PCDOI.ini")
                    ' Read whatever the flag holds. The argument is empty text, and no Freigabe
                    ' check applies on this branch.
                    .EinstellungenPasswort = IniRead("Einstellungen", "EinstellungenPasswort", "", .FolderAlleUserEinstellungen & "PCDOI.ini")
                    ' Same key-to-property mapping as the writer: "MehrfaherLaufGesperrt" goes
                    ' into ProgrammAuswahlSperren.
                    If Not .APPEinstellungenPfadWaehlbar Then .ProgrammAuswahlSperren = IniRead("Einstellungen", "MehrfaherLaufGesperrt", False, .FolderAlleUserEinstellungen & "PCDOI.ini")
                    If Not .APPEinstellungenPfadWaehlbar Then .BestaetigungBeiPPStartMitBCOhneBestaetigungEinfachlauf = IniRead("Einstellungen", "BestaetigungBeiPPStartMitBCOhneBestaetigungEinfachlauf", False, .FolderAlleUserEinstellungen & "PCDOI.ini")
                    If Not .APPEinstellungenPfadWaehlbar Then .BestaetigungBeiPPStartMitBCOhneBestaetigungMehrfachlauf = IniRead("Einstellungen", "BestaetigungBeiPPStartMitBCOhneBestaetigung", False, .FolderAlleUserEinstellungen & "PCDOI.ini")
                    If Not .APPEinstellungenPfadWaehlbar Then .BestaetigungBeiPPStartMitBCOhneBestaetigungPalettenlauf = IniRead("Einstellungen", "BestaetigungBeiPPStartMitBCOhneBestaetigungPalettenlauf", False, .FolderAlleUserEinstellungen & "PCDOI.ini")
                    If Not .APPEinstellungenPfadWaehlbar Then .BestaetigungBeiPPStartManuellOhneBestaetigungEinfachlauf = IniRead("Einstellungen", "BestaetigungBeiPPStartManuellOhneBestaetigungEinfachlauf", False, .FolderAlleUserEinstellungen & "PCDOI.ini")
                    If Not .APPEinstellungenPfadWaehlbar Then .BestaetigungBeiPPStartManuellOhneBestaetigungPalettenlauf = IniRead("Einstellungen", "BestaetigungBeiPPStartManuellOhneBestaetigungPalettenlauf", False, .FolderAlleUserEinstellungen & "PCDOI.ini")
                    If Not .APPEinstellungenPfadWaehlbar Then .NachLadenVomProgrammZuVorrichtungWechseln = IniRead("Einstellungen", "NachLadenVomProgrammZuVorrichtungWechseln", False, .FolderAlleUserEinstellungen & "PCDOI.ini")
                    If Not .APPEinstellungenPfadWaehlbar Then .ShowImageAfterLoadRoutine = IniRead("Einstellungen", "ShowImageAfterLoadRoutine", False, .FolderAlleUserEinstellungen & "PCDOI.ini")
                    ' When the flag is False, this overwrites the value LesenEinstellungenLokal
                    ' has just read from RegKey for the same property.
                    If Not .APPEinstellungenPfadWaehlbar Then .ZuletztVerwendeteVariablenwertFuerJedesProgrammVorschlagen = IniRead("Einstellungen", "ZuletztVerwendeteVariablenwertFuerJedesProgrammVorschlagen", True, .FolderAlleUserEinstellungen & "PCDOI.ini")
                End With
            End If
        Catch ex As Exception
            ' Properties assigned before the failure keep their new values. The rest keep their
            ' old ones.
            WriteError(ex.StackTrace, True, True)
        End Try
    End Sub

    ''' <summary>
    ''' Reads each local setting through RegKey with a string default, so the stored text is
    ''' converted to the property's type on assignment. One Try covers every read, so a failure
    ''' stops all the reads after it.
    ''' </summary>
    Public Sub LesenEinstellungenLokal()
        Try
            With APPSetting
                ' The default is the text "10". As with every RegKey read here, the assignment
                ' converts the text to the property's type.
                .AnzahlDerZeilenDieBeimVarieblenInsProgrammSchreibenDurchsuchtWerdenObExistieren = RegKey("AnzahlDerZeilenDieBeimVarieblenInsProgrammSchreibenDurchsuchtWerdenObExistieren", "10")
                ' The default path is built from FolderAlleUserEinstellungen at the time of the
                ' call. For example, if that folder is "C:\X\", the default is
                ' "C:\X\BarcodeStartFile.txt".
                .BarcodeFileForReading = RegKey("BarcodeFileForReading", .FolderAlleUserEinstellungen & "BarcodeStartFile.txt")
                ' PfadBildEinzelllauf has no leading dot, so it is not an APPSetting member even
                ' though it sits inside the With block.
                PfadBildEinzelllauf = RegKey("PfadBildEinzelllauf", .FolderAlleUserEinstellungen)
                ' Booleans are stored as the text of Boolean.ToString, "True" or "False", and the
                ' defaults use the same form.
                .StartBarcodeReadingByHand = RegKey("StartBarcodeReadingByHand", True.ToString)
                .ReadBarcodeFromFile = RegKey("ReadBarcodeFromFile", False.ToString)
                ' Colours are stored as the signed ARGB integer in text. For example,
                ' Color.Red.ToArgb is &HFFFF0000, which is stored as "-65536".
                .FarbeMessen = Color.FromArgb(RegKey("FarbeMessen", Color.YellowGreen.ToArgb.ToString))
                .FarbeNichtMessen = Color.FromArgb(RegKey("FarbeNichtMessen", Color.Red.ToArgb.ToString))
                .FarbeInMessung = Color.FromArgb(RegKey("FarbeInMessung", Color.Orange.ToArgb.ToString))
                ' The key name differs from the property name, "FarbeGemessenEinzell" instead of
                ' "FarbeGemessen_IOEinzell". Renaming the key would lose values already saved.
                .FarbeGemessen_IOEinzell = Color.FromArgb(RegKey("FarbeGemessenEinzell", Color.GreenYellow.ToArgb.ToString))
                .FarbeGemessen_NIOEinzell = Color.FromArgb(RegKey("FarbeGemessen_NIOEinzell", Color.Red.ToArgb.ToString))
                .FarbeGemessen_CritEinzel = Color.FromArgb(RegKey("FarbeGemessen_CritEinzel", Color.Yellow.ToArgb.ToString))
                ' The key here is "FarbeGemessen", with no "_IO".
                .FarbeGemessen_IO = Color.FromArgb(RegKey("FarbeGemessen", Color.GreenYellow.ToArgb.ToString))
                .FarbeGemessen_NIO = Color.FromArgb(RegKey("FarbeGemessen_NIO", Color.Red.ToArgb.ToString))
                .FarbeGemessen_Crit = Color.FromArgb(RegKey("FarbeGemessen_Crit", Color.Yellow.ToArgb.ToString))
                ' These two colour swaps run only when SettingsMovedToPublic is set. They need an
                ' exact ARGB match. Both sides come from FromArgb, so the Color comparison is by
                ' value.
                If SettingsMovedToPublic = True Then
                    If .FarbeMessen = Color.FromArgb(Color.DarkGreen.ToArgb.ToString) Then .FarbeMessen = Color.FromArgb(Color.Turquoise.ToArgb.ToString)
                    If .FarbeInMessung = Color.FromArgb(Color.Yellow.ToArgb.ToString) Then .FarbeInMessung = Color.FromArgb(Color.Orange.ToArgb.ToString)
                End If
                .APPImmerVorne = RegKey("APPImmerVorne", False.ToString)
                .APP_Minimieren = RegKey("APP_Minimieren", False.ToString)
                .AufBarCodeFokusSetzen = RegKey("AufBarCodeFokusSetzen", False.ToString)
                .ProgrammkopieAnlegen = RegKey("ProgrammkopieAnlegen", False.ToString)
                ' Name_1 to Name_4 each default to the text "0".
                .Name_1 = RegKey("Name_1", 0.ToString)
                .Name_2 = RegKey("Name_2", 0.ToString)
                .Name_3 = RegKey("Name_3", 0.ToString)
                .Name_4 = RegKey("Name_4", 0.ToString)
                .ProgrammkopiePfadGesetzt = RegKey("ProgrammkopiePfadGesetzt", False.ToString)
                .ProgrammkopiePfad = RegKey("ProgrammkopiePfad", "")
                ' The delay before a barcode start defaults to the text "2".
                .VerzoegerungsZeitBeimBCStart = RegKey("VerzoegerungsZeitBeimBCStart", 2.ToString)
                .StartMitListeMehrfachlauf = RegKey("StartMitListeMehrfachlauf", True.ToString)
                .StartMitListePalettenlauf = RegKey("StartMitListePalettenlauf", True.ToString)
                .NachProgrammStartRemotePanelAktivierenEinfachlauf = RegKey("NachProgrammStartRemotePanelAktivierenEinfachlauf", True.ToString)
                .NachProgrammStartRemotePanelAktivierenMehrfachlauf = RegKey("NachProgrammStartRemotePanelAktivierenMehrfachlauf", True.ToString)
                .NachProgrammStartRemotePanelAktivierenPalettenlauf = RegKey("NachProgrammStartRemotePanelAktivierenPalettenlauf", True.ToString)
                .LetzteVariablenAutomatischUebernehmen = RegKey("LetzteVariablenAutomatischUebernehmen", False.ToString)
                ' This registry value is later replaced by the INI value when PCDOIINILesen takes
                ' its INI branch with APPEinstellungenPfadWaehlbar False.
                .ZuletztVerwendeteVariablenwertFuerJedesProgrammVorschlagen = RegKey("ZuletztVerwendeteVariablenwertFuerJedesProgrammVorschlagen", False.ToString)
                ' Each loaded-list path defaults to empty text, which is what a property with no
                ' stored list holds.
                .GeladeneListe.Einzellauf = RegKey("GeladeneListe.Einzellauf", "")
                .GeladeneListe.Mehrfachlauf.Messauftrag = RegKey("GeladeneListe.Mehrfachlauf.Messauftrag", "")
                .GeladeneListe.Mehrfachlauf.Liste = RegKey("GeladeneListe.Mehrfachlauf.Liste", "")
                .GeladeneListe.Palettenlauf = RegKey("GeladeneListe.Palettenlauf", "")
                ' The key for each Use flag has no ".Use" suffix, while the ListOfUsedMethod keys
                ' further down keep the full property path. Keep both forms as they are.
                .UseAddOns.UseAddOnStartOfOperatorInterface.Use = RegKey("UseAddOns.UseAddOnStartOfOperatorInterface", False.ToString)
                .UseAddOns.UseAddOnBeforeProgramStart.Use = RegKey("UseAddOns.UseAddOnBeforeProgramStart", False.ToString)
                .UseAddOns.UseAddOnBeforeProgramClose.Use = RegKey("UseAddOns.UseAddOnBeforeProgramClose", False.ToString)
                .UseAddOns.UseAddOnIfProgramClosed.Use = RegKey("UseAddOns.UseAddOnIfProgramClosed", False.ToString)
                .UseAddOns.UseAddOnAfterReceivedDataFromBarCodeReader.Use = RegKey("UseAddOns.UseAddOnAfterReceivedDataFromBarCodeReader", False.ToString)
                .UseAddOns.UseAddOnAfterReceivedDataFromBarCodeReaderForTextBox.Use = RegKey("UseAddOns.UseAddOnAfterReceivedDataFromBarCodeReaderForTextBox", False.ToString)
                .UseAddOns.UseAddOnAfterCreatingFileForSettingsByPalletRun.Use = RegKey("UseAddOns.UseAddOnAfterCreatingFileForSettingsByPalletRun", False.ToString)
                .UseAddOns.UseAddOnAfterPartProgramWasOpen.Use = RegKey("UseAddOns.UseAddOnAfterPartProgramWasOpen", False.ToString)
                .UseAddOns.UseAddOnAfterClosingOfPictureForm.Use = RegKey("UseAddOns.UseAddOnAfterClosingOfPictureForm", False.ToString)
                ' Both barcode status values default to False.
                .BarCodeStatus.ActivateLastStatus = RegKey("BarCodeStatus.ActivateLastStatus", False.ToString)
                .BarCodeStatus.LastStatus = RegKey("BarCodeStatus.LastStatus", False.ToString)
                ' Every hook defaults to calling the method "Main".
                .UseAddOns.UseAddOnStartOfOperatorInterface.ListOfUsedMethod = RegKey("UseAddOns.UseAddOnStartOfOperatorInterface.ListOfUsedMethod", "Main")
                .UseAddOns.UseAddOnBeforeProgramStart.ListOfUsedMethod = RegKey("UseAddOns.UseAddOnBeforeProgramStart.ListOfUsedMethod", "Main")
                .UseAddOns.UseAddOnBeforeProgramClose.ListOfUsedMethod = RegKey("UseAddOns.UseAddOnBeforeProgramClose.ListOfUsedMethod", "Main")
                .UseAddOns.UseAddOnIfProgramClosed.ListOfUsedMethod = RegKey("UseAddOns.UseAddOnIfProgramClosed.ListOfUsedMethod", "Main")

                .UseAddOns.UseAddOnAfterReceivedDataFromBarCodeReader.ListOfUsedMethod = RegKey("UseAddOns.UseAddOnAfterReceivedDataFromBarCodeReader.ListOfUsedMethod", "Main")
                .UseAddOns.UseAddOnAfterReceivedDataFromBarCodeReaderForTextBox.ListOfUsedMethod = RegKey("UseAddOns.UseAddOnAfterReceivedDataFromBarCodeReaderForTextBox.ListOfUsedMethod", "Main")
                .UseAddOns.UseAddOnAfterCreatingFileForSettingsByPalletRun.ListOfUsedMethod = RegKey("UseAddOns.UseAddOnAfterCreatingFileForSettingsByPalletRun.ListOfUsedMethod", "Main")
                .UseAddOns.UseAddOnAfterPartProgramWasOpen.ListOfUsedMethod = RegKey("UseAddOns.UseAddOnAfterPartProgramWasOpen.ListOfUsedMethod", "Main")
                .UseAddOns.UseAddOnAfterClosingOfPictureForm.ListOfUsedMethod = RegKey("UseAddOns.UseAddOnAfterClosingOfPictureForm.ListOfUsedMethod", "Main")
                ' This instance is used only to build the default text for UseOptions.
                Dim useObj As New ClsUse
                ' The default is the ClsUse options joined with commas. Once a value is stored, it
                ' replaces that list in full.
                .UseOptions = RegKey("UseOptions", String.Join(",", useObj.Options))
                ' The MultiplePallet keys have no prefix, and this key is "InitialDir" rather than
                ' "InitDir".
                .MultiplePallet.InitDir = RegKey("InitialDir", "")
                ' Enabled defaults to True. PresetDefinedStartOffset is the only other True
                ' default among the MultiplePallet keys.
                .MultiplePallet.Enabled = RegKey("Enabled", True.ToString)
                .MultiplePallet.UseAtStart = RegKey("UseAtStart", False.ToString)
                .MultiplePallet.UseDefinedStartOffset = RegKey("UseDefinedStartOffset", False.ToString)
                .MultiplePallet.PresetDefinedStartOffset = RegKey("PresetDefinedStartOffset", True.ToString)
                .MultiplePallet.IgnoreDefinedStartOffsetCount = RegKey("IgnoreDefinedStartOffsetCount", False.ToString)
            End With

            ' PCDOIINILesen runs whichever way this check goes. It makes its own XML-or-INI
            ' choice. Calling it after the registry reads is what lets file values override the
            ' registry values.
            If File.Exists(APPSetting.FolderAlleUserEinstellungen & "PCDOI.xml") = True Then
                Call PCDOIINILesen()
            Else
                Call PCDOIINILesen()
            End If

        Catch ex As Exception
            ' Only the stack trace is logged. Settings read before the failure keep their new
            ' values, and the rest keep whatever they held before.
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, True)
        End Try
    End Sub


End Module
