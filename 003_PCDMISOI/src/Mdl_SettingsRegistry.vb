Imports System.ComponentModel
Imports System.Drawing
Imports System.IO


''' <summary>
''' Every read and write goes through VB's GetSetting and SaveSetting, with MainKey as the
''' application name and the module-level SubKey as the section. Because RegKey reads that shared
''' SubKey, whichever method assigned it last decides which section a later RegKey call reads from
''' and writes its defaults to.
''' </summary>
Module Mdl_SettingsRegistry

#Region "Registry"

#Region "Lokal Variable"

    ''' <summary>
    ''' Loads the run-mode, pallet, window, language, picture-size and barcode-split values into the
    ''' shared globals and APPSetting, one RegKey call each. Any key that is missing gets its
    ''' default written back as it is read. A single Try wraps the whole sequence, so the first
    ''' exception stops the read. Every setting after that point keeps whatever value it held before
    ''' the call.
    ''' </summary>
    Public Sub LokaleVariableLesen()
        Try

            ' RegKey takes its section from this module-level field and not from a parameter, so
            ' it must be assigned before the first RegKey call. RichtungenPalettenlaufSpeichern
            ' sets the same section.
            SubKey = "\Settings\"

            ' The text colours of a released (dark yellow) and a locked (light green) list row.
            APPSetting.FarbeFrei = Drawing.Color.DarkGoldenrod
            APPSetting.FarbeGesperrt = Drawing.Color.LightGreen

            ' All five start and import paths fall back to the all-user settings folder when the
            ' key is absent or empty.
            PfadPPStarten = RegKey("PfadPPStarten", APPSetting.FolderAlleUserEinstellungen)
            PfadImportGUIEinzelllauf = RegKey("PfadImportGUIEinzelllauf", APPSetting.FolderAlleUserEinstellungen)
            PfadImportGUIMehrlauf = RegKey("PfadImportGUIMehrlauf", APPSetting.FolderAlleUserEinstellungen)
            PfadPalettenlaufStarten = RegKey("PfadPalettenlaufStarten", APPSetting.FolderAlleUserEinstellungen)
            PfadBildEinzelllauf = RegKey("PfadBildEinzelllauf", APPSetting.FolderAlleUserEinstellungen)
            ' The default is passed as the string "2". The stored text is assigned to
            ' ProgrammeFilternNach as read.
            APPSetting.ProgrammeFilternNach = RegKey("ProgrammeFilternNach", "2")


            ' Directions are stored as plain letters. LokaleVariableSpeichern and
            ' RichtungenPalettenlaufSpeichern write them back under the same value names.
            APPSetting.SpannplatzRichtung = RegKey("SpannplatzRichtung", "X") 'X Default
            APPSetting.ReihenRichtung = RegKey("ReihenRichtung", "Y") 'Y Default
            ' The Integer default is turned into the String parameter "2" on the call. The
            ' returned string is then converted back to the field's type on assignment. With no
            ' stored value, RegKey writes "2", returns "2", and the field receives 2.
            APPSetting.SpannplatzRichtungAnzahlDerVersaetze = RegKey("SpannplatzRichtungAnzahlDerVersaetze", 2) 'Default Value = 2
            APPSetting.ReihenRichtungAnzahlDerVersaetze = RegKey("ReihenRichtungAnzahlDerVersaetze", 2) 'Default Value = 2
            APPSetting.SpannplatzRichtungOffset = RegKey("SpannplatzRichtungOffset", 100) 'Default Value = 100
            APPSetting.ReihenRichtungOffset = RegKey("ReihenRichtungOffset", 100) 'Default Value = 100
            APPSetting.AktuellerLaufPalette = RegKey("AktuellerLaufPalette", 1) 'Default Value = 1
            ' This value name contains spaces and differs from the field name. Any code that saves
            ' this field must use the exact same text, as LokaleVariableSpeichern does.
            APPSetting.OffsetWertZumHochzaehlen = RegKey("Palettenlauf Offsetwert fuer Hochzaechlen", 1)
            APPSetting.TabRichtungVariablenPalettenlauf = RegKey("TabRichtungVariablenPalettenlauf", 0)


            ' The current pallet run is clamped to at least 1. A stored 0 or -3 both become 1
            ' here. The registry still holds the old value until LokaleVariableSpeichern writes
            ' this field back.
            If APPSetting.AktuellerLaufPalette < 1 Then
                APPSetting.AktuellerLaufPalette = 1
            End If
            ' The start offsets default to 0 on every axis, and the start place defaults to 1.
            APPSetting.StartOffsetX = RegKey("StartOffsetX", 0)
            APPSetting.StartOffsetY = RegKey("StartOffsetY", 0)
            APPSetting.StartOffsetZ = RegKey("StartOffsetZ", 0)
            APPSetting.StartPlatz = RegKey("StartPlatz", 1)
            ' The window defaults are position 0,0 and size 500 x 300. The window state 0 matches
            ' FormWindowState.Normal.
            APPSetting.APP_Left = RegKey("APP_Left", 0)
            APPSetting.APP_Top = RegKey("APP_Top", 0)
            APPSetting.APP_Width = RegKey("APP_Width", 500)
            APPSetting.APP_Height = RegKey("APP_Height", 300)
            APPSetting.APP_WindowState = RegKey("APP_WindowState", 0)
            APPSetting.Lauftyp = RegKey("Lauftyp", "Einfachlauf")
            ' The default here is empty, so a first start stores "" and the block below detects a
            ' language. An empty stored value is treated as missing on every later call as well.
            Lng.CurLanguage = RegKey("curSprache", "")
            If String.IsNullOrEmpty(Lng.CurLanguage) Then

                ' The code uses late-bound WScript.Shell to read the InstallLanguage value under
                ' HKLM. If that read throws, the outer Catch ends the method, and every setting
                ' from Listenpfad onward is left unread.
                sh = CreateObject("WScript.Shell")
                ' The registry value is matched as text against the codes in the Case labels. Any
                ' code not listed falls through to English.
                Select Case CStr(sh.regread("HKEY_LOCAL_MACHINE\SYSTEM\CurrentControlSet\Control\Nls\Language\InstallLanguage"))
                    Case "0407" 'Deutsch
                        Lng.CurLanguage = "German"
                    Case "0409" 'English
                        Lng.CurLanguage = "English"
                    Case "040C" 'Franzoesisch
                        Lng.CurLanguage = "French"
                    Case "0415" 'Polnisch
                        Lng.CurLanguage = "Polish"
                    Case "0413" 'Niederlaendisch
                        Lng.CurLanguage = "Dutch"
                    Case "0c0a", "040a", "0C0A", "040A" 'Spanisch
                        Lng.CurLanguage = "Spanish"
                    Case Else 'Bei unbekannter Sprache, wird Englisch als Default, verwendet.
                        Lng.CurLanguage = "English"
                End Select
            End If
            'Kompatibilität zu vorherigen Versionen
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
            ' Listenpfad has an empty default, which RegKey writes back on every call until a
            ' non-empty path is saved.
            Listenpfad = RegKey("Listenpfad", "")

            ' Each run type has its own picture size, 150 wide by 100 high by default.
            ' LokaleVariableSpeichern writes these sizes back with CStr.
            PictureSize.Mehrfachlauf.Breite = RegKey("Mehrfachlauf.Breite", 150)
            PictureSize.Mehrfachlauf.Hoehe = RegKey("Mehrfachlauf.Hoehe", 100)
            PictureSize.Einzellauf.Breite = RegKey("Einzellauf.Breite", 150)
            PictureSize.Einzellauf.Hoehe = RegKey("Einzellauf.Hoehe", 100)
            PictureSize.Palettenlauf.Breite = RegKey("Palettenlauf.Breite", 150)
            PictureSize.Palettenlauf.Hoehe = RegKey("Palettenlauf.Hoehe", 100)

            ' The Boolean defaults are passed as the strings "True" or "False".
            ' LokaleVariableSpeichern saves them with CStr, which produces the same text, so
            ' CBool-style conversion on assignment round-trips.
            APPSetting.SaveCloseProgramOptionEverytime = RegKey("SaveCloseProgramOptionEverytime", True) 'bool , default true
            APPSetting.ProgrammAmEndeSchliessen = RegKey("ProgrammAmEndeSchliessen", True) 'bool, default True
            APPSetting.VariableCurRunImPPAktuallisieren = RegKey("VariableCurRunImPPAktuallisieren", False) 'bool, default False
            APPSetting.KommentarVariableAktuallisieren = RegKey("KommentarVariableAktuallisieren", False) 'bool, default False

            ' The value name "StartMitBareCode" differs in spelling from the field
            ' StartMitBarCodeActiv. The save at the same value name keeps the two in step.
            APPSetting.StartMitBarCodeActiv = RegKey("StartMitBareCode", False)

            ' WarnGrenze is stored under "WarningLimit". Both LokaleVariableSpeichern and
            ' WriteSettingsToRegistry write it under that name, the latter into whatever section
            ' it is given.
            APPSetting.WarnGrenze = RegKey("WarningLimit", "")
            APPSetting.ShutDownCounter = RegKey("ShutDownCounter", 0)
            APPSetting.WaitTimeOnStartPCDMIS = RegKey("WaitTimeOnStartPCDMIS", 5)
            APPSetting.CancelTraceName = RegKey("CancelTraceName", "")
            APPSetting.MessungMitLokalerProgrammKopie = RegKey("MessungMitLokalerProgrammKopie", False) 'bool, default False
            ' ProgrammDefaultPath has to be read before the permission check below, because that
            ' check tests this folder.
            APPSetting.ProgrammDefaultPath = RegKey("ProgrammDefaultPath", APPSetting.FolderAlleUserEinstellungen)
            APPSetting.RunExternalApplication.AplicationFullName = RegKey("RunExternalApplication.AplicationFullName", "...")
            APPSetting.RunExternalApplication.Run = RegKey("RunExternalApplication.Run", False)
            ' The local-copy option only stays on when copy, read and write are all granted on
            ' ProgrammDefaultPath. OrElse stops at the first failed check. The reset to False
            ' happens only in memory, and it reaches the registry on the next
            ' LokaleVariableSpeichern.
            If APPSetting.MessungMitLokalerProgrammKopie AndAlso _
                    (Not UserPermission(APPSetting.ProgrammDefaultPath, "FileCopy", 5000) OrElse
                    Not UserPermission(APPSetting.ProgrammDefaultPath, "FileRead", 5000) OrElse
                    Not UserPermission(APPSetting.ProgrammDefaultPath, "FileWrite", 5000)) Then
                APPSetting.MessungMitLokalerProgrammKopie = False
            End If

            APPSetting.UebergebenImEinzelllauf = RegKey("UebergebenImEinzelllauf", False)
            APPSetting.UebergebenImMehrfachlauf = RegKey("UebergebenImMehrfachlauf", False)
            ' Passing to the pallet run defaults to True, unlike the single and multiple runs.
            APPSetting.UebergebenImPalettenlauf = RegKey("UebergebenImPalettenlauf", True)
            APPSetting.LoadDefaultValuesPallet = RegKey("LoadDefaultValuesPallet", False) 'Default Value = False
            APPSetting.KurzberichtAnzeigen = RegKey("KurzberichtAnzeigen", False)
            APPSetting.ProgrammMitDoppelklickStarten = RegKey("ProgrammMitDoppelklickStarten", False)
            ' BarcodeNichtSplitten defaults to True.
            APPSetting.BarcodeNichtSplitten = RegKey("BarcodeNichtSplitten", True)

            APPSetting.StartProgrammNameEinfachlauf = RegKey("StartProgrammNameEinfachlauf", "...")
            APPSetting.NachEinscannenImmerEinProgrammStartenEinfachlauf = RegKey("NachEinscannenImmerEinProgrammStartenEinfachlauf", False)

            APPSetting.StartProgrammNamePalettenlauf = RegKey("StartProgrammNamePalettenlauf", "...")
            APPSetting.NachEinscannenImmerEinProgrammStartenPalettenlauf = RegKey("NachEinscannenImmerEinProgrammStartenPalettenlauf", False)

            APPSetting.ParameterEingabemoeglichkeitBeiPalettenlaufSperren = RegKey("ParameterEingabemoeglichkeitBeiPalettenlaufSperren", False) 'Default Value = False
            APPSetting.ShowClampingNumber = RegKey("ShowClampingNumber", False) 'Default Value = False
            APPSetting.ClampingNumSize = RegKey("ClampingNumSize", 52) 'Default Value = 52
            APPSetting.OriginAfterAbortMulti = RegKey("OriginAfterAbortMulti", False) 'Default Value = false
            APPSetting.OriginAfterAbortPallet = RegKey("OriginAfterAbortPallet", False) 'Default Value = false
            ' All three abort choices, for both the multiple and the pallet run, default to True.
            APPSetting.AbortOptionsMulti.Restart = RegKey("AbortOptionsMulti.Restart", True)
            APPSetting.AbortOptionsMulti.NextMR = RegKey("AbortOptionsMulti.NextMR", True)
            APPSetting.AbortOptionsMulti.Abort = RegKey("AbortOptionsMulti.Abort", True)
            APPSetting.AbortOptionsPallet.Restart = RegKey("AbortOptionsPallet.Restart", True)
            APPSetting.AbortOptionsPallet.NextMR = RegKey("AbortOptionsPallet.NextMR", True)
            APPSetting.AbortOptionsPallet.Abort = RegKey("AbortOptionsPallet.Abort", True)

            ' These value names drop the IgnorePcdMsg prefix of the field path. The save uses the
            ' same shortened names.
            APPSetting.IgnorePcdMsg.MoveWristMulti = RegKey("IgnoreMsgMoveWristMulti", False) 'Default Value = false
            APPSetting.IgnorePcdMsg.MoveWristPallet = RegKey("IgnoreMsgMoveWristPallet", False) 'Default Value = false

            ' The split pattern is only loaded when APPEinstellungenPfadWaehlbar is False. This
            ' method never reads that flag from the registry, so its value must already be set
            ' before the call.
            If Not APPSetting.APPEinstellungenPfadWaehlbar Then
                With BarcodeSplitParameter
                    ' VariablenAnzahl fixes the length of all four arrays. With 3 it reads the
                    ' keys _0, _1 and _2 for each array.
                    .MusterType = RegKey("BarcodeSplitParameter.MusterType", 0)
                    .TrennString = RegKey("BarcodeSplitParameter.TrennString", "-")
                    .VariablenAnzahl = RegKey("BarcodeSplitParameter.VariablenAnzahl", 0)
                    ' ReDim to VariablenAnzahl - 1 gives each array exactly VariablenAnzahl slots.
                    ' With the default 0 the bound is -1, which yields empty arrays, and the For
                    ' loops run zero times.
                    ReDim .VariablenIDs(.VariablenAnzahl - 1)
                    For i = 0 To .VariablenAnzahl - 1
                        ' An entry stored as "" comes back as the default "", so a cleared slot
                        ' stays empty.
                        .VariablenIDs(i) = RegKey("BarcodeSplitParameter.VariablenIDs_" & CStr(i), "")
                    Next
                    ReDim .VariablenNummern(.VariablenAnzahl - 1)
                    For i = 0 To .VariablenAnzahl - 1
                        .VariablenNummern(i) = RegKey("BarcodeSplitParameter.VariablenNummern_" & CStr(i), "")
                    Next
                    ReDim .AbschnittsLaenge(.VariablenAnzahl - 1)
                    For i = 0 To .VariablenAnzahl - 1
                        .AbschnittsLaenge(i) = RegKey("BarcodeSplitParameter.AbschnittsLaenge_" & CStr(i), "")
                    Next
                    ReDim .AbschnittStart(.VariablenAnzahl - 1)
                    For i = 0 To .VariablenAnzahl - 1
                        .AbschnittStart(i) = RegKey("BarcodeSplitParameter.AbschnittStart_" & CStr(i), "")
                    Next
                End With
            End If

        Catch ex As Exception
            ' Only the stack trace is logged here. The values assigned before the failure remain
            ' in place.
            WriteError(ex.StackTrace, True, True)
        End Try

    End Sub

    ''' <summary>
    ''' Writes the state read by LokaleVariableLesen back to the Settings section, together with
    ''' APPEinstellungenPfadWaehlbar. Values are converted with CStr so that Booleans become "True"
    ''' or "False" and numbers become their digits, which RegKey returns unchanged on the next read.
    ''' As in the read, one exception aborts all the writes after it.
    ''' </summary>
    Public Sub LokaleVariableSpeichern()

        ' Frame 0 is this method itself, so sSubName holds its own name, which the debug log below
        ' uses.
        Dim sSubName As String = (New System.Diagnostics.StackTrace()).GetFrame(0).GetMethod().Name
        Try
            ' The section is reset here because an earlier WriteSettingsToRegistry or RegKey
            ' caller may have left SubKey on a different section.
            SubKey = "\Settings\"
            SaveSetting(MainKey, SubKey, "PfadPPStarten", PfadPPStarten)
            SaveSetting(MainKey, SubKey, "PfadImportGUIEinzelllauf", PfadImportGUIEinzelllauf)
            SaveSetting(MainKey, SubKey, "PfadImportGUIMehrlauf", PfadImportGUIMehrlauf)
            SaveSetting(MainKey, SubKey, "PfadPalettenlaufStarten", PfadPalettenlaufStarten)
            SaveSetting(MainKey, SubKey, "PfadBildEinzelllauf", PfadBildEinzelllauf)

            SaveSetting(MainKey, SubKey, "Mehrfachlauf.Breite", CStr(PictureSize.Mehrfachlauf.Breite))
            SaveSetting(MainKey, SubKey, "Mehrfachlauf.Hoehe", CStr(PictureSize.Mehrfachlauf.Hoehe))

            SaveSetting(MainKey, SubKey, "Einzellauf.Breite", CStr(PictureSize.Einzellauf.Breite))
            SaveSetting(MainKey, SubKey, "Einzellauf.Hoehe", CStr(PictureSize.Einzellauf.Hoehe))

            SaveSetting(MainKey, SubKey, "Palettenlauf.Breite", CStr(PictureSize.Palettenlauf.Breite))
            SaveSetting(MainKey, SubKey, "Palettenlauf.Hoehe", CStr(PictureSize.Palettenlauf.Hoehe))

            ' The value names "Reihenrichtung", "ReihenrichtungAnzahlDerVersaetze" and
            ' "ReihenrichtungOffset" differ only in case from the names read in
            ' LokaleVariableLesen. Registry value names are case-insensitive, so both refer to the
            ' same values.
            SaveSetting(MainKey, SubKey, "SpannplatzRichtung", APPSetting.SpannplatzRichtung)
            SaveSetting(MainKey, SubKey, "ProgrammeFilternNach", CStr(APPSetting.ProgrammeFilternNach))
            SaveSetting(MainKey, SubKey, "Reihenrichtung", APPSetting.ReihenRichtung)
            SaveSetting(MainKey, SubKey, "SpannplatzRichtungAnzahlDerVersaetze", CStr(APPSetting.SpannplatzRichtungAnzahlDerVersaetze))
            SaveSetting(MainKey, SubKey, "ReihenrichtungAnzahlDerVersaetze", CStr(APPSetting.ReihenRichtungAnzahlDerVersaetze))
            SaveSetting(MainKey, SubKey, "SpannplatzRichtungOffset", CStr(APPSetting.SpannplatzRichtungOffset))
            SaveSetting(MainKey, SubKey, "ReihenrichtungOffset", CStr(APPSetting.ReihenRichtungOffset))
            ' The current pallet run is saved after the clamp in LokaleVariableLesen, so a stored
            ' value below 1 is replaced by 1 at this point.
            SaveSetting(MainKey, SubKey, "AktuellerLaufPalette", CStr(APPSetting.AktuellerLaufPalette))
            SaveSetting(MainKey, SubKey, "StartOffsetX", CStr(APPSetting.StartOffsetX))
            SaveSetting(MainKey, SubKey, "StartOffsetY", CStr(APPSetting.StartOffsetY))
            SaveSetting(MainKey, SubKey, "StartOffsetZ", CStr(APPSetting.StartOffsetZ))
            SaveSetting(MainKey, SubKey, "StartPlatz", CStr(APPSetting.StartPlatz))

            SaveSetting(MainKey, SubKey, "SaveCloseProgramOptionEverytime", CStr(APPSetting.SaveCloseProgramOptionEverytime))
            SaveSetting(MainKey, SubKey, "ProgrammAmEndeSchliessen", CStr(APPSetting.ProgrammAmEndeSchliessen))
            SaveSetting(MainKey, SubKey, "VariableCurRunImPPAktuallisieren", CStr(APPSetting.VariableCurRunImPPAktuallisieren))
            SaveSetting(MainKey, SubKey, "KommentarVariableAktuallisieren", CStr(APPSetting.KommentarVariableAktuallisieren))

            SaveSetting(MainKey, SubKey, "APP_Width", CStr(APPSetting.APP_Width))
            SaveSetting(MainKey, SubKey, "APP_Height", CStr(APPSetting.APP_Height))
            ' This write uses the same spaced value name as the read in LokaleVariableLesen.
            SaveSetting(MainKey, SubKey, "Palettenlauf Offsetwert fuer Hochzaechlen", APPSetting.OffsetWertZumHochzaehlen)
            SaveSetting(MainKey, SubKey, "TabRichtungVariablenPalettenlauf", APPSetting.TabRichtungVariablenPalettenlauf)
            ' The window state is saved as its numeric value. For FormWindowState, Normal is 0,
            ' Minimized is 1 and Maximized is 2.
            SaveSetting(MainKey, SubKey, "APP_WindowState", CStr(APPSetting.APP_WindowState))
            ' When the window is maximized, the stored origin is 0,0 instead of the current Left
            ' and Top. The width and height above are saved unchanged in every state.
            Select Case APPSetting.APP_WindowState
                Case FormWindowState.Maximized
                    SaveSetting(MainKey, SubKey, "APP_Left", CStr(0))
                    SaveSetting(MainKey, SubKey, "APP_Top", CStr(0))
                Case Else
                    SaveSetting(MainKey, SubKey, "APP_Left", CStr(APPSetting.APP_Left))
                    SaveSetting(MainKey, SubKey, "APP_Top", CStr(APPSetting.APP_Top))
            End Select

            SaveSetting(MainKey, SubKey, "Lauftyp", APPSetting.Lauftyp)
            ' This saves the language after the detection and renaming in LokaleVariableLesen. A
            ' legacy name such as "Deutsch" is therefore stored as "German" from now on.
            SaveSetting(MainKey, SubKey, "curSprache", CStr(Lng.CurLanguage))

            SaveSetting(MainKey, SubKey, "Listenpfad", Listenpfad)

            SaveSetting(MainKey, SubKey, "StartMitBareCode", CStr(APPSetting.StartMitBarCodeActiv))

            ' APPEinstellungenPfadWaehlbar is saved here, but LokaleVariableLesen does not read
            ' it.
            SaveSetting(MainKey, SubKey, "APPEinstellungenPfadWaehlbar", CStr(APPSetting.APPEinstellungenPfadWaehlbar))
            SaveSetting(MainKey, SubKey, "MessungMitLokalerProgrammKopie", CStr(APPSetting.MessungMitLokalerProgrammKopie))

            SaveSetting(MainKey, SubKey, "WarningLimit", CStr(APPSetting.WarnGrenze))

            SaveSetting(MainKey, SubKey, "ShutDownCounter", CStr(APPSetting.ShutDownCounter))
            SaveSetting(MainKey, SubKey, "WaitTimeOnStartPCDMIS", CStr(APPSetting.WaitTimeOnStartPCDMIS))
            SaveSetting(MainKey, SubKey, "CancelTraceName", CStr(APPSetting.CancelTraceName))

            ' This is the same folder that the permission check in LokaleVariableLesen tests.
            SaveSetting(MainKey, SubKey, "ProgrammDefaultPath", CStr(APPSetting.ProgrammDefaultPath))

            SaveSetting(MainKey, SubKey, "RunExternalApplication.AplicationFullName", APPSetting.RunExternalApplication.AplicationFullName)
            SaveSetting(MainKey, SubKey, "RunExternalApplication.Run", CStr(APPSetting.RunExternalApplication.Run))
            SaveSetting(MainKey, SubKey, "UebergebenImEinzelllauf", CStr(APPSetting.UebergebenImEinzelllauf))
            SaveSetting(MainKey, SubKey, "UebergebenImMehrfachlauf", CStr(APPSetting.UebergebenImMehrfachlauf))
            SaveSetting(MainKey, SubKey, "UebergebenImPalettenlauf", CStr(APPSetting.UebergebenImPalettenlauf))
            SaveSetting(MainKey, SubKey, "LoadDefaultValuesPallet", CStr(APPSetting.LoadDefaultValuesPallet))
            SaveSetting(MainKey, SubKey, "KurzberichtAnzeigen", CStr(APPSetting.KurzberichtAnzeigen))
            SaveSetting(MainKey, SubKey, "ProgrammMitDoppelklickStarten", CStr(APPSetting.ProgrammMitDoppelklickStarten))
            SaveSetting(MainKey, SubKey, "BarcodeNichtSplitten", CStr(APPSetting.BarcodeNichtSplitten))
            SaveSetting(MainKey, SubKey, "StartProgrammNameEinfachlauf", APPSetting.StartProgrammNameEinfachlauf)
            SaveSetting(MainKey, SubKey, "NachEinscannenImmerEinProgrammStartenEinfachlauf", CStr(APPSetting.NachEinscannenImmerEinProgrammStartenEinfachlauf))
            SaveSetting(MainKey, SubKey, "StartProgrammNamePalettenlauf", APPSetting.StartProgrammNamePalettenlauf)
            SaveSetting(MainKey, SubKey, "NachEinscannenImmerEinProgrammStartenPalettenlauf", CStr(APPSetting.NachEinscannenImmerEinProgrammStartenPalettenlauf))

            SaveSetting(MainKey, SubKey, "ParameterEingabemoeglichkeitBeiPalettenlaufSperren", CStr(APPSetting.ParameterEingabemoeglichkeitBeiPalettenlaufSperren))
            SaveSetting(MainKey, SubKey, "ShowClampingNumber", CStr(APPSetting.ShowClampingNumber))
            SaveSetting(MainKey, SubKey, "ClampingNumSize", CStr(APPSetting.ClampingNumSize))
            SaveSetting(MainKey, SubKey, "OriginAfterAbortMulti", CStr(APPSetting.OriginAfterAbortMulti))
            SaveSetting(MainKey, SubKey, "OriginAfterAbortPallet", CStr(APPSetting.OriginAfterAbortPallet))
            SaveSetting(MainKey, SubKey, "AbortOptionsMulti.Restart", CStr(APPSetting.AbortOptionsMulti.Restart))
            SaveSetting(MainKey, SubKey, "AbortOptionsMulti.NextMR", CStr(APPSetting.AbortOptionsMulti.NextMR))
            SaveSetting(MainKey, SubKey, "AbortOptionsMulti.Abort", CStr(APPSetting.AbortOptionsMulti.Abort))
            SaveSetting(MainKey, SubKey, "AbortOptionsPallet.Restart", CStr(APPSetting.AbortOptionsPallet.Restart))
            SaveSetting(MainKey, SubKey, "AbortOptionsPallet.NextMR", CStr(APPSetting.AbortOptionsPallet.NextMR))
            SaveSetting(MainKey, SubKey, "AbortOptionsPallet.Abort", CStr(APPSetting.AbortOptionsPallet.Abort))
            SaveSetting(MainKey, SubKey, "IgnoreMsgMoveWristMulti", CStr(APPSetting.IgnorePcdMsg.MoveWristMulti))
            SaveSetting(MainKey, SubKey, "IgnoreMsgMoveWristPallet", CStr(APPSetting.IgnorePcdMsg.MoveWristPallet))

            ' The save uses the same condition as the read, so the barcode-split keys are only
            ' written while APPEinstellungenPfadWaehlbar is False.
            If Not APPSetting.APPEinstellungenPfadWaehlbar Then
                With BarcodeSplitParameter
                    ' The count is written before the entries. The entries loop up to
                    ' VariablenAnzahl - 1, so the arrays need at least that many slots.
                    If Not IsNothing(.MusterType) Then SaveSetting(MainKey, SubKey, "BarcodeSplitParameter.MusterType", CStr(.MusterType))
                    If Not IsNothing(.TrennString) Then SaveSetting(MainKey, SubKey, "BarcodeSplitParameter.TrennString", .TrennString)
                    If Not IsNothing(.VariablenAnzahl) Then SaveSetting(MainKey, SubKey, "BarcodeSplitParameter.VariablenAnzahl", CStr(.VariablenAnzahl))

                    For i = 0 To .VariablenAnzahl - 1
                        ' A Nothing entry is saved as "". On the next read RegKey treats that as
                        ' missing and writes its default "", so the slot loads back as an empty
                        ' string.
                        Select Case Not IsNothing(.VariablenIDs(i))
                            Case True
                                SaveSetting(MainKey, SubKey, "BarcodeSplitParameter.VariablenIDs_" & CStr(i), .VariablenIDs(i))
                            Case False
                                SaveSetting(MainKey, SubKey, "BarcodeSplitParameter.VariablenIDs_" & CStr(i), "")
                        End Select
                    Next

                    For i = 0 To .VariablenAnzahl - 1
                        Select Case Not IsNothing(.VariablenNummern(i))
                            Case True
                                SaveSetting(MainKey, SubKey, "BarcodeSplitParameter.VariablenNummern_" & CStr(i), .VariablenNummern(i))
                            Case False
                                SaveSetting(MainKey, SubKey, "BarcodeSplitParameter.VariablenNummern_" & CStr(i), "")
                        End Select
                    Next

                    For i = 0 To .VariablenAnzahl - 1
                        Select Case Not IsNothing(.AbschnittsLaenge(i))
                            Case True
                                SaveSetting(MainKey, SubKey, "BarcodeSplitParameter.AbschnittsLaenge_" & CStr(i), .AbschnittsLaenge(i))
                            Case False
                                SaveSetting(MainKey, SubKey, "BarcodeSplitParameter.AbschnittsLaenge_" & CStr(i), "")
                        End Select
                    Next

                    For i = 0 To .VariablenAnzahl - 1
                        Select Case Not IsNothing(.AbschnittStart(i))
                            Case True
                                SaveSetting(MainKey, SubKey, "BarcodeSplitParameter.AbschnittStart_" & CStr(i), .AbschnittStart(i))
                            Case False
                                SaveSetting(MainKey, SubKey, "BarcodeSplitParameter.AbschnittStart_" & CStr(i), "")
                        End Select
                    Next
                End With
            End If

        Catch ex As UnauthorizedAccessException
            ' Access-denied failures log only the message. Every other exception logs the stack
            ' trace, plus a debug line when DebugMode is on.
            WriteError(ex.Message, True, True)
        Catch ex As Exception
            If DebugMode Then WriteLogFile($"PRC: {sSubName}; SaveSetting = fails", "LokaleVariableSpeichern")
            WriteError(ex.StackTrace, True, True)
        End Try

    End Sub

#End Region

#Region "Global Variabel"

    ''' <summary>
    ''' Loads the colour, barcode, add-on, list and multiple-pallet settings into APPSetting, then
    ''' calls OiIniLesen. SubKey is never assigned here, so RegKey reads from and writes defaults to
    ''' whichever section was set last. CInt and CBool calls throw if RegKey returns "" after its
    ''' own failure, and the outer Catch then ends the whole read.
    ''' </summary>
    Public Sub ReadSettingsFromRegistry()
        Try

            With APPSetting
                ' The Boolean defaults are passed as text. The stored "True" or "False" becomes a
                ' Boolean through CBool, and any other text makes CBool throw.
                .CloseRoutineWhenConfigDone = CBool(RegKey("CloseRoutineWhenConfigDone", "False"))
                .ProbeValidation = CBool(RegKey("ControlProbeCalibration", "False"))
                ' The probe check is stored under the value name "ControlProbeCalibration", which
                ' WriteSettingsToRegistry also uses.
                .AssignmentParsing = CBool(RegKey("AssignmentParsing", True))

                ' The stored text goes through CInt. With nothing stored, "10" is written and 10
                ' is assigned.
                .AnzahlDerZeilenDieBeimVarieblenInsProgrammSchreibenDurchsuchtWerdenObExistieren = CInt(RegKey("AnzahlDerZeilenDieBeimVarieblenInsProgrammSchreibenDurchsuchtWerdenObExistieren", 10))

                ' The folder is joined to the file name without a separator, so
                ' FolderAlleUserEinstellungen is expected to end with one. The same holds for
                ' PCDOI.xml below.
                .BarcodeFileForReading = RegKey("BarcodeFileForReading", .FolderAlleUserEinstellungen & "BarcodeStartFile.txt")

                'Einfachlauf Declare
                PfadBildEinzelllauf = RegKey("PfadBildEinzelllauf", .FolderAlleUserEinstellungen)
                .StartBarcodeReadingByHand = CBool(RegKey("StartBarcodeReadingByHand", True))
                .ReadBarcodeFromFile = CBool(RegKey("ReadBarcodeFromFile", "False"))
                .SettingsReadOnly = CBool(RegKey("SettingsReadOnly", "False"))

                ' Colours are stored as the decimal text of the signed ARGB integer.
                ' Color.Red.ToArgb is FFFF0000 in hex, which is stored as "-65536", and CInt with
                ' FromArgb rebuilds the same ARGB value.
                .FarbeMessen = System.Drawing.Color.FromArgb(CInt(RegKey("FarbeMessen", Drawing.Color.YellowGreen.ToArgb.ToString)))
                .FarbeNichtMessen = System.Drawing.Color.FromArgb(CInt(RegKey("FarbeNichtMessen", Drawing.Color.Red.ToArgb.ToString)))
                .FarbeInMessung = System.Drawing.Color.FromArgb(CInt(RegKey("FarbeInMessung", Drawing.Color.Orange.ToArgb.ToString)))
                .FarbeGemessen_IOEinzell = System.Drawing.Color.FromArgb(CInt(RegKey("FarbeGemessenEinzell", Drawing.Color.GreenYellow.ToArgb.ToString))) 'Default Value = Color.GreenYellow
                .FarbeGemessen_NIOEinzell = System.Drawing.Color.FromArgb(CInt(RegKey("FarbeGemessen_NIOEinzell", Drawing.Color.Red.ToArgb.ToString))) 'Default Value =Color.Red
                .FarbeGemessen_CritEinzel = System.Drawing.Color.FromArgb(CInt(RegKey("FarbeGemessen_CritEinzel", Drawing.Color.Yellow.ToArgb.ToString))) 'Default Value = Color.Yellow
                ' The value name "FarbeGemessen" is used for the field FarbeGemessen_IO. The
                ' Einzell variant above uses "FarbeGemessenEinzell".
                .FarbeGemessen_IO = System.Drawing.Color.FromArgb(CInt(RegKey("FarbeGemessen", Drawing.Color.GreenYellow.ToArgb.ToString))) 'Default Value = Color.GreenYellow
                .FarbeGemessen_NIO = System.Drawing.Color.FromArgb(CInt(RegKey("FarbeGemessen_NIO", Drawing.Color.Red.ToArgb.ToString))) 'Default Value =Color.Red
                .FarbeGemessen_Crit = System.Drawing.Color.FromArgb(CInt(RegKey("FarbeGemessen_Crit", Drawing.Color.Yellow.ToArgb.ToString))) 'Default Value = Color.Yellow

                ' When SettingsMovedToPublic is set, a stored DarkGreen measuring colour becomes
                ' Turquoise and a Yellow in-measurement colour becomes Orange. The change is only
                ' made in memory, and it is kept once WriteSettingsToRegistry saves the colours.
                If SettingsMovedToPublic Then
                    ' The known colour is wrapped in FromArgb on both sides. Color equality also
                    ' compares whether a colour is named, so a FromArgb value never equals
                    ' Color.DarkGreen itself even when the ARGB values match.
                    If .FarbeMessen = System.Drawing.Color.FromArgb(CInt(Drawing.Color.DarkGreen.ToArgb.ToString)) Then
                        .FarbeMessen = System.Drawing.Color.FromArgb(CInt(Drawing.Color.Turquoise.ToArgb.ToString))
                    End If
                    If .FarbeInMessung = System.Drawing.Color.FromArgb(CInt(Drawing.Color.Yellow.ToArgb.ToString)) Then
                        .FarbeInMessung = System.Drawing.Color.FromArgb(CInt(Drawing.Color.Orange.ToArgb.ToString))
                    End If
                End If

                .APPImmerVorne = CBool(RegKey("APPImmerVorne", "False"))
                .APP_Minimieren = CBool(RegKey("APP_Minimieren", "False"))
                .AufBarCodeFokusSetzen = CBool(RegKey("AufBarCodeFokusSetzen", "False"))

                .ProgrammkopieAnlegen = CBool(RegKey("ProgrammkopieAnlegen", "False"))
                ' Name_1 to Name_4 go through CInt and default to 0.
                .Name_1 = CInt(RegKey("Name_1", 0))
                .Name_2 = CInt(RegKey("Name_2", 0))
                .Name_3 = CInt(RegKey("Name_3", 0))
                .Name_4 = CInt(RegKey("Name_4", 0))
                .ProgrammkopiePfadGesetzt = CBool(RegKey("ProgrammkopiePfadGesetzt", "False"))
                .ProgrammkopiePfad = CStr(RegKey("ProgrammkopiePfad", ""))

                ' This value has no explicit conversion, so the returned string is converted to
                ' the field's type on assignment.
                .VerzoegerungsZeitBeimBCStart = RegKey("VerzoegerungsZeitBeimBCStart", 2)

                .StartMitListeMehrfachlauf = CBool(RegKey("StartMitListeMehrfachlauf", True))
                .StartMitListePalettenlauf = CBool(RegKey("StartMitListePalettenlauf", True))
                .NachProgrammStartRemotePanelAktivierenEinfachlauf = CBool(RegKey("NachProgrammStartRemotePanelAktivierenEinfachlauf", True))
                .NachProgrammStartRemotePanelAktivierenMehrfachlauf = CBool(RegKey("NachProgrammStartRemotePanelAktivierenMehrfachlauf", True))
                .NachProgrammStartRemotePanelAktivierenPalettenlauf = CBool(RegKey("NachProgrammStartRemotePanelAktivierenPalettenlauf", True))

                .LetzteVariablenAutomatischUebernehmen = CBool(RegKey("LetzteVariablenAutomatischUebernehmen", "False"))
                .ZuletztVerwendeteVariablenwertFuerJedesProgrammVorschlagen = CBool(RegKey("ZuletztVerwendeteVariablenwertFuerJedesProgrammVorschlagen", "False"))

                ' Each remembered list defaults to "". For the multiple run, the order and the
                ' list are kept under separate values.
                .GeladeneListe.Einzellauf = RegKey("GeladeneListe.Einzellauf", "")
                .GeladeneListe.Mehrfachlauf.Messauftrag = RegKey("GeladeneListe.Mehrfachlauf.Messauftrag", "")
                .GeladeneListe.Mehrfachlauf.Liste = RegKey("GeladeneListe.Mehrfachlauf.Liste", "")
                .GeladeneListe.Palettenlauf = RegKey("GeladeneListe.Palettenlauf", "")

                ' Each add-on hook has its own on/off value, and every one defaults to False. The
                ' matching ListOfUsedMethod values below default to "Main".
                .UseAddOns.UseAddOnStartOfOperatorInterface.Use = CBool(RegKey("UseAddOns.UseAddOnStartOfOperatorInterface", False))
                .UseAddOns.UseAddOnBeforeProgramStart.Use = CBool(RegKey("UseAddOns.UseAddOnBeforeProgramStart", False))
                .UseAddOns.UseAddOnBeforeProgramClose.Use = CBool(RegKey("UseAddOns.UseAddOnBeforeProgramClose", False))
                .UseAddOns.UseAddOnIfProgramClosed.Use = CBool(RegKey("UseAddOns.UseAddOnIfProgramClosed", False))
                .UseAddOns.UseAddOnAfterReceivedDataFromBarCodeReader.Use = CBool(RegKey("UseAddOns.UseAddOnAfterReceivedDataFromBarCodeReader", False))
                .UseAddOns.UseAddOnAfterReceivedDataFromBarCodeReaderForTextBox.Use = CBool(RegKey("UseAddOns.UseAddOnAfterReceivedDataFromBarCodeReaderForTextBox", False))
                .UseAddOns.UseAddOnAfterCreatingFileForSettingsByPalletRun.Use = CBool(RegKey("UseAddOns.UseAddOnAfterCreatingFileForSettingsByPalletRun", False))
                .UseAddOns.UseAddOnAfterPartProgramWasOpen.Use = CBool(RegKey("UseAddOns.UseAddOnAfterPartProgramWasOpen", False))
                .UseAddOns.UseAddOnAfterClosingOfPictureForm.Use = CBool(RegKey("UseAddOns.UseAddOnAfterClosingOfPictureForm", False))

                ' ActivateLastStatus and LastStatus are read as separate Booleans, and both
                ' default to False.
                .BarCodeStatus.ActivateLastStatus = CBool(RegKey("BarCodeStatus.ActivateLastStatus", False))
                .BarCodeStatus.LastStatus = CBool(RegKey("BarCodeStatus.LastStatus", False))

                .UseAddOns.UseAddOnStartOfOperatorInterface.ListOfUsedMethod = RegKey("UseAddOns.UseAddOnStartOfOperatorInterface.ListOfUsedMethod", "Main")
                .UseAddOns.UseAddOnBeforeProgramStart.ListOfUsedMethod = RegKey("UseAddOns.UseAddOnBeforeProgramStart.ListOfUsedMethod", "Main")
                .UseAddOns.UseAddOnBeforeProgramClose.ListOfUsedMethod = RegKey("UseAddOns.UseAddOnBeforeProgramClose.ListOfUsedMethod", "Main")
                .UseAddOns.UseAddOnIfProgramClosed.ListOfUsedMethod = RegKey("UseAddOns.UseAddOnIfProgramClosed.ListOfUsedMethod", "Main")
                .UseAddOns.UseAddOnAfterReceivedDataFromBarCodeReader.ListOfUsedMethod = RegKey("UseAddOns.UseAddOnAfterReceivedDataFromBarCodeReader.ListOfUsedMethod", "Main")
                .UseAddOns.UseAddOnAfterReceivedDataFromBarCodeReaderForTextBox.ListOfUsedMethod = RegKey("UseAddOns.UseAddOnAfterReceivedDataFromBarCodeReaderForTextBox.ListOfUsedMethod", "Main")
                .UseAddOns.UseAddOnAfterCreatingFileForSettingsByPalletRun.ListOfUsedMethod = RegKey("UseAddOns.UseAddOnAfterCreatingFileForSettingsByPalletRun.ListOfUsedMethod", "Main")
                .UseAddOns.UseAddOnAfterPartProgramWasOpen.ListOfUsedMethod = RegKey("UseAddOns.UseAddOnAfterPartProgramWasOpen.ListOfUsedMethod", "Main")
                .UseAddOns.UseAddOnAfterClosingOfPictureForm.ListOfUsedMethod = RegKey("UseAddOns.UseAddOnAfterClosingOfPictureForm.ListOfUsedMethod", "Main")

                Dim useSettings As New ClsUse
                ' The default is the Options of a freshly built ClsUse joined with commas. It is
                ' only written when no non-empty UseOptions value exists yet.
                .UseOptions = RegKey("UseOptions", String.Join(",", useSettings.Options))
                .UpdateRootUrl = RegKey("UpdateRootUrl", UpdateRootUrlDefault)

                ' The multiple-pallet values use short generic names such as "Enabled" and
                ' "InitialDir" inside the current section. Another setting that used those names
                ' in the same section would share them.
                .MultiplePallet.InitDir = RegKey("InitialDir", "")
                .MultiplePallet.Enabled = RegKey("Enabled", True)
                .MultiplePallet.UseAtStart = RegKey("UseAtStart", False)
                .MultiplePallet.UseDefinedStartOffset = RegKey("UseDefinedStartOffset", False)
                .MultiplePallet.PresetDefinedStartOffset = RegKey("PresetDefinedStartOffset", True)
                .MultiplePallet.IgnoreDefinedStartOffsetCount = RegKey("IgnoreDefinedStartOffsetCount", False)

                ' Both branches call OiIniLesen, so it runs last in every case, after all registry
                ' values above have been assigned.
                If File.Exists(APPSetting.FolderAlleUserEinstellungen & "PCDOI.xml") Then
                    OiIniLesen()
                Else
                    OiIniLesen()
                End If

            End With
        Catch ex As Exception
            ' The stack trace is logged, and the settings assigned before the failure stay in
            ' place.
            WriteError(ex.StackTrace, True, True)
        End Try

    End Sub

    ''' <summary>
    ''' The section comes from the untyped SubKey parameter, which hides the module-level field
    ''' inside this method. Each write converts it with CStr, and the module field keeps its value.
    ''' After the registry writes, OiIniSchreiben runs inside the same Try, so it is skipped when
    ''' any earlier write throws.
    ''' </summary>
    Public Sub WriteSettingsToRegistry(SubKey)
        Try
            ' Booleans and numbers go through CStr, giving "True", "False" or digits.
            ' ReadSettingsFromRegistry turns these back with CBool and CInt.
            SaveSetting(MainKey, CStr(SubKey), "SettingsReadOnly", CStr(APPSetting.SettingsReadOnly))
            SaveSetting(MainKey, CStr(SubKey), "StartBarcodeReadingByHand", CStr(APPSetting.StartBarcodeReadingByHand))
            SaveSetting(MainKey, CStr(SubKey), "ReadBarcodeFromFile", CStr(APPSetting.ReadBarcodeFromFile))
            SaveSetting(MainKey, CStr(SubKey), "BarcodeFileForReading", APPSetting.BarcodeFileForReading)

            SaveSetting(MainKey, CStr(SubKey), "CloseRoutineWhenConfigDone", CStr(APPSetting.CloseRoutineWhenConfigDone))
            SaveSetting(MainKey, CStr(SubKey), "AnzahlDerZeilenDieBeimVarieblenInsProgrammSchreibenDurchsuchtWerdenObExistieren", CStr(APPSetting.AnzahlDerZeilenDieBeimVarieblenInsProgrammSchreibenDurchsuchtWerdenObExistieren))

            ' Each colour is saved as the decimal text of its signed ARGB value, which is the same
            ' form ReadSettingsFromRegistry parses with CInt.
            Dim clrs As Color
            clrs = APPSetting.FarbeInMessung
            SaveSetting(MainKey, CStr(SubKey), "FarbeInMessung", CStr(clrs.ToArgb.ToString))
            clrs = APPSetting.FarbeGemessen_IOEinzell
            ' FarbeGemessen_IOEinzell is written to "FarbeGemessenEinzell", the same value name
            ' the read uses.
            SaveSetting(MainKey, CStr(SubKey), "FarbeGemessenEinzell", CStr(clrs.ToArgb.ToString))
            clrs = APPSetting.FarbeGemessen_NIOEinzell
            SaveSetting(MainKey, CStr(SubKey), "FarbeGemessen_NIOEinzell", CStr(clrs.ToArgb.ToString))
            clrs = APPSetting.FarbeGemessen_CritEinzel
            SaveSetting(MainKey, CStr(SubKey), "FarbeGemessen_CritEinzel", CStr(clrs.ToArgb.ToString))
            clrs = APPSetting.FarbeGemessen_IO
            SaveSetting(MainKey, CStr(SubKey), "FarbeGemessen", CStr(clrs.ToArgb.ToString))
            clrs = APPSetting.FarbeGemessen_NIO
            SaveSetting(MainKey, CStr(SubKey), "FarbeGemessen_NIO", CStr(clrs.ToArgb.ToString))
            clrs = APPSetting.FarbeGemessen_Crit
            SaveSetting(MainKey, CStr(SubKey), "FarbeGemessen_Crit", CStr(clrs.ToArgb.ToString))
            clrs = APPSetting.FarbeMessen
            SaveSetting(MainKey, CStr(SubKey), "FarbeMessen", CStr(clrs.ToArgb.ToString))
            clrs = APPSetting.FarbeNichtMessen
            SaveSetting(MainKey, CStr(SubKey), "FarbeNichtMessen", CStr(clrs.ToArgb.ToString))

            SaveSetting(MainKey, CStr(SubKey), "APPImmerVorne", CStr(APPSetting.APPImmerVorne))
            ' WarnGrenze is also saved by LokaleVariableSpeichern under "WarningLimit", there
            ' always in the Settings section.
            SaveSetting(MainKey, CStr(SubKey), "WarningLimit", CStr(APPSetting.WarnGrenze))
            SaveSetting(MainKey, CStr(SubKey), "APP_Minimieren", CStr(APPSetting.APP_Minimieren))
            ' The image path of the single run is also saved by LokaleVariableSpeichern, so both
            ' writes target the same value name.
            SaveSetting(MainKey, CStr(SubKey), "PfadBildEinzelllauf", PfadBildEinzelllauf)
            SaveSetting(MainKey, CStr(SubKey), "AufBarCodeFokusSetzen", CStr(APPSetting.AufBarCodeFokusSetzen))
            SaveSetting(MainKey, CStr(SubKey), "ProgrammkopieAnlegen", CStr(APPSetting.ProgrammkopieAnlegen))
            SaveSetting(MainKey, CStr(SubKey), "StartMitListeMehrfachlauf", CStr(APPSetting.StartMitListeMehrfachlauf))
            SaveSetting(MainKey, CStr(SubKey), "StartMitListePalettenlauf", CStr(APPSetting.StartMitListePalettenlauf))
            SaveSetting(MainKey, CStr(SubKey), "NachProgrammStartRemotePanelAktivierenEinfachlauf", CStr(APPSetting.NachProgrammStartRemotePanelAktivierenEinfachlauf))
            SaveSetting(MainKey, CStr(SubKey), "NachProgrammStartRemotePanelAktivierenMehrfachlauf", CStr(APPSetting.NachProgrammStartRemotePanelAktivierenMehrfachlauf))
            SaveSetting(MainKey, CStr(SubKey), "NachProgrammStartRemotePanelAktivierenPalettenlauf", CStr(APPSetting.NachProgrammStartRemotePanelAktivierenPalettenlauf))
            SaveSetting(MainKey, CStr(SubKey), "LetzteVariablenAutomatischUebernehmen", CStr(APPSetting.LetzteVariablenAutomatischUebernehmen))
            SaveSetting(MainKey, CStr(SubKey), "Name_1", CStr(APPSetting.Name_1))
            SaveSetting(MainKey, CStr(SubKey), "Name_2", CStr(APPSetting.Name_2))
            SaveSetting(MainKey, CStr(SubKey), "Name_3", CStr(APPSetting.Name_3))
            SaveSetting(MainKey, CStr(SubKey), "Name_4", CStr(APPSetting.Name_4))
            SaveSetting(MainKey, CStr(SubKey), "ProgrammkopiePfadGesetzt", CStr(APPSetting.ProgrammkopiePfadGesetzt))
            SaveSetting(MainKey, CStr(SubKey), "ProgrammkopiePfad", APPSetting.ProgrammkopiePfad)
            SaveSetting(MainKey, CStr(SubKey), "VerzoegerungsZeitBeimBCStart", CStr(APPSetting.VerzoegerungsZeitBeimBCStart))
            SaveSetting(MainKey, CStr(SubKey), "ZuletztVerwendeteVariablenwertFuerJedesProgrammVorschlagen", CStr(APPSetting.ZuletztVerwendeteVariablenwertFuerJedesProgrammVorschlagen))
            ' Any list left as Nothing is replaced by "" on APPSetting itself, whether or not
            ' Freigabe allows the save below.
            If IsNothing(APPSetting.GeladeneListe.Einzellauf) Then APPSetting.GeladeneListe.Einzellauf = ""
            If IsNothing(APPSetting.GeladeneListe.Mehrfachlauf.Liste) Then APPSetting.GeladeneListe.Mehrfachlauf.Liste = ""
            If IsNothing(APPSetting.GeladeneListe.Mehrfachlauf.Messauftrag) Then APPSetting.GeladeneListe.Mehrfachlauf.Messauftrag = ""
            If IsNothing(APPSetting.GeladeneListe.Palettenlauf) Then APPSetting.GeladeneListe.Palettenlauf = ""
            ' The remembered lists are only written while Freigabe is True. Otherwise the registry
            ' keeps the lists from an earlier save.
            If Freigabe Then
                SaveSetting(MainKey, CStr(SubKey), "GeladeneListe.Einzellauf", APPSetting.GeladeneListe.Einzellauf)
                SaveSetting(MainKey, CStr(SubKey), "GeladeneListe.Mehrfachlauf.Liste", APPSetting.GeladeneListe.Mehrfachlauf.Liste)
                SaveSetting(MainKey, CStr(SubKey), "GeladeneListe.Mehrfachlauf.Messauftrag", APPSetting.GeladeneListe.Mehrfachlauf.Messauftrag)
                SaveSetting(MainKey, CStr(SubKey), "GeladeneListe.Palettenlauf", APPSetting.GeladeneListe.Palettenlauf)
            End If

            ' Each hook flag goes under the same name that ReadSettingsFromRegistry reads, without
            ' the ".Use" suffix.
            SaveSetting(MainKey, CStr(SubKey), "UseAddOns.UseAddOnStartOfOperatorInterface", CStr(APPSetting.UseAddOns.UseAddOnStartOfOperatorInterface.Use))
            SaveSetting(MainKey, CStr(SubKey), "UseAddOns.UseAddOnBeforeProgramStart", CStr(APPSetting.UseAddOns.UseAddOnBeforeProgramStart.Use))
            SaveSetting(MainKey, CStr(SubKey), "UseAddOns.UseAddOnBeforeProgramClose", CStr(APPSetting.UseAddOns.UseAddOnBeforeProgramClose.Use))
            SaveSetting(MainKey, CStr(SubKey), "UseAddOns.UseAddOnIfProgramClosed", CStr(APPSetting.UseAddOns.UseAddOnIfProgramClosed.Use))
            SaveSetting(MainKey, CStr(SubKey), "UseAddOns.UseAddOnAfterReceivedDataFromBarCodeReader", CStr(APPSetting.UseAddOns.UseAddOnAfterReceivedDataFromBarCodeReader.Use))
            SaveSetting(MainKey, CStr(SubKey), "UseAddOns.UseAddOnAfterReceivedDataFromBarCodeReaderForTextBox", CStr(APPSetting.UseAddOns.UseAddOnAfterReceivedDataFromBarCodeReaderForTextBox.Use))
            SaveSetting(MainKey, CStr(SubKey), "UseAddOns.UseAddOnAfterCreatingFileForSettingsByPalletRun", CStr(APPSetting.UseAddOns.UseAddOnAfterCreatingFileForSettingsByPalletRun.Use))
            SaveSetting(MainKey, CStr(SubKey), "UseAddOns.UseAddOnAfterPartProgramWasOpen", CStr(APPSetting.UseAddOns.UseAddOnAfterPartProgramWasOpen.Use))
            SaveSetting(MainKey, CStr(SubKey), "UseAddOns.UseAddOnAfterClosingOfPictureForm", CStr(APPSetting.UseAddOns.UseAddOnAfterClosingOfPictureForm.Use))
            SaveSetting(MainKey, CStr(SubKey), "BarCodeStatus.ActivateLastStatus", CStr(APPSetting.BarCodeStatus.ActivateLastStatus))
            SaveSetting(MainKey, CStr(SubKey), "BarCodeStatus.LastStatus", CStr(APPSetting.BarCodeStatus.LastStatus))

            SaveSetting(MainKey, CStr(SubKey), "UseAddOns.UseAddOnStartOfOperatorInterface.ListOfUsedMethod", CStr(APPSetting.UseAddOns.UseAddOnStartOfOperatorInterface.ListOfUsedMethod))
            SaveSetting(MainKey, CStr(SubKey), "UseAddOns.UseAddOnBeforeProgramStart.ListOfUsedMethod", CStr(APPSetting.UseAddOns.UseAddOnBeforeProgramStart.ListOfUsedMethod))
            SaveSetting(MainKey, CStr(SubKey), "UseAddOns.UseAddOnBeforeProgramClose.ListOfUsedMethod", CStr(APPSetting.UseAddOns.UseAddOnBeforeProgramClose.ListOfUsedMethod))
            SaveSetting(MainKey, CStr(SubKey), "UseAddOns.UseAddOnIfProgramClosed.ListOfUsedMethod", CStr(APPSetting.UseAddOns.UseAddOnIfProgramClosed.ListOfUsedMethod))
            SaveSetting(MainKey, CStr(SubKey), "UseAddOns.UseAddOnAfterReceivedDataFromBarCodeReader.ListOfUsedMethod", CStr(APPSetting.UseAddOns.UseAddOnAfterReceivedDataFromBarCodeReader.ListOfUsedMethod))
            SaveSetting(MainKey, CStr(SubKey), "UseAddOns.UseAddOnAfterReceivedDataFromBarCodeReaderForTextBox.ListOfUsedMethod", CStr(APPSetting.UseAddOns.UseAddOnAfterReceivedDataFromBarCodeReaderForTextBox.ListOfUsedMethod))
            SaveSetting(MainKey, CStr(SubKey), "UseAddOns.UseAddOnAfterCreatingFileForSettingsByPalletRun.ListOfUsedMethod", CStr(APPSetting.UseAddOns.UseAddOnAfterCreatingFileForSettingsByPalletRun.ListOfUsedMethod))
            SaveSetting(MainKey, CStr(SubKey), "UseAddOns.UseAddOnAfterPartProgramWasOpen.ListOfUsedMethod", CStr(APPSetting.UseAddOns.UseAddOnAfterPartProgramWasOpen.ListOfUsedMethod))
            SaveSetting(MainKey, CStr(SubKey), "UseAddOns.UseAddOnAfterClosingOfPictureForm.ListOfUsedMethod", CStr(APPSetting.UseAddOns.UseAddOnAfterClosingOfPictureForm.ListOfUsedMethod))

            ' UseOptions is written back as the same comma-joined text it was read as.
            SaveSetting(MainKey, CStr(SubKey), "UseOptions", CStr(APPSetting.UseOptions))
            SaveSetting(MainKey, CStr(SubKey), "UpdateRootUrl", APPSetting.UpdateRootUrl)

            ' These names match the short names read in ReadSettingsFromRegistry, so the section
            ' passed here should be the one that method read from.
            SaveSetting(MainKey, CStr(SubKey), "InitialDir", APPSetting.MultiplePallet.InitDir)
            SaveSetting(MainKey, CStr(SubKey), "Enabled", CStr(APPSetting.MultiplePallet.Enabled))
            SaveSetting(MainKey, CStr(SubKey), "UseDefinedStartOffset", CStr(APPSetting.MultiplePallet.UseDefinedStartOffset))
            SaveSetting(MainKey, CStr(SubKey), "PresetDefinedStartOffset", CStr(APPSetting.MultiplePallet.PresetDefinedStartOffset))
            SaveSetting(MainKey, CStr(SubKey), "UseAtStart", CStr(APPSetting.MultiplePallet.UseAtStart))
            SaveSetting(MainKey, CStr(SubKey), "IgnoreDefinedStartOffsetCount", CStr(APPSetting.MultiplePallet.IgnoreDefinedStartOffsetCount))
            ' ProbeValidation is stored under "ControlProbeCalibration", the name
            ' ReadSettingsFromRegistry reads.
            SaveSetting(MainKey, CStr(SubKey), "ControlProbeCalibration", CStr(APPSetting.ProbeValidation))
            SaveSetting(MainKey, CStr(SubKey), "AssignmentParsing", CStr(APPSetting.AssignmentParsing))

            ' OiIniSchreiben runs only after every registry write above has succeeded.
            OiIniSchreiben()

        Catch ex As UnauthorizedAccessException
            ' Access-denied failures log only the message, while every other exception logs the
            ' stack trace.
            WriteError(ex.Message, True, True)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, True)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the stored text for key in the current SubKey section. When the value is missing or
    ''' empty, it writes defaultValue there and returns that instead. For example, with no
    ''' ClampingNumSize value, the first call stores and returns "52", and later calls return "52".
    ''' Non-string defaults are converted to text when the call is made.
    ''' </summary>
    Public Function RegKey(key As String, defaultValue As String) As String
        Try
            ' GetSetting's own default is "", so a missing value and a value stored as "" both
            ' follow the branch that writes the default.
            Dim returnValue As String = GetSetting(MainKey, SubKey, key, "")
            If Not String.IsNullOrEmpty(returnValue) Then
                Return returnValue
            Else
                ' The default is stored on first use, so after one read every key exists in the
                ' section that was current at the time.
                SaveSetting(MainKey, SubKey, key, defaultValue)
                Return defaultValue
            End If
        Catch ex As UnauthorizedAccessException
            ' An access-denied error logs only its message and falls through to return "".
            WriteError(ex.Message, True, True)
        Catch ex As Exception
            If DebugMode Then WriteLogFile($"PRC RegKey: Key = {key}, defaultValue = {defaultValue}", "RegKey")
            WriteError(ex.StackTrace, True, True)
        End Try
        ' This is reached only after an exception. Callers that wrap the result in CInt or CBool
        ' throw on this "", while plain string fields just become empty.
        Return ""
    End Function

    ''' <summary>
    ''' Writes only the two pallet directions to the Settings section. It leaves SubKey pointing at
    ''' that section for later RegKey calls.
    ''' </summary>
    Public Sub RichtungenPalettenlaufSpeichern()

        Try
            SubKey = "\Settings\"
            SaveSetting(MainKey, SubKey, "SpannplatzRichtung", APPSetting.SpannplatzRichtung)
            SaveSetting(MainKey, SubKey, "Reihenrichtung", APPSetting.ReihenRichtung)

        Catch ex As Exception
            WriteError(ex.StackTrace, True, True)
        End Try

    End Sub

    ''' <summary>
    ''' Saves one remembered list, chosen by the run type name. The names are compared
    ''' case-insensitively, so "einzellauf" matches "Einzellauf". A name that matches none of the
    ''' three writes nothing. For the multiple run only the list is saved, not the order. The
    ''' current SubKey is used as it stands.
    ''' </summary>
    Public Sub SaveLoadedListToRegistry(runType As String)
        Try
            With APPSetting.GeladeneListe
                If runType.Equals("Einzellauf", StringComparison.InvariantCultureIgnoreCase) Then
                    SaveSetting(MainKey, SubKey, "GeladeneListe.Einzellauf", .Einzellauf)

                ElseIf runType.Equals("Mehrfachlauf", StringComparison.InvariantCultureIgnoreCase) Then
                    ' Only Mehrfachlauf.Liste is written. Mehrfachlauf.Messauftrag is saved by
                    ' WriteSettingsToRegistry.
                    SaveSetting(MainKey, SubKey, "GeladeneListe.Mehrfachlauf.Liste", .Mehrfachlauf.Liste)
                ElseIf runType.Equals("Palettenlauf", StringComparison.InvariantCultureIgnoreCase) Then
                    SaveSetting(MainKey, SubKey, "GeladeneListe.Palettenlauf", .Palettenlauf)
                End If
            End With
        Catch ex As Exception
            ' A runType of Nothing throws on Equals, and that exception is logged here along with
            ' failed writes.
            WriteError(ex.StackTrace, True, True)
        End Try
    End Sub

#End Region

#End Region

End Module
