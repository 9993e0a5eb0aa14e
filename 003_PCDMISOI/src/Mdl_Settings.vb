Option Explicit On
Option Strict On

Imports PCDMIS_OI.MdlDeclarations

Module Mdl_Settings
    ''' <summary>
    ''' Reads the source flag and the settings folder from the registry, then loads the program's
    ''' variables, then the settings from the INI folder or the registry. Any exception ends the
    ''' read where it happened: fields already assigned keep their values, the stack trace is
    ''' reported, and the method returns normally.
    ''' </summary>
    Public Sub EinstellungenLesen()
        Dim UseOptionsRegKey As Boolean = True
        ' Frame 0 of a fresh stack trace is this method, so ProcName holds its own name; it is
        ' only used in the debug log lines.
        Dim ProcName As String = New Diagnostics.StackTrace().GetFrame(0).GetMethod().Name
        Try
            SubKey = "\Settings\"

            'APPSetting regkey
            APPSetting.APPEinstellungenPfadWaehlbar = CBool(RegKey("APPEinstellungenPfadWaehlbar", CStr(True))) 'kann geändert sein, dann nur für Variablen und definierte Speicherorte

            'Den Ini-Key mit dem Speicherpfad lesen.
            ' The user folder is normalised before it serves as the default, so with "C:\Data"
            ' both folders become "C:\Data\" if the registry had no value. An empty path stays empty.
            If APPSetting.FolderAlleUserEinstellungen.EndsWith("\") = False And APPSetting.FolderAlleUserEinstellungen <> "" Then APPSetting.FolderAlleUserEinstellungen += "\"
            APPSetting.FolderAlleEinstellungen = RegKey("FolderAlleEinstellungen", CStr(APPSetting.FolderAlleUserEinstellungen))
            ' Alle Variablen des Programms lesen
            LokaleVariableLesen()

            'Lesen der Einstellungen
            Select Case APPSetting.APPEinstellungenPfadWaehlbar
                ' UseOptionsRegKey is always True, so this case runs when the flag read above is
                ' True.
                Case UseOptionsRegKey
                    If IO.Directory.Exists(APPSetting.FolderAlleEinstellungen) = True Then
                        ReadSettingsFromIniFile()
                        OiIniLesen()
                    Else
                        SubKey = "\Settings\"
                        ReadSettingsFromRegistry()
                        ' When the INI folder is missing, the settings come from the registry and
                        ' the flag is cleared. Later saves and SaveLoadedList then also go to the
                        ' registry.
                        APPSetting.APPEinstellungenPfadWaehlbar = False
                    End If
                Case Else 'UseOptionsRegKey = False
                    ' SubKey is shared module state, so it is set again here. The registry read
                    ' then always uses the settings section, whatever earlier calls left in the
                    ' field.
                    SubKey = "\Settings\"
                    ReadSettingsFromRegistry()
            End Select
            EinstellungenAktuelleQuelle = APPSetting.APPEinstellungenPfadWaehlbar

            ' ORDNER PRÜFEN, Erst hier, da diese ODNER vom PC abhängig sind
            For Each Entry In {Listenpfad, PfadPPStarten, PfadBildEinzelllauf, PfadImportGUIMehrlauf, PfadPalettenlaufStarten, PfadImportGUIEinzelllauf, APPSetting.ProgrammkopiePfad, APPSetting.FolderAlleEinstellungen}
                If IO.Directory.Exists(Entry) = False Then 'Nicht vorhanden
                    With APPSetting
                    End With
                End If
            Next

            If DebugMode Then WriteLogFile($"PRC: {ProcName}; <EinstellungenLesen> = done", "EinstellungenLesen")
        Catch Ex As Exception
            If DebugMode Then WriteLogFile($"PRC: {ProcName}; <EinstellungenLesen> = FALSE", "EinstellungenLesen")
            WriteError(Ex.StackTrace, True, True)
        End Try
    End Sub

    ''' <summary>
    ''' Always stores the source flag, then the settings folder with a trailing backslash appended,
    ''' then the program variables. When iniReadOnly is True, nothing more is written and only
    ''' EinstellungenAktuelleQuelle is updated.
    ''' </summary>
    Public Sub EinstellungenSchreiben(Optional iniReadOnly As Boolean = False)
        Dim UseOptionsRegKey As Boolean = True
        Try
            'Die Hauptoptionen speichern
            SubKey = "\Settings\"
            SaveSetting(MainKey, SubKey, "APPEinstellungenPfadWaehlbar", CStr(APPSetting.APPEinstellungenPfadWaehlbar))
            If APPSetting.FolderAlleEinstellungen.EndsWith("\") = False Then APPSetting.FolderAlleEinstellungen += "\"
            SaveSetting(MainKey, SubKey, "FolderAlleEinstellungen", APPSetting.FolderAlleEinstellungen)

            'Die Variablen des Programms speichern
            LokaleVariableSpeichern()

            If iniReadOnly = False Then
                Dim SpeicherungsOK As Boolean = False

                Select Case APPSetting.APPEinstellungenPfadWaehlbar
                    Case UseOptionsRegKey
                        ' Compares the source used at the last save with the current flag. In this
                        ' branch the flag is True, so the test passes only if the previous save
                        ' also went to the INI folder. Otherwise the list is reloaded first with a
                        ' cleared filter, and the INI is written afterwards unless the application
                        ' is closing.
                        If EinstellungenAktuelleQuelle = APPSetting.APPEinstellungenPfadWaehlbar = True Then
                            WriteSettingsToIniFile()
                            SpeicherungsOK = True
                        Else
                            FilterKrit = ""
                            ListeWirdGeladen = True
                            SchaltflaecheEinzelllaufLaden()
                            ListeWirdGeladen = False
                        End If

                        If APP_WirdGeschlossen = False AndAlso SpeicherungsOK = False Then
                            WriteSettingsToIniFile()
                        End If
                    Case Else
                        ' In registry mode the settings are written under the same SubKey, and the
                        ' list is reloaded only while the application stays open.
                        WriteSettingsToRegistry(SubKey)
                        'Die Liste in der GRID-Liste neu auflisten
                        FilterKrit = ""
                        ListeWirdGeladen = True
                        If APP_WirdGeschlossen = False Then SchaltflaecheEinzelllaufLaden()
                        ListeWirdGeladen = False
                End Select
            End If

            'Erst nach dem Laden der Listen
            EinstellungenAktuelleQuelle = APPSetting.APPEinstellungenPfadWaehlbar

        Catch ex As Exception
            WriteError(ex.StackTrace, True, True)
        End Try
    End Sub
    ''' <summary>
    ''' Writes the list of the given run type to the store chosen by the current flag: the INI
    ''' folder when True, the registry when False. Errors are reported and not rethrown.
    ''' </summary>
    Public Sub SaveLoadedList(runType As String)
        Try
            If APPSetting.APPEinstellungenPfadWaehlbar Then
                SaveLoadedListToIniFile(runType)
            Else
                SaveLoadedListToRegistry(runType)
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, True)
        End Try
    End Sub
End Module
