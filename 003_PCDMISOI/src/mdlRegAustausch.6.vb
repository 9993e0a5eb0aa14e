Imports System.IO
Imports System.Net.Sockets
Imports System.IO.Directory
Imports System.Net.Mail
Imports System.Xml.Serialization
Imports Newtonsoft.Json
Imports System.Security.Cryptography.X509Certificates
Imports System.Security.Cryptography
Partial Module mdlRegAustausch

    Private Sub PCDOIINISchreiben()
        Try
            With APPSetting
                If File.Exists(.FolderAlleUserEinstellungen & "PCDOI.ini") Then
                    Kill(.FolderAlleUserEinstellungen & "PCDOI.ini")
                End If


                If Not .APPEinstellungenPfadWaehlbar Then

                    IniWrite("Einstellungen", "Settings_mooved_to_public_folder", Application.ProductVersion.ToString, .FolderAlleUserEinstellungen & "PCDOI.ini")
                End If

                If Not .APPEinstellungenPfadWaehlbar Then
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

                IniWrite("Einstellungen", "EinstellungenPasswort", .EinstellungenPasswort, .FolderAlleUserEinstellungen & "PCDOI.ini")

                If Not .APPEinstellungenPfadWaehlbar Then
                    IniWrite("Einstellungen", "MehrfaherLaufGesperrt", .ProgrammAuswahlSperren, .FolderAlleUserEinstellungen & "PCDOI.ini")
                End If

                If Not .APPEinstellungenPfadWaehlbar Then
                    IniWrite("Einstellungen", "BestaetigungBeiPPStartMitBCOhneBestaetigungEinfachlauf", .BestaetigungBeiPPStartMitBCOhneBestaetigungEinfachlauf, .FolderAlleUserEinstellungen & "PCDOI.ini")
                End If

                If Not .APPEinstellungenPfadWaehlbar Then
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

            WriteError(ex.Message, True, True)
        Catch ex As System.Exception
            WriteError(ex.StackTrace, True, True)

        End Try
    End Sub

    Public Sub PCDOIINILesen()
        Try


            If IO.File.Exists(APPSetting.FolderAlleUserEinstellungen & "PCDOI.xml") Then


                Dim myXmlReader As Xml.XmlReader = Xml.XmlReader.Create(APPSetting.FolderAlleUserEinstellungen & "PCDOI.xml")
                myXmlReader.MoveToElement()


                While myXmlReader.Read
                    If myXmlReader.NodeType = Xml.XmlNodeType.Element Then

                        Select Case myXmlReader.Name
                            Case "PCDMIS_AutoStart"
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
                                If Freigabe = AlteFreigabe Then
                                    APPSetting.EinstellungenPasswort = myXmlReader.ReadString()
                                    AlteFreigabe = Freigabe
                                End If
                            Case "MehrfaherLaufGesperrt"
                                If Not APPSetting.APPEinstellungenPfadWaehlbar Then APPSetting.ProgrammAuswahlSperren = myXmlReader.ReadString()

                            Case "BestaetigungBeiPPStartMitBCOhneBestaetigungEinfachlauf"
                                If Not APPSetting.APPEinstellungenPfadWaehlbar Then APPSetting.BestaetigungBeiPPStartMitBCOhneBestaetigungEinfachlauf = myXmlReader.ReadString()

                            Case "BestaetigungBeiPPStartMitBCOhneBestaetigung"
                                If Not APPSetting.APPEinstellungenPfadWaehlbar Then APPSetting.BestaetigungBeiPPStartMitBCOhneBestaetigungMehrfachlauf = myXmlReader.ReadString()

                            Case "BestaetigungBeiPPStartMitBCOhneBestaetigungPalettenlauf"
                                If Not APPSetting.APPEinstellungenPfadWaehlbar Then APPSetting.BestaetigungBeiPPStartMitBCOhneBestaetigungPalettenlauf = myXmlReader.ReadString()

                            Case "BestaetigungBeiPPStartManuellOhneBestaetigungEinfachlauf"
                                If Not APPSetting.APPEinstellungenPfadWaehlbar Then APPSetting.BestaetigungBeiPPStartManuellOhneBestaetigungEinfachlauf = myXmlReader.ReadString()

                            Case "BestaetigungBeiPPStartManuellOhneBestaetigungPalettenlauf"
                                If Not APPSetting.APPEinstellungenPfadWaehlbar Then APPSetting.BestaetigungBeiPPStartManuellOhneBestaetigungPalettenlauf = myXmlReader.ReadString()

                        End Select

                    End If

                End While
                myXmlReader.Close()

                Kill(APPSetting.FolderAlleUserEinstellungen & "PCDOI.xml")
            Else

                With APPSetting
                    If Not .APPEinstellungenPfadWaehlbar Then .PCDMIS_AutoStart = IniRead("Einstellungen", "PCDMIS_AutoStart", False, .FolderAlleUserEinstellungen & "PCDOI.ini")
                    If Not .APPEinstellungenPfadWaehlbar Then .PCDMIS_Unsichtbar = IniRead("Einstellungen", "PCDMIS_Unsichtbar", False, .FolderAlleUserEinstellungen & "PCDOI.ini")
                    If Not .APPEinstellungenPfadWaehlbar Then .BarCodeImmerWaehlbar = IniRead("Einstellungen", "BarCodeImmerWaehlbar", True, .FolderAlleUserEinstellungen & "PCDOI.ini")
                    If Not .APPEinstellungenPfadWaehlbar Then .AnzeigeDauerBarcodeStart = IniRead("Einstellungen", "AnzeigeDauerBarcodeStart", 5, .FolderAlleUserEinstellungen & "PCDOI.ini")
                    If Not .APPEinstellungenPfadWaehlbar Then .BildBeiBCAnzeigen = IniRead("Einstellungen", "BildBeiBCAnzeigen", True, .FolderAlleUserEinstellungen & "PCDOI.ini")
                    If Not .APPEinstellungenPfadWaehlbar Then .LogDateiSchreiben = IniRead("Einstellungen", "LogDateiSchreiben", False, .FolderAlleUserEinstellungen & "PCDOI.ini")
                    .EinstellungenPasswort = IniRead("Einstellungen", "EinstellungenPasswort", "", .FolderAlleUserEinstellungen & "PCDOI.ini")
                    If Not .APPEinstellungenPfadWaehlbar Then .ProgrammAuswahlSperren = IniRead("Einstellungen", "MehrfaherLaufGesperrt", False, .FolderAlleUserEinstellungen & "PCDOI.ini")
                    If Not .APPEinstellungenPfadWaehlbar Then .BestaetigungBeiPPStartMitBCOhneBestaetigungEinfachlauf = IniRead("Einstellungen", "BestaetigungBeiPPStartMitBCOhneBestaetigungEinfachlauf", False, .FolderAlleUserEinstellungen & "PCDOI.ini")
                    If Not .APPEinstellungenPfadWaehlbar Then .BestaetigungBeiPPStartMitBCOhneBestaetigungMehrfachlauf = IniRead("Einstellungen", "BestaetigungBeiPPStartMitBCOhneBestaetigung", False, .FolderAlleUserEinstellungen & "PCDOI.ini")
                    If Not .APPEinstellungenPfadWaehlbar Then .BestaetigungBeiPPStartMitBCOhneBestaetigungPalettenlauf = IniRead("Einstellungen", "BestaetigungBeiPPStartMitBCOhneBestaetigungPalettenlauf", False, .FolderAlleUserEinstellungen & "PCDOI.ini")
                    If Not .APPEinstellungenPfadWaehlbar Then .BestaetigungBeiPPStartManuellOhneBestaetigungEinfachlauf = IniRead("Einstellungen", "BestaetigungBeiPPStartManuellOhneBestaetigungEinfachlauf", False, .FolderAlleUserEinstellungen & "PCDOI.ini")
                    If Not .APPEinstellungenPfadWaehlbar Then .BestaetigungBeiPPStartManuellOhneBestaetigungPalettenlauf = IniRead("Einstellungen", "BestaetigungBeiPPStartManuellOhneBestaetigungPalettenlauf", False, .FolderAlleUserEinstellungen & "PCDOI.ini")
                    If Not .APPEinstellungenPfadWaehlbar Then .NachLadenVomProgrammZuVorrichtungWechseln = IniRead("Einstellungen", "NachLadenVomProgrammZuVorrichtungWechseln", False, .FolderAlleUserEinstellungen & "PCDOI.ini")
                    If Not .APPEinstellungenPfadWaehlbar Then .ShowImageAfterLoadRoutine = IniRead("Einstellungen", "ShowImageAfterLoadRoutine", False, .FolderAlleUserEinstellungen & "PCDOI.ini")
                    If Not .APPEinstellungenPfadWaehlbar Then .ZuletztVerwendeteVariablenwertFuerJedesProgrammVorschlagen = IniRead("Einstellungen", "ZuletztVerwendeteVariablenwertFuerJedesProgrammVorschlagen", True, .FolderAlleUserEinstellungen & "PCDOI.ini")
                End With
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, True)
        End Try
    End Sub


End Module
