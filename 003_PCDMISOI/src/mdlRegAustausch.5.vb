' Loads the application's persisted settings from the Visual Basic per-user registry store into
' module-level variables and the APPSetting, PictureSize, Lng and BarcodeSplitParameter objects.
' LokaleVariableLesen sets the shared SubKey first and then calls RegKey once per setting. RegKey
' reads a value under MainKey and SubKey, and on first use it writes the given default back so the
' key exists afterwards. Along the way the loader picks a language from the Windows install
' language if none is stored. It switches the local-program-copy option off when folder rights are
' lacking, and it fills the barcode split arrays only when the settings path is not selectable.
Partial Module mdlRegAustausch

    Public Sub LokaleVariableLesen()

        Try

            Dim Sprache As String

            ' RegKey reads the module-level SubKey, so it must be set before the first RegKey
            ' call; otherwise every key below would be read from and written to whatever section
            ' was last assigned.
            SubKey = "\Settings\"

            ' The path defaults to the all-users settings folder, which must therefore already be
            ' filled before this method runs.
            PfadPPStarten = RegKey("PfadPPStarten", APPSetting.FolderAlleUserEinstellungen)
            PfadImportGUIEinzelllauf = RegKey("PfadImportGUIEinzelllauf", APPSetting.FolderAlleUserEinstellungen)
            PfadImportGUIMehrlauf = RegKey("PfadImportGUIMehrlauf", APPSetting.FolderAlleUserEinstellungen)
            PfadPalettenlaufStarten = RegKey("PfadPalettenlaufStarten", APPSetting.FolderAlleUserEinstellungen)
            PfadBildEinzelllauf = RegKey("PfadBildEinzelllauf", APPSetting.FolderAlleUserEinstellungen)

            APPSetting.ProgrammeFilternNach = RegKey("ProgrammeFilternNach", "2")
            APPSetting.SpannplatzRichtung = RegKey("SpannplatzRichtung", "X")
            APPSetting.ReihenRichtung = RegKey("ReihenRichtung", "Y")
            ' RegKey takes and returns strings, so the number 2 is passed as "2" and the result is
            ' converted back on assignment. A stored text that does not convert throws into the
            ' outer Catch, and the remaining settings are then not read.
            APPSetting.SpannplatzRichtungAnzahlDerVersaetze = RegKey("SpannplatzRichtungAnzahlDerVersaetze", 2)
            APPSetting.ReihenRichtungAnzahlDerVersaetze = RegKey("ReihenRichtungAnzahlDerVersaetze", 2)
            APPSetting.SpannplatzRichtungOffset = RegKey("SpannplatzRichtungOffset", 100)
            APPSetting.ReihenRichtungOffset = RegKey("ReihenRichtungOffset", 100)

            APPSetting.AktuellerLaufPalette = RegKey("AktuellerLaufPalette", 1)
            ' The registry key name contains spaces and differs from the field name; renaming it
            ' would make existing stored values invisible and re-create the default 1.
            APPSetting.OffsetWertZumHochzaehlen = RegKey("Palettenlauf Offsetwert fuer Hochzaechlen", 1)
            APPSetting.TabRichtungVariablenPalettenlauf = RegKey("TabRichtungVariablenPalettenlauf", 0)
            ' Values below 1 are clamped in memory only, so a stored "0" or "-3" becomes 1 here
            ' while the registry keeps the old value.
            If APPSetting.AktuellerLaufPalette < 1 Then APPSetting.AktuellerLaufPalette = 1

            APPSetting.StartOffsetX = RegKey("StartOffsetX", 0)
            APPSetting.StartOffsetY = RegKey("StartOffsetY", 0)
            APPSetting.StartOffsetZ = RegKey("StartOffsetZ", 0)
            APPSetting.StartPlatz = RegKey("StartPlatz", 1)

            ' Window position and size default to 0,0 with 500 by 300 on first start.
            APPSetting.APP_Left = RegKey("APP_Left", 0)
            APPSetting.APP_Top = RegKey("APP_Top", 0)
            APPSetting.APP_Width = RegKey("APP_Width", 500)
            APPSetting.APP_Height = RegKey("APP_Height", 300)
            APPSetting.APP_WindowState = RegKey("APP_WindowState", 0)

            APPSetting.Lauftyp = RegKey("Lauftyp", "Einfachlauf")

            '----------------- Default Sprache des Betriebssystems ermitteln und als Parameter speichern ---------
            Lng.CurLanguage = RegKey("curSprache", "")
            'start of application Get language from Windows.
            If Lng.CurLanguage = "" Then
                'set the variable to refer to the shell's registry function.
                sh = CreateObject("WScript.Shell")
                ' The curSprache default is an empty string, and RegKey treats an empty value as
                ' missing, so this OS lookup runs on every start until some other code stores a
                ' language.
                Sprache = sh.regread("HKEY_LOCAL_MACHINE\SYSTEM\CurrentControlSet\Control\Nls\Language\InstallLanguage")
                ' InstallLanguage holds the Windows language ID as hex text, e.g. "0407" maps to
                ' German.
                Select Case Sprache
                    Case "0407"
                        Lng.CurLanguage = "German"
                    Case "0409"
                        Lng.CurLanguage = "English"
                    Case "040C"
                        Lng.CurLanguage = "French"
                    Case "0415"
                        Lng.CurLanguage = "Polish"
                    Case "0413"
                        Lng.CurLanguage = "Dutch"
                    ' The Spanish IDs are listed in both letter cases so either spelling of the
                    ' hex digits matches.
                    Case "0c0a", "040a", "0C0A", "040A"
                        Lng.CurLanguage = "Spanish"
                    ' Any ID not listed, including the empty string, falls back to English.
                    Case Else
                        Lng.CurLanguage = "English"
                End Select
            End If
            ' Stored values may use the German language names; they are mapped to the English
            ' names used elsewhere, e.g. "Franzoesisch" becomes "French". Any value not listed
            ' stays as stored.
            If Lng.CurLanguage.Equals("Deutsch") Then
                Lng.CurLanguage = "German"
            ElseIf Lng.CurLanguage.Equals("Franzoesisch") Then
                Lng.CurLanguage = "French"
            ElseIf Lng.CurLanguage.Equals("Polnisch") Then
                Lng.CurLanguage = "Polish"
            ElseIf Lng.CurLanguage.Equals("Niederlaendisch") Then
                Lng.CurLanguage = "Dutch"
            ElseIf Lng.CurLanguage.Equals("Spanisch") Then
                Lng.CurLanguage = "Spanish"
            End If

            Listenpfad = RegKey("Listenpfad", "")

            'Sizre of pictures auf Maske einstellen
            PictureSize.Mehrfachlauf.Breite = RegKey("Mehrfachlauf.Breite", 150)
            PictureSize.Mehrfachlauf.Hoehe = RegKey("Mehrfachlauf.Hoehe", 100)
            PictureSize.Einzellauf.Breite = RegKey("Einzellauf.Breite", 150)
            PictureSize.Einzellauf.Hoehe = RegKey("Einzellauf.Hoehe", 100)
            PictureSize.Palettenlauf.Breite = RegKey("Palettenlauf.Breite", 150)
            PictureSize.Palettenlauf.Hoehe = RegKey("Palettenlauf.Hoehe", 100)

            APPSetting.SaveCloseProgramOptionEverytime = RegKey("SaveCloseProgramOptionEverytime", True)
            APPSetting.ProgrammAmEndeSchliessen = RegKey("ProgrammAmEndeSchliessen", True)
            APPSetting.VariableCurRunImPPAktuallisieren = RegKey("VariableCurRunImPPAktuallisieren", False)
            APPSetting.KommentarVariableAktuallisieren = RegKey("KommentarVariableAktuallisieren", False)
            ' The key name "StartMitBareCode" differs from the field name and must be kept as is
            ' to find existing values.
            APPSetting.StartMitBarCodeActiv = RegKey("StartMitBareCode", False)
            ' The field WarnGrenze is stored under the key "WarningLimit".
            APPSetting.WarnGrenze = RegKey("WarningLimit", "")
            APPSetting.ShutDownCounter = RegKey("ShutDownCounter", 0)
            APPSetting.WaitTimeOnStartPCDMIS = RegKey("WaitTimeOnStartPCDMIS", 5)
            APPSetting.CancelTraceName = RegKey("CancelTraceName", "")

            APPSetting.MessungMitLokalerProgrammKopie = RegKey("MessungMitLokalerProgrammKopie", False)
            APPSetting.ProgrammDefaultPath = RegKey("ProgrammDefaultPath", APPSetting.FolderAlleUserEinstellungen)

            ' "..." is the default text for an unset application name.
            APPSetting.RunExternalApplication.AplicationFullName = RegKey("RunExternalApplication.AplicationFullName", "...")
            APPSetting.RunExternalApplication.Run = RegKey("RunExternalApplication.Run", False)

            'überprüfen ob die Rechte vorhanden
            If APPSetting.MessungMitLokalerProgrammKopie Then
                Dim Rights As Boolean = False
                ' Three rights are checked in order (FileCopy, then FileRead, then FileWrite),
                ' each with a new UserAccessRights instance for the program default path; the
                ' first missing right stops the chain.
                Dim oUserAccessRights As Engine.UserAccessRights = New Engine.UserAccessRights(APPSetting.ProgrammDefaultPath)
                Rights = oUserAccessRights.DirectoryPermissionsExist(APPSetting.FolderAlleUserEinstellungen, APPSetting.ProgrammDefaultPath, "FileCopy", Nothing)
                If Rights Then
                    oUserAccessRights = New Engine.UserAccessRights(APPSetting.ProgrammDefaultPath)
                    Rights = oUserAccessRights.DirectoryPermissionsExist(APPSetting.FolderAlleUserEinstellungen, APPSetting.ProgrammDefaultPath, "FileRead", Nothing)
                    If Rights Then
                        oUserAccessRights = New Engine.UserAccessRights(APPSetting.ProgrammDefaultPath)
                        Rights = oUserAccessRights.DirectoryPermissionsExist(APPSetting.FolderAlleUserEinstellungen, APPSetting.ProgrammDefaultPath, "FileWrite", Nothing)
                        If Rights Then
                        Else
                            ' Turning the option off is not saved, so the registry still says True
                            ' and the check repeats on the next start.
                            APPSetting.MessungMitLokalerProgrammKopie = False
                        End If
                    Else
                        APPSetting.MessungMitLokalerProgrammKopie = False
                    End If
                Else
                    APPSetting.MessungMitLokalerProgrammKopie = False
                End If
            End If

            APPSetting.UebergebenImEinzelllauf = RegKey("UebergebenImEinzelllauf", False)
            APPSetting.UebergebenImMehrfachlauf = RegKey("UebergebenImMehrfachlauf", False)
            ' Unlike single and multiple runs, passing values on pallet runs defaults to enabled.
            APPSetting.UebergebenImPalettenlauf = RegKey("UebergebenImPalettenlauf", True)

            APPSetting.LoadDefaultValuesPallet = RegKey("LoadDefaultValuesPallet", False)

            APPSetting.KurzberichtAnzeigen = RegKey("KurzberichtAnzeigen", False)
            APPSetting.ProgrammMitDoppelklickStarten = RegKey("ProgrammMitDoppelklickStarten", False)
            APPSetting.BarcodeNichtSplitten = RegKey("BarcodeNichtSplitten", True)
            APPSetting.StartProgrammNameEinfachlauf = RegKey("StartProgrammNameEinfachlauf", "...")
            APPSetting.NachEinscannenImmerEinProgrammStartenEinfachlauf = RegKey("NachEinscannenImmerEinProgrammStartenEinfachlauf", False)

            APPSetting.StartProgrammNamePalettenlauf = RegKey("StartProgrammNamePalettenlauf", "...")
            APPSetting.NachEinscannenImmerEinProgrammStartenPalettenlauf = RegKey("NachEinscannenImmerEinProgrammStartenPalettenlauf", False)

            APPSetting.ParameterEingabemoeglichkeitBeiPalettenlaufSperren = RegKey("ParameterEingabemoeglichkeitBeiPalettenlaufSperren", False)
            APPSetting.ShowClampingNumber = RegKey("ShowClampingNumber", False)
            ' The clamping number size defaults to 52.
            APPSetting.ClampingNumSize = RegKey("ClampingNumSize", 52)
            APPSetting.OriginAfterAbortMulti = RegKey("OriginAfterAbortMulti", False)
            APPSetting.OriginAfterAbortPallet = RegKey("OriginAfterAbortPallet", False)

            ' On first start all three abort choices are offered for both multiple and pallet
            ' runs.
            APPSetting.AbortOptionsMulti.Restart = RegKey("AbortOptionsMulti.Restart", True)
            APPSetting.AbortOptionsMulti.NextMR = RegKey("AbortOptionsMulti.NextMR", True)
            APPSetting.AbortOptionsMulti.Abort = RegKey("AbortOptionsMulti.Abort", True)
            APPSetting.AbortOptionsPallet.Restart = RegKey("AbortOptionsPallet.Restart", True)
            APPSetting.AbortOptionsPallet.NextMR = RegKey("AbortOptionsPallet.NextMR", True)
            APPSetting.AbortOptionsPallet.Abort = RegKey("AbortOptionsPallet.Abort", True)

            APPSetting.IgnorePcdMsg.MoveWristMulti = RegKey("IgnoreMsgMoveWristMulti", False)
            APPSetting.IgnorePcdMsg.MoveWristPallet = RegKey("IgnoreMsgMoveWristPallet", False)

            'wird sonst aus trennen.xml ausgelesen
            If Not APPSetting.APPEinstellungenPfadWaehlbar Then
                With BarcodeSplitParameter
                    .MusterType = RegKey("BarcodeSplitParameter.MusterType", 0)
                    .TrennString = RegKey("BarcodeSplitParameter.TrennString", "-")

                    ' The count drives the sizes of all four arrays below, and each array element
                    ' has its own key ending in "_" plus its index.
                    .VariablenAnzahl = RegKey("BarcodeSplitParameter.VariablenAnzahl", 0)

                    ' With a count of 3 the arrays get indices 0 to 2 and keys "..._0" to "..._2".
                    ' With a count of 0, ReDim to -1 gives an empty array and the loops do not
                    ' run.
                    ReDim .VariablenIDs(.VariablenAnzahl - 1)
                    For i As Integer = 0 To .VariablenAnzahl - 1
                        .VariablenIDs(i) = RegKey("BarcodeSplitParameter.VariablenIDs_" & i, "")
                    Next i

                    ReDim .VariablenNummern(.VariablenAnzahl - 1)
                    For i As Integer = 0 To .VariablenAnzahl - 1
                        .VariablenNummern(i) = RegKey("BarcodeSplitParameter.VariablenNummern_" & i, "")
                    Next i

                    ReDim .AbschnittsLaenge(.VariablenAnzahl - 1)
                    For i As Integer = 0 To .VariablenAnzahl - 1
                        ' Lengths and starts default to an empty string; converting "" to a number
                        ' throws, which ends the method through the outer Catch.
                        .AbschnittsLaenge(i) = RegKey("BarcodeSplitParameter.AbschnittsLaenge_" & i, "")
                    Next i

                    ReDim .AbschnittStart(.VariablenAnzahl - 1)
                    For i As Integer = 0 To .VariablenAnzahl - 1
                        .AbschnittStart(i) = RegKey("BarcodeSplitParameter.AbschnittStart_" & i, "")
                    Next i
                End With
            End If

        Catch ex As Exception
            ' Settings already read keep their new values, and those after the failing step keep
            ' their previous values.
            WriteError(ex.StackTrace, True, True)
        End Try

    End Sub

    ''' <summary>
    ''' An existing non-empty value is returned unchanged. A missing or empty value is replaced by
    ''' defaultValue, which is also written to the registry, so a setting stored as empty can never
    ''' stay empty.
    ''' </summary>
    Public Function RegKey(key As String, defaultValue As String) As String

        Try
            Dim Result As String

            Result = GetSetting(MainKey, SubKey, key, "")
            If Not String.IsNullOrEmpty(Result) Then Return Result

            ' Writing the default makes the key visible and editable in the registry after the
            ' first start; later calls then return the stored text.
            SaveSetting(MainKey, SubKey, key, defaultValue)
            Return defaultValue

        Catch ex As System.UnauthorizedAccessException
            ' Missing registry rights log only the message, while other exceptions log the stack
            ' trace and, in debug mode, the key and default as well.
            WriteError(ex.Message, True, True)
        Catch ex As Exception
            If DebugMode = True Then WriteLogFile($"PRC RegKey: Key = {key}, defaultValue = {defaultValue}", NameOf(RegKey))
            WriteError(ex.StackTrace, True, True)
        End Try

        ' Reached only after an exception; callers then get an empty string instead of the
        ' default.
        Return ""

    End Function
End Module
