Imports System.IO
Imports System.Text

Module Mdl_SettingsIniFile

#Region "Ini File lesen und schreiben"

  ''' <summary>
  ''' Reads one value into lpReturnedString and returns how many characters were copied, not
  ''' counting the terminating null. If the section or key is missing, lpDefault is copied instead,
  ''' so the caller always gets either the stored text or its own default. The Ansi form converts
  ''' strings to the system code page, so characters outside that code page do not survive a write
  ''' and read back.
  ''' </summary>
  <Runtime.InteropServices.DllImport("kernel32.dll", CharSet:=Runtime.InteropServices.CharSet.Ansi)>
  Private Function GetPrivateProfileStringA(ByVal lpAppName As String,
                                                                             ByVal lpKeyName As String,
                                                                             ByVal lpDefault As String,
                                                                             ByVal lpReturnedString As StringBuilder,
                                                                             ByVal nSize As Integer,
                                                                             ByVal lpFileName As String) As Integer
  End Function

  ''' <summary>
  ''' Creates the section and key when absent and replaces the value when present, creating the file
  ''' if needed. Windows reports failure only through the Integer return value, never as an
  ''' exception.
  ''' </summary>
  <Runtime.InteropServices.DllImport("kernel32.dll", CharSet:=Runtime.InteropServices.CharSet.Ansi)>
  Private Function WritePrivateProfileStringA(ByVal lpSection As String,
                                                                               ByVal lpKeyName As String,
                                                                               ByVal lpString As String,
                                                                               ByVal lpFileName As String) As Integer
  End Function

  ''' <summary>
  ''' Same Win32 entry point as WritePrivateProfileStringA, but declared with Integer parameters so
  ''' that passing 0 sends null pointers. A null key name makes Windows remove the whole section
  ''' from the file.
  ''' </summary>
  Private Declare Ansi Function DeletePrivateProfileSection Lib "kernel32.dll" Alias "WritePrivateProfileStringA" (ByVal Section As String,
                                                                                                                  ByVal NoKey As Integer,
                                                                                                                  ByVal NoSetting As Integer,
                                                                                                                  ByVal FileName As String) As Integer

  ''' <summary>
  ''' Fills an unmanaged buffer with the file's section names, each ending in a null, with an extra
  ''' null after the last one. The caller must allocate and free the buffer and split the names
  ''' itself.
  ''' </summary>
  Private Declare Ansi Function GetPrivateProfileSectionNames Lib "kernel32.dll" (ByVal lpszReturnBuffer As IntPtr,
                                                                                  ByVal nSize As Integer,
                                                                                  ByVal lpFileName As String) As Integer

  ''' <summary>
  ''' File name used by the read, write and list-saving methods below. IniPath builds its path from
  ''' the assembly name instead of the product name, so both refer to the same file only when those
  ''' two names are equal.
  ''' </summary>
  Private ReadOnly IniFileName As String = $"{Application.ProductName}.ini"

  ''' <summary>
  ''' Returns the value of Key in Section, or defaultValue when the key is absent, with German and
  ''' English boolean words normalised so callers can pass the result straight to CBool. Callers
  ''' pass Integer and Boolean literals as the default, and VB converts them to strings first, so 2
  ''' arrives as "2" and True as "True". On an exception it logs the error and returns an empty
  ''' string, so a CBool or CInt in the caller then throws.
  ''' </summary>
  Public Function IniRead(ByRef Section As String,
                          ByRef Key As String,
                          Optional ByRef defaultValue As String = "",
                          Optional ByRef IniFile As String = "") As String
    Try

      ' The capacity of 256 is passed as nSize, so the API copies at most 255 characters and
      ' longer stored values come back cut short.
      Dim temp As StringBuilder = New StringBuilder(256)

      Dim iBytesLen As Integer

      ' An explicit file always wins. Only an empty or Nothing argument falls back to IniPath.
      Dim aIniFile As String = If(String.IsNullOrEmpty(IniFile), IniPath(), IniFile)

      'Achtung, immer GetPrivateProfileStringA (ANSI) verwenden, weil in der Core.dll nur diese Anweisung vorhanden ist.
      iBytesLen = GetPrivateProfileStringA(Section, Key, defaultValue, temp, temp.Capacity, aIniFile)  'Abrufen des Wertes für den Key

      ' Keeps only as many characters as the API reports as copied.
      Dim s As String = Strings.Left(temp.ToString, iBytesLen)
      ' The comparison ignores case, so "Wahr", "TRUE" and "falsch" are all recognised. For
      ' example "Wahr" becomes "wahr", matches the second case and comes back as "True". Any other
      ' text, including numbers and paths, is returned unchanged.
      Select Case s.ToLowerInvariant
        Case "falsch", "false"
          Return False.ToString
        Case "wahr", "true"
          Return True.ToString
        Case Else
          Return s
      End Select

    Catch ex As Exception
      WriteError(ex.StackTrace, True, True)
    End Try
    Return ""
  End Function

  ''' <summary>
  ''' Writes value under key exactly as IniWrite does; whether anything is removed depends on the
  ''' arguments. With Nothing as value the Win32 call deletes the key, and with Nothing as key it
  ''' deletes the whole section. An empty iniFile targets IniPath.
  ''' </summary>
  Public Sub DeleteSection(ByRef section As String,
                           ByRef key As String,
                           ByRef value As String,
                           Optional ByRef iniFile As String = "")

    Try

      Dim aIniFile As String = If(String.IsNullOrEmpty(iniFile), IniPath(), iniFile)

      WritePrivateProfileStringA(section, key, value, aIniFile)

    Catch ex As Exception
      WriteError(ex.StackTrace, True, True)
    End Try

  End Sub

  ''' <summary>
  ''' Stores value under key in section, creating both if needed. Boolean and Integer arguments
  ''' arrive as strings converted by VB, so True is stored as "True" and 5 as "5", which IniRead
  ''' followed by CBool or CInt turns back into the original values. Windows reports a refused write
  ''' only through the return value, which is discarded here, so such a failure reaches neither
  ''' Catch block.
  ''' </summary>
  Public Sub IniWrite(ByRef section As String,
                      ByRef key As String,
                      ByRef value As String,
                      Optional ByRef iniFile As String = "")
    Try

      Dim aIniFile As String = If(String.IsNullOrEmpty(iniFile), IniPath(), iniFile)

      WritePrivateProfileStringA(section, key, value, aIniFile)

    Catch ex As UnauthorizedAccessException
      ' Access errors log only the message, and every other exception logs only the stack trace.
      WriteError(ex.Message, True, True)
    Catch ex As Exception
      WriteError(ex.StackTrace, True, True)
    End Try
  End Sub

  ''' <summary>
  ''' Fills APPSetting and a few module-level values from the shared settings file, using the given
  ''' default for every missing key. All reads share one Try, so the first exception ends the
  ''' method, for example CInt on a non-numeric ShutDownCounter. Settings read before that point
  ''' keep their new values, and the rest keep whatever they held before the call.
  ''' </summary>
  Public Sub ReadSettingsFromIniFile()

    Try

      Dim inidatei As String = Path.Combine(APPSetting.FolderAlleEinstellungen, IniFileName)

      ' A network or mapped settings folder that does not answer within the 3000 timeout is
      ' replaced by the file of the same name in the per-user folder. A local folder is used
      ' without any check.
      If Mdl_NetworkPath.IsNetworkOrMappedPath(APPSetting.FolderAlleEinstellungen) Then
        If Not Mdl_NetworkPath.NetworkPathIsAvailable(Path.GetDirectoryName(inidatei), 3000) Then inidatei = Path.Combine(APPSetting.FolderAlleUserEinstellungen, IniFileName)
      End If

      With APPSetting

        .ProgrammeFilternNach = IniRead("AppSettings", "ProgrammeFilternNach", 2, inidatei)
        .GeladeneListe.Einzellauf = IniRead("AppSettings", "GeladeneListe.Einzellauf", "", inidatei)
        .GeladeneListe.Mehrfachlauf.Liste = IniRead("AppSettings", "GeladeneListe.Mehrfachlauf.Liste", "", inidatei)
        .GeladeneListe.Mehrfachlauf.Messauftrag = IniRead("AppSettings", "GeladeneListe.Mehrfachlauf.Messauftrag", "", inidatei)
        .GeladeneListe.Palettenlauf = IniRead("AppSettings", "GeladeneListe.Palettenlauf", "", inidatei)

        ' CBool accepts the "True" or "False" that IniRead produces, and also numeric text such as
        ' "0" or "1". Any other text throws.
        .SaveCloseProgramOptionEverytime = CBool(IniRead("AppSettings", "SaveCloseProgramOptionEverytime", True, inidatei))

        ' The default is concatenated without a separator, so it points inside the user folder
        ' only if FolderAlleUserEinstellungen ends with a path separator.
        .BarcodeFileForReading = IniRead("AppSettings", "BarcodeFileForReading", APPSetting.FolderAlleUserEinstellungen & "BarcodeStartFile.txt", inidatei)
        .StartBarcodeReadingByHand = CBool(IniRead("AppSettings", "StartBarcodeReadingByHand", True, inidatei))
        .ReadBarcodeFromFile = CBool(IniRead("AppSettings", "ReadBarcodeFromFile", False, inidatei))
        .MessungMitLokalerProgrammKopie = CBool(IniRead("AppSettings", "MessungMitLokalerProgrammKopie", False, inidatei))
        .ProgrammDefaultPath = IniRead("AppSettings", "ProgrammDefaultPath", APPSetting.FolderAlleUserEinstellungen, inidatei)
        ' Listenpfad has no leading dot, so it is a variable outside APPSetting even inside the
        ' With block. The same holds for PfadBildEinzelllauf and BarcodeSplitParameter below.
        Listenpfad = IniRead("AppSettings", "Listenpfad", APPSetting.FolderAlleUserEinstellungen, inidatei)

        .RunExternalApplication.AplicationFullName = IniRead("AppSettings", "RunExternalApplication.AplicationFullName", "...", inidatei)
        .RunExternalApplication.Run = CBool(IniRead("AppSettings", "RunExternalApplication.Run", False, inidatei))

        .SettingsReadOnly = CBool(IniRead("AppSettings", "SettingsReadOnly", False, inidatei))

        .ShutDownCounter = CInt(IniRead("AppSettings", "ShutDownCounter", 0, inidatei))

        .WaitTimeOnStartPCDMIS = CInt(IniRead("AppSettings", "WaitTimeOnStartPCDMIS", 5, inidatei))
        .CancelTraceName = IniRead("AppSettings", "CancelTraceName", "", inidatei)
        ' Several keys differ from their property names. WarningLimit feeds WarnGrenze,
        ' ControlProbeCalibration feeds ProbeValidation, MehrfaherLaufGesperrt feeds
        ' ProgrammAuswahlSperren, and FarbeGemessen feeds FarbeGemessen_IO. WriteSettingsToIniFile
        ' uses the same key names, and renaming a key on only one side makes the value fall back
        ' to its default.
        .WarnGrenze = IniRead("AppSettings", "WarningLimit", "", inidatei)
        .CloseRoutineWhenConfigDone = CBool(IniRead("AppSettings", "CloseRoutineWhenConfigDone", False, inidatei))
        .AnzahlDerZeilenDieBeimVarieblenInsProgrammSchreibenDurchsuchtWerdenObExistieren = CInt(IniRead("AppSettings", "AnzahlDerZeilenDieBeimVarieblenInsProgrammSchreibenDurchsuchtWerdenObExistieren", 10, inidatei))
        .PCDMIS_AutoStart = CBool(IniRead("AppSettings", "PCDMIS_AutoStart", False, inidatei))
        .PCDMIS_Unsichtbar = CBool(IniRead("AppSettings", "PCDMIS_Unsichtbar", False, inidatei))

        .ProbeValidation = CBool(IniRead("AppSettings", "ControlProbeCalibration", False, inidatei))

        .AssignmentParsing = CBool(IniRead("AppSettings", "AssignmentParsing", True, inidatei))

        .BarCodeImmerWaehlbar = CBool(IniRead("AppSettings", "BarCodeImmerWaehlbar", True, inidatei))
        .AnzeigeDauerBarcodeStart = CInt(IniRead("AppSettings", "AnzeigeDauerBarcodeStart", 1, inidatei))
        .BildBeiBCAnzeigen = CBool(IniRead("AppSettings", "BildBeiBCAnzeigen", True, inidatei))
        .LogDateiSchreiben = CBool(IniRead("AppSettings", "LogDateiSchreiben", False, inidatei))

        .APPImmerVorne = CBool(IniRead("AppSettings", "APPImmerVorne", False, inidatei))
        .APP_Minimieren = CBool(IniRead("AppSettings", "APP_Minimieren", False, inidatei))
        .AufBarCodeFokusSetzen = CBool(IniRead("AppSettings", "AufBarCodeFokusSetzen", False, inidatei))

        ' Colours are stored as the signed decimal form of their ARGB value, which is what
        ' WriteSettingsToIniFile writes. For example, Orange is 0xFFFFA500 and is stored as
        ' -23296. Color.FromArgb turns the number back into an unnamed colour with the same ARGB
        ' value.
        .FarbeInMessung = Color.FromArgb(CInt(IniRead("AppSettings", "FarbeInMessung", Color.Orange.ToArgb.ToString(), inidatei)))
        .FarbeGemessen_IO = Color.FromArgb(CInt(IniRead("AppSettings", "FarbeGemessen", Color.GreenYellow.ToArgb.ToString(), inidatei)))
        .FarbeGemessen_NIO = Color.FromArgb(CInt(IniRead("AppSettings", "FarbeGemessen_NIO", Color.Red.ToArgb.ToString(), inidatei)))
        .FarbeGemessen_Crit = Color.FromArgb(CInt(IniRead("AppSettings", "FarbeGemessen_Crit", Color.Yellow.ToArgb.ToString(), inidatei)))
        .FarbeGemessen_IOEinzell = Color.FromArgb(CInt(IniRead("AppSettings", "FarbeGemessenEinzell", Color.GreenYellow.ToArgb.ToString(), inidatei)))
        .FarbeGemessen_NIOEinzell = Color.FromArgb(CInt(IniRead("AppSettings", "FarbeGemessen_NIOEinzell", Color.Red.ToArgb.ToString(), inidatei)))
        .FarbeGemessen_CritEinzel = Color.FromArgb(CInt(IniRead("AppSettings", "FarbeGemessen_CritEinzel", Color.Yellow.ToArgb.ToString(), inidatei)))
        .FarbeMessen = Color.FromArgb(CInt(IniRead("AppSettings", "FarbeMessen", Color.YellowGreen.ToArgb.ToString(), inidatei)))
        .FarbeNichtMessen = Color.FromArgb(CInt(IniRead("AppSettings", "FarbeNichtMessen", Color.Red.ToArgb.ToString(), inidatei)))

        ' With SettingsMovedToPublic set, a FarbeMessen still equal to DarkGreen is replaced by
        ' Turquoise, and a FarbeInMessung still equal to Yellow is replaced by Orange. Every other
        ' stored colour is kept.
        If SettingsMovedToPublic Then
          ' Both sides are built with FromArgb because Color equality also compares whether a
          ' colour is named. A direct comparison with Color.DarkGreen would never match a colour
          ' read from the file.
          If APPSetting.FarbeMessen = Color.FromArgb(CInt(Color.DarkGreen.ToArgb.ToString)) Then
            APPSetting.FarbeMessen = Color.FromArgb(CInt(Color.Turquoise.ToArgb.ToString))
          End If
          If APPSetting.FarbeInMessung = Color.FromArgb(CInt(Color.Yellow.ToArgb.ToString)) Then
            APPSetting.FarbeInMessung = Color.FromArgb(CInt(Color.Orange.ToArgb.ToString))
          End If
        End If

        .ProgrammkopieAnlegen = CBool(IniRead("AppSettings", "ProgrammkopieAnlegen", False, inidatei))

        .StartMitListeMehrfachlauf = CBool(IniRead("AppSettings", "StartMitListeMehrfachlauf", True, inidatei))
        .StartMitListePalettenlauf = CBool(IniRead("AppSettings", "StartMitListePalettenlauf", True, inidatei))

        .NachProgrammStartRemotePanelAktivierenEinfachlauf = CBool(IniRead("AppSettings", "NachProgrammStartRemotePanelAktivierenEinfachlauf", True, inidatei))
        .NachProgrammStartRemotePanelAktivierenMehrfachlauf = CBool(IniRead("AppSettings", "NachProgrammStartRemotePanelAktivierenMehrfachlauf", True, inidatei))
        .NachProgrammStartRemotePanelAktivierenPalettenlauf = CBool(IniRead("AppSettings", "NachProgrammStartRemotePanelAktivierenPalettenlauf", True, inidatei))

        .LetzteVariablenAutomatischUebernehmen = CBool(IniRead("AppSettings", "LetzteVariablenAutomatischUebernehmen", False, inidatei))
        ' Each Name_ value goes through CInt, so the file must hold a whole number here; a missing
        ' key gives 0.
        .Name_1 = CInt(IniRead("AppSettings", "Name_1", 0, inidatei))
        .Name_2 = CInt(IniRead("AppSettings", "Name_2", 0, inidatei))
        .Name_3 = CInt(IniRead("AppSettings", "Name_3", 0, inidatei))
        .Name_4 = CInt(IniRead("AppSettings", "Name_4", 0, inidatei))

        .ProgrammkopiePfadGesetzt = CBool(IniRead("AppSettings", "ProgrammkopiePfadGesetzt", False, inidatei))
        .ProgrammkopiePfad = IniRead("AppSettings", "ProgrammkopiePfad", "", inidatei)

        .VerzoegerungsZeitBeimBCStart = CInt(IniRead("AppSettings", "VerzoegerungsZeitBeimBCStart", 1, inidatei))

        .UebergebenImEinzelllauf = CBool(IniRead("AppSettings", "UebergebenImEinzelllauf", False, inidatei))
        .UebergebenImMehrfachlauf = CBool(IniRead("AppSettings", "UebergebenImMehrfachlauf", False, inidatei))
        .UebergebenImPalettenlauf = CBool(IniRead("AppSettings", "UebergebenImPalettenlauf", True, inidatei))
        .LoadDefaultValuesPallet = CBool(IniRead("AppSettings", "LoadDefaultValuesPallet", False, inidatei))
        .KurzberichtAnzeigen = CBool(IniRead("AppSettings", "KurzberichtAnzeigen", True, inidatei))

        .ProgrammMitDoppelklickStarten = CBool(IniRead("AppSettings", "ProgrammMitDoppelklickStarten", False, inidatei))
        .BarcodeNichtSplitten = CBool(IniRead("AppSettings", "BarcodeNichtSplitten", True, inidatei))

        .StartProgrammNameEinfachlauf = IniRead("AppSettings", "StartProgrammNameEinfachlauf", "...", inidatei)

        .NachEinscannenImmerEinProgrammStartenEinfachlauf = CBool(IniRead("AppSettings", "NachEinscannenImmerEinProgrammStartenEinfachlauf", False, inidatei))

        .StartProgrammNamePalettenlauf = IniRead("AppSettings", "StartProgrammNamePalettenlauf", "...", inidatei)

        .NachEinscannenImmerEinProgrammStartenPalettenlauf = CBool(IniRead("AppSettings", "NachEinscannenImmerEinProgrammStartenPalettenlauf", False, inidatei))

        .BestaetigungBeiPPStartMitBCOhneBestaetigungEinfachlauf = CBool(IniRead("AppSettings", "BestaetigungBeiPPStartMitBCOhneBestaetigungEinfachlauf", False, inidatei))
        ' The multi-run value is stored under the key without a run-type suffix, here, in the
        ' writer and in PCDOI.ini alike.
        .BestaetigungBeiPPStartMitBCOhneBestaetigungMehrfachlauf = CBool(IniRead("AppSettings", "BestaetigungBeiPPStartMitBCOhneBestaetigung", False, inidatei))
        .BestaetigungBeiPPStartMitBCOhneBestaetigungPalettenlauf = CBool(IniRead("AppSettings", "BestaetigungBeiPPStartMitBCOhneBestaetigungPalettenlauf", False, inidatei))

        .BestaetigungBeiPPStartManuellOhneBestaetigungEinfachlauf = CBool(IniRead("AppSettings", "BestaetigungBeiPPStartManuellOhneBestaetigungEinfachlauf", False, inidatei))
        .BestaetigungBeiPPStartManuellOhneBestaetigungPalettenlauf = CBool(IniRead("AppSettings", "BestaetigungBeiPPStartManuellOhneBestaetigungPalettenlauf", False, inidatei))

        .NachLadenVomProgrammZuVorrichtungWechseln = CBool(IniRead("AppSettings", "NachLadenVomProgrammZuVorrichtungWechseln", False, inidatei))
        .ShowImageAfterLoadRoutine = CBool(IniRead("AppSettings", "ShowImageAfterLoadRoutine", False, inidatei))
        .ZuletztVerwendeteVariablenwertFuerJedesProgrammVorschlagen = CBool(IniRead("AppSettings", "ZuletztVerwendeteVariablenwertFuerJedesProgrammVorschlagen", False, inidatei))

        .ParameterEingabemoeglichkeitBeiPalettenlaufSperren = CBool(IniRead("AppSettings", "ParameterEingabemoeglichkeitBeiPalettenlaufSperren", False, inidatei))

        .ShowClampingNumber = CBool(IniRead("AppSettings", "ShowClampingNumber", False, inidatei))
        ' CDbl parses with the current culture, so a fractional size such as 52.5 is read
        ' according to that culture's decimal separator. WriteSettingsToIniFile only writes this
        ' key when it is missing.
        .ClampingNumSize = CDbl(IniRead("AppSettings", "ClampingNumSize", CStr(52), inidatei))

        .ProgrammAuswahlSperren = CBool(IniRead("AppSettings", "MehrfaherLaufGesperrt", False, inidatei))
        .OriginAfterAbortMulti = CBool(IniRead("AppSettings", "OriginAfterAbortMulti", False, inidatei))
        .OriginAfterAbortPallet = CBool(IniRead("AppSettings", "OriginAfterAbortPallet", False, inidatei))

        .AbortOptionsMulti.Restart = CBool(IniRead("AppSettings", "AbortOptionsMulti.Restart", True, inidatei))
        .AbortOptionsMulti.NextMR = CBool(IniRead("AppSettings", "AbortOptionsMulti.NextMR", True, inidatei))
        .AbortOptionsMulti.Abort = CBool(IniRead("AppSettings", "AbortOptionsMulti.Abort", True, inidatei))

        .AbortOptionsPallet.Restart = CBool(IniRead("AppSettings", "AbortOptionsPallet.Restart", True, inidatei))
        .AbortOptionsPallet.NextMR = CBool(IniRead("AppSettings", "AbortOptionsPallet.NextMR", True, inidatei))
        .AbortOptionsPallet.Abort = CBool(IniRead("AppSettings", "AbortOptionsPallet.Abort", True, inidatei))

        .IgnorePcdMsg.MoveWristMulti = CBool(IniRead("AppSettings", "IgnoreMsgMoveWristMulti", False, inidatei))
        .IgnorePcdMsg.MoveWristPallet = CBool(IniRead("AppSettings", "IgnoreMsgMoveWristPallet", False, inidatei))

        ' Each add-on hook has two keys. The plain key holds its on/off flag, and the key ending
        ' in .ListOfUsedMethod holds its method list, which defaults to "Main".
        .UseAddOns.UseAddOnStartOfOperatorInterface.Use = CBool(IniRead("AppSettings", "UseAddOns.UseAddOnStartOfOperatorInterface", False, inidatei))
        .UseAddOns.UseAddOnBeforeProgramStart.Use = CBool(IniRead("AppSettings", "UseAddOns.UseAddOnBeforeProgramStart", False, inidatei))
        .UseAddOns.UseAddOnBeforeProgramClose.Use = CBool(IniRead("AppSettings", "UseAddOns.UseAddOnBeforeProgramClose", False, inidatei))
        .UseAddOns.UseAddOnIfProgramClosed.Use = CBool(IniRead("AppSettings", "UseAddOns.UseAddOnIfProgramClosed", False, inidatei))
        .UseAddOns.UseAddOnAfterReceivedDataFromBarCodeReader.Use = CBool(IniRead("AppSettings", "UseAddOns.UseAddOnAfterReceivedDataFromBarCodeReader", False, inidatei))
        .UseAddOns.UseAddOnAfterCreatingFileForSettingsByPalletRun.Use = CBool(IniRead("AppSettings", "UseAddOns.UseAddOnAfterCreatingFileForSettingsByPalletRun", False, inidatei))
        .UseAddOns.UseAddOnAfterReceivedDataFromBarCodeReaderForTextBox.Use = CBool(IniRead("AppSettings", "UseAddOns.UseAddOnAfterReceivedDataFromBarCodeReaderForTextBox", False, inidatei))
        .UseAddOns.UseAddOnAfterPartProgramWasOpen.Use = CBool(IniRead("AppSettings", "UseAddOns.UseAddOnAfterPartProgramWasOpen", False, inidatei))
        .UseAddOns.UseAddOnAfterClosingOfPictureForm.Use = CBool(IniRead("AppSettings", "UseAddOns.UseAddOnAfterClosingOfPictureForm", False, inidatei))

        .UseAddOns.UseAddOnStartOfOperatorInterface.ListOfUsedMethod = IniRead("AppSettings", "UseAddOns.UseAddOnStartOfOperatorInterface.ListOfUsedMethod", "Main", inidatei)
        .UseAddOns.UseAddOnBeforeProgramStart.ListOfUsedMethod = IniRead("AppSettings", "UseAddOns.UseAddOnBeforeProgramStart.ListOfUsedMethod", "Main", inidatei)
        .UseAddOns.UseAddOnBeforeProgramClose.ListOfUsedMethod = IniRead("AppSettings", "UseAddOns.UseAddOnBeforeProgramClose.ListOfUsedMethod", "Main", inidatei)
        .UseAddOns.UseAddOnIfProgramClosed.ListOfUsedMethod = IniRead("AppSettings", "UseAddOns.UseAddOnIfProgramClosed.ListOfUsedMethod", "Main", inidatei)
        .UseAddOns.UseAddOnAfterReceivedDataFromBarCodeReader.ListOfUsedMethod = IniRead("AppSettings", "UseAddOns.UseAddOnAfterReceivedDataFromBarCodeReader.ListOfUsedMethod", "Main", inidatei)
        .UseAddOns.UseAddOnAfterReceivedDataFromBarCodeReaderForTextBox.ListOfUsedMethod = IniRead("AppSettings", "UseAddOns.UseAddOnAfterReceivedDataFromBarCodeReaderForTextBox.ListOfUsedMethod", "Main", inidatei)
        .UseAddOns.UseAddOnAfterCreatingFileForSettingsByPalletRun.ListOfUsedMethod = IniRead("AppSettings", "UseAddOns.UseAddOnAfterCreatingFileForSettingsByPalletRun.ListOfUsedMethod", "Main", inidatei)
        .UseAddOns.UseAddOnAfterPartProgramWasOpen.ListOfUsedMethod = IniRead("AppSettings", "UseAddOns.UseAddOnAfterPartProgramWasOpen.ListOfUsedMethod", "Main", inidatei)
        .UseAddOns.UseAddOnAfterPartProgramWasOpen.ListOfUsedMethod = IniRead("AppSettings", "UseAddOns.UseAddOnAfterPartProgramWasOpen.ListOfUsedMethod", "Main", inidatei)
        .UseAddOns.UseAddOnAfterClosingOfPictureForm.ListOfUsedMethod = IniRead("AppSettings", "UseAddOns.UseAddOnAfterClosingOfPictureForm.ListOfUsedMethod", "Main", inidatei)

        .BarCodeStatus.ActivateLastStatus = CBool(IniRead("AppSettings", "BarCodeStatus.ActivateLastStatus", False, inidatei))
        .BarCodeStatus.LastStatus = CBool(IniRead("AppSettings", "BarCodeStatus.LastStatus", False, inidatei))

        ' The default is the Options of a new ClsUse joined with commas, so a file without
        ' UseOptions yields that full option list.
        Dim optionsList As ClsUse = New ClsUse
        .UseOptions = IniRead("AppSettings", "UseOptions", String.Join(",", optionsList.Options), inidatei)
        .UpdateRootUrl = IniRead("AppSettings", "UpdateRootUrl", UpdateRootUrlDefault, inidatei)

        ' These keys live in their own MultiPallet section. The same names under AppSettings would
        ' not be found.
        .MultiplePallet.InitDir = IniRead("MultiPallet", "InitialDir", "", inidatei)
        .MultiplePallet.Enabled = CBool(IniRead("MultiPallet", "Enabled", True, inidatei))
        .MultiplePallet.UseAtStart = CBool(IniRead("MultiPallet", "UseAtStart", False, inidatei))
        .MultiplePallet.UseDefinedStartOffset = CBool(IniRead("MultiPallet", "UseDefinedStartOffset", False, inidatei))
        .MultiplePallet.PresetDefinedStartOffset = CBool(IniRead("MultiPallet", "PresetDefinedStartOffset", True, inidatei))
        .MultiplePallet.IgnoreDefinedStartOffsetCount = CBool(IniRead("MultiPallet", "IgnoreDefinedStartOffsetCount", False, inidatei))

        PfadBildEinzelllauf = IniRead("AppSettings", "PfadBildEinzelllauf", APPSetting.FolderAlleUserEinstellungen, inidatei)

        ' The split rule is stored as a count plus four parallel arrays, with one key per index.
        ' For example, VariablenAnzahl = 3 reads VariablenIDs_0 to VariablenIDs_2 and likewise for
        ' the other three arrays. All arrays are sized from the same count, so index i in each
        ' array belongs to the same variable.
        With BarcodeSplitParameter
          .MusterType = CInt(IniRead("AppSettings", "BarcodeSplitParameter.MusterType", CStr(0), inidatei))
          .TrennString = IniRead("AppSettings", "BarcodeSplitParameter.TrennString", "-", inidatei)
          .VariablenAnzahl = CInt(IniRead("AppSettings", "BarcodeSplitParameter.VariablenAnzahl", CStr(0), inidatei))
          ' Redimensioning to count - 1 gives exactly count elements. A count of 0 gives empty
          ' arrays and the loops do nothing, while a negative count makes ReDim throw.
          ReDim .VariablenIDs(.VariablenAnzahl - 1)
          For i = 0 To .VariablenAnzahl - 1
            ' A missing index key yields an empty string, never Nothing.
            .VariablenIDs(i) = IniRead("AppSettings", "BarcodeSplitParameter.VariablenIDs_" & i, "", inidatei)
          Next
          ReDim .VariablenNummern(.VariablenAnzahl - 1)
          For i = 0 To .VariablenAnzahl - 1
            .VariablenNummern(i) = IniRead("AppSettings", "BarcodeSplitParameter.VariablenNummern_" & i, "", inidatei)
          Next
          ReDim .AbschnittsLaenge(.VariablenAnzahl - 1)
          For i = 0 To .VariablenAnzahl - 1
            .AbschnittsLaenge(i) = IniRead("AppSettings", "BarcodeSplitParameter.AbschnittsLaenge_" & i, "", inidatei)
          Next
          ReDim .AbschnittStart(.VariablenAnzahl - 1)
          For i = 0 To .VariablenAnzahl - 1
            .AbschnittStart(i) = IniRead("AppSettings", "BarcodeSplitParameter.AbschnittStart_" & i, "", inidatei)
          Next
        End With

      End With

    Catch ex As Exception
      WriteError(ex.StackTrace, True, True)
    End Try

  End Sub

  ''' <summary>
  ''' Writes APPSetting and the module-level values back under the keys that ReadSettingsFromIniFile
  ''' reads. For a local settings folder each key goes straight into the shared file. For a network
  ''' or mapped folder every key is first written to a Temp-suffixed file in the per-user folder,
  ''' and that file is moved over the shared one only after all writes succeed. Any exception before
  ''' the move leaves the shared file unchanged and the temp file in place.
  ''' </summary>
  Public Sub WriteSettingsToIniFile()

    ' Fixed at True and used only as the value that pruefen is compared with in the
    ' split-parameter loops.
    Dim ich As Boolean = True

    Try

      Dim pruefen As Boolean = False

      ' Without a network path, inidateiAlle stays Nothing, every write lands directly in this
      ' file and no move happens.
      Dim inidatei As String = Path.Combine(APPSetting.FolderAlleEinstellungen, IniFileName)
      Dim inidateiAlle As String = Nothing
      If Mdl_NetworkPath.IsNetworkOrMappedPath(APPSetting.FolderAlleEinstellungen) Then
        ' The move at the end replaces the whole shared file with this temp file. A key therefore
        ' reaches the share only if the temp file holds it at that point.
        inidatei = Path.Combine(APPSetting.FolderAlleUserEinstellungen, $"{IniFileName}Temp")
        inidateiAlle = Path.Combine(APPSetting.FolderAlleEinstellungen, IniFileName)
      End If

      With APPSetting

        IniWrite("AppSettings", "SettingsReadOnly", .SettingsReadOnly, inidatei)

        IniWrite("AppSettings", "ProgrammeFilternNach", .ProgrammeFilternNach, inidatei)

        IniWrite("AppSettings", "WarningLimit", .WarnGrenze, inidatei)

        IniWrite("AppSettings", "ShutDownCounter", .ShutDownCounter, inidatei)
        IniWrite("AppSettings", "WaitTimeOnStartPCDMIS", .WaitTimeOnStartPCDMIS, inidatei)
        IniWrite("AppSettings", "CancelTraceName", .CancelTraceName, inidatei)

        ' The loaded list names are written only when Freigabe is set. Otherwise these keys keep
        ' whatever the shared file already holds.
        If Freigabe Then
          'Liste speichern:
          Dim tmpfrgbnr As String = .GeladeneListe.Einzellauf
          IniWrite("AppSettings", "GeladeneListe.Einzellauf", tmpfrgbnr, inidatei)
          tmpfrgbnr = .GeladeneListe.Mehrfachlauf.Liste
          IniWrite("AppSettings", "GeladeneListe.Mehrfachlauf.Liste", tmpfrgbnr, inidatei)
          tmpfrgbnr = .GeladeneListe.Mehrfachlauf.Messauftrag
          IniWrite("AppSettings", "GeladeneListe.Mehrfachlauf.Messauftrag", tmpfrgbnr, inidatei)
          tmpfrgbnr = .GeladeneListe.Palettenlauf
          IniWrite("AppSettings", "GeladeneListe.Palettenlauf", tmpfrgbnr, inidatei)
        ElseIf inidateiAlle IsNot Nothing Then
          IniWrite("AppSettings", "GeladeneListe.Einzellauf", IniRead("AppSettings", "GeladeneListe.Einzellauf", "", inidateiAlle), inidatei)
          IniWrite("AppSettings", "GeladeneListe.Mehrfachlauf.Liste", IniRead("AppSettings", "GeladeneListe.Mehrfachlauf.Liste", "", inidateiAlle), inidatei)
          IniWrite("AppSettings", "GeladeneListe.Mehrfachlauf.Messauftrag", IniRead("AppSettings", "GeladeneListe.Mehrfachlauf.Messauftrag", "", inidateiAlle), inidatei)
          IniWrite("AppSettings", "GeladeneListe.Palettenlauf", IniRead("AppSettings", "GeladeneListe.Palettenlauf", "", inidateiAlle), inidatei)
        End If

        IniWrite("AppSettings", "MessungMitLokalerProgrammKopie", .MessungMitLokalerProgrammKopie, inidatei)
        IniWrite("AppSettings", "ProgrammDefaultPath", .ProgrammDefaultPath, inidatei)
        IniWrite("AppSettings", "Listenpfad", Listenpfad, inidatei)

        IniWrite("AppSettings", "RunExternalApplication.AplicationFullName", .RunExternalApplication.AplicationFullName, inidatei)
        IniWrite("AppSettings", "RunExternalApplication.Run", .RunExternalApplication.Run, inidatei)

        IniWrite("AppSettings", "SaveCloseProgramOptionEverytime", .SaveCloseProgramOptionEverytime, inidatei)

        IniWrite("AppSettings", "BarcodeFileForReading", .BarcodeFileForReading, inidatei)
        IniWrite("AppSettings", "StartBarcodeReadingByHand", .StartBarcodeReadingByHand, inidatei)
        IniWrite("AppSettings", "ReadBarcodeFromFile", .ReadBarcodeFromFile, inidatei)

        IniWrite("AppSettings", "CloseRoutineWhenConfigDone", .CloseRoutineWhenConfigDone, inidatei)
        IniWrite("AppSettings", "AnzahlDerZeilenDieBeimVarieblenInsProgrammSchreibenDurchsuchtWerdenObExistieren", .AnzahlDerZeilenDieBeimVarieblenInsProgrammSchreibenDurchsuchtWerdenObExistieren, inidatei)
        IniWrite("AppSettings", "PCDMIS_AutoStart", .PCDMIS_AutoStart, inidatei)
        IniWrite("AppSettings", "PCDMIS_Unsichtbar", .PCDMIS_Unsichtbar, inidatei)

        IniWrite("AppSettings", "ControlProbeCalibration", .ProbeValidation, inidatei)
        IniWrite("AppSettings", "AssignmentParsing", .AssignmentParsing, inidatei)

        IniWrite("AppSettings", "BarCodeImmerWaehlbar", .BarCodeImmerWaehlbar, inidatei)
        IniWrite("AppSettings", "AnzeigeDauerBarcodeStart", .AnzeigeDauerBarcodeStart, inidatei)
        IniWrite("AppSettings", "BildBeiBCAnzeigen", .BildBeiBCAnzeigen, inidatei)
        IniWrite("AppSettings", "LogDateiSchreiben", .LogDateiSchreiben, inidatei)

        IniWrite("AppSettings", "MehrfaherLaufGesperrt", .ProgrammAuswahlSperren, inidatei)

        IniWrite("AppSettings", "BestaetigungBeiPPStartMitBCOhneBestaetigungEinfachlauf", .BestaetigungBeiPPStartMitBCOhneBestaetigungEinfachlauf, inidatei)
        IniWrite("AppSettings", "BestaetigungBeiPPStartMitBCOhneBestaetigung", .BestaetigungBeiPPStartMitBCOhneBestaetigungMehrfachlauf, inidatei)
        IniWrite("AppSettings", "BestaetigungBeiPPStartMitBCOhneBestaetigungPalettenlauf", .BestaetigungBeiPPStartMitBCOhneBestaetigungPalettenlauf, inidatei)

        IniWrite("AppSettings", "BestaetigungBeiPPStartManuellOhneBestaetigungEinfachlauf", .BestaetigungBeiPPStartManuellOhneBestaetigungEinfachlauf, inidatei)
        IniWrite("AppSettings", "BestaetigungBeiPPStartManuellOhneBestaetigungPalettenlauf", .BestaetigungBeiPPStartManuellOhneBestaetigungPalettenlauf, inidatei)

        IniWrite("AppSettings", "NachLadenVomProgrammZuVorrichtungWechseln", .NachLadenVomProgrammZuVorrichtungWechseln, inidatei)
        IniWrite("AppSettings", "ShowImageAfterLoadRoutine", .ShowImageAfterLoadRoutine, inidatei)

        IniWrite("AppSettings", "ZuletztVerwendeteVariablenwertFuerJedesProgrammVorschlagen", .ZuletztVerwendeteVariablenwertFuerJedesProgrammVorschlagen, inidatei)

        IniWrite("AppSettings", "ProgrammAmEndeSchliessen", .ProgrammAmEndeSchliessen, inidatei)
        IniWrite("AppSettings", "VariableCurRunImPPAktuallisieren", .VariableCurRunImPPAktuallisieren, inidatei)
        IniWrite("AppSettings", "KommentarVariableAktuallisieren", .KommentarVariableAktuallisieren, inidatei)

        IniWrite("AppSettings", "APPImmerVorne", .APPImmerVorne, inidatei)
        IniWrite("AppSettings", "APP_Minimieren", .APP_Minimieren, inidatei)
        IniWrite("AppSettings", "AufBarCodeFokusSetzen", .AufBarCodeFokusSetzen, inidatei)

        ' Written as ToArgb decimal strings, the exact form the reader passes to CInt and
        ' Color.FromArgb.
        IniWrite("AppSettings", "FarbeInMessung", .FarbeInMessung.ToArgb.ToString, inidatei)
        IniWrite("AppSettings", "FarbeGemessenEinzell", .FarbeGemessen_IOEinzell.ToArgb.ToString, inidatei)
        IniWrite("AppSettings", "FarbeGemessen_NIOEinzell", .FarbeGemessen_NIOEinzell.ToArgb.ToString, inidatei)
        IniWrite("AppSettings", "FarbeGemessen_CritEinzel", .FarbeGemessen_CritEinzel.ToArgb.ToString, inidatei)
        IniWrite("AppSettings", "FarbeGemessen", .FarbeGemessen_IO.ToArgb.ToString, inidatei)
        IniWrite("AppSettings", "FarbeGemessen_NIO", .FarbeGemessen_NIO.ToArgb.ToString, inidatei)
        IniWrite("AppSettings", "FarbeGemessen_Crit", .FarbeGemessen_Crit.ToArgb.ToString, inidatei)
        IniWrite("AppSettings", "FarbeMessen", .FarbeMessen.ToArgb.ToString, inidatei)
        IniWrite("AppSettings", "FarbeNichtMessen", .FarbeNichtMessen.ToArgb.ToString, inidatei)

        IniWrite("AppSettings", "ProgrammkopieAnlegen", .ProgrammkopieAnlegen, inidatei)

        IniWrite("AppSettings", "StartMitListeMehrfachlauf", .StartMitListeMehrfachlauf, inidatei)
        IniWrite("AppSettings", "StartMitListePalettenlauf", .StartMitListePalettenlauf, inidatei)

        IniWrite("AppSettings", "NachProgrammStartRemotePanelAktivierenEinfachlauf", .NachProgrammStartRemotePanelAktivierenEinfachlauf, inidatei)
        IniWrite("AppSettings", "NachProgrammStartRemotePanelAktivierenMehrfachlauf", .NachProgrammStartRemotePanelAktivierenMehrfachlauf, inidatei)
        IniWrite("AppSettings", "NachProgrammStartRemotePanelAktivierenPalettenlauf", .NachProgrammStartRemotePanelAktivierenPalettenlauf, inidatei)

        IniWrite("AppSettings", "LetzteVariablenAutomatischUebernehmen", .LetzteVariablenAutomatischUebernehmen, inidatei)
        IniWrite("AppSettings", "Name_1", .Name_1, inidatei)
        IniWrite("AppSettings", "Name_2", .Name_2, inidatei)
        IniWrite("AppSettings", "Name_3", .Name_3, inidatei)
        IniWrite("AppSettings", "Name_4", .Name_4, inidatei)

        IniWrite("AppSettings", "ProgrammkopiePfadGesetzt", .ProgrammkopiePfadGesetzt, inidatei)
        IniWrite("AppSettings", "ProgrammkopiePfad", .ProgrammkopiePfad, inidatei)

        IniWrite("AppSettings", "VerzoegerungsZeitBeimBCStart", .VerzoegerungsZeitBeimBCStart, inidatei)

        IniWrite("AppSettings", "UebergebenImEinzelllauf", .UebergebenImEinzelllauf, inidatei)
        IniWrite("AppSettings", "UebergebenImMehrfachlauf", .UebergebenImMehrfachlauf, inidatei)
        IniWrite("AppSettings", "UebergebenImPalettenlauf", .UebergebenImPalettenlauf, inidatei)
        IniWrite("AppSettings", "LoadDefaultValuesPallet", .LoadDefaultValuesPallet, inidatei)
        IniWrite("AppSettings", "KurzberichtAnzeigen", .KurzberichtAnzeigen, inidatei)

        IniWrite("AppSettings", "ProgrammMitDoppelklickStarten", .ProgrammMitDoppelklickStarten, inidatei)
        IniWrite("AppSettings", "BarcodeNichtSplitten", .BarcodeNichtSplitten, inidatei)

        IniWrite("AppSettings", "StartProgrammNameEinfachlauf", .StartProgrammNameEinfachlauf, inidatei)

        IniWrite("AppSettings", "NachEinscannenImmerEinProgrammStartenEinfachlauf", .NachEinscannenImmerEinProgrammStartenEinfachlauf, inidatei)

        IniWrite("AppSettings", "StartProgrammNamePalettenlauf", .StartProgrammNamePalettenlauf, inidatei)

        IniWrite("AppSettings", "NachEinscannenImmerEinProgrammStartenPalettenlauf", .NachEinscannenImmerEinProgrammStartenPalettenlauf, inidatei)

        IniWrite("AppSettings", "ParameterEingabemoeglichkeitBeiPalettenlaufSperren", .ParameterEingabemoeglichkeitBeiPalettenlaufSperren, inidatei)

        IniWrite("AppSettings", "ShowClampingNumber", .ShowClampingNumber, inidatei)
        ' ClampingNumSize is only written when the target file has no entry, and then always as
        ' 52. An existing value is left alone, and the property itself is never written here. On
        ' the network path the check reads the shared file and carries its value into the temp file.
        Dim clampingNumSize As String = IniRead("AppSettings", "ClampingNumSize", "", If(inidateiAlle, inidatei))
        If clampingNumSize = "" Then
          IniWrite("AppSettings", "ClampingNumSize", CStr(52), inidatei)
        ElseIf inidateiAlle IsNot Nothing Then
          IniWrite("AppSettings", "ClampingNumSize", clampingNumSize, inidatei)
        End If

        IniWrite("AppSettings", "OriginAfterAbortMulti", .OriginAfterAbortMulti, inidatei)
        IniWrite("AppSettings", "OriginAfterAbortPallet", .OriginAfterAbortPallet, inidatei)

        IniWrite("AppSettings", "AbortOptionsMulti.Restart", .AbortOptionsMulti.Restart, inidatei)
        IniWrite("AppSettings", "AbortOptionsMulti.NextMR", .AbortOptionsMulti.NextMR, inidatei)
        IniWrite("AppSettings", "AbortOptionsMulti.Abort", .AbortOptionsMulti.Abort, inidatei)
        IniWrite("AppSettings", "AbortOptionsPallet.Restart", .AbortOptionsPallet.Restart, inidatei)
        IniWrite("AppSettings", "AbortOptionsPallet.NextMR", .AbortOptionsPallet.NextMR, inidatei)
        IniWrite("AppSettings", "AbortOptionsPallet.Abort", .AbortOptionsPallet.Abort, inidatei)

        IniWrite("AppSettings", "IgnoreMsgMoveWristMulti", .IgnorePcdMsg.MoveWristMulti, inidatei)
        IniWrite("AppSettings", "IgnoreMsgMoveWristPallet", .IgnorePcdMsg.MoveWristPallet, inidatei)

        IniWrite("AppSettings", "BarCodeStatus.ActivateLastStatus", .BarCodeStatus.ActivateLastStatus, inidatei)
        IniWrite("AppSettings", "BarCodeStatus.LastStatus", .BarCodeStatus.LastStatus, inidatei)

        IniWrite("AppSettings", "PfadBildEinzelllauf", PfadBildEinzelllauf, inidatei)

        IniWrite("AppSettings", "UseAddOns.UseAddOnStartOfOperatorInterface", .UseAddOns.UseAddOnStartOfOperatorInterface.Use, inidatei)
        IniWrite("AppSettings", "UseAddOns.UseAddOnBeforeProgramStart", .UseAddOns.UseAddOnBeforeProgramStart.Use, inidatei)
        IniWrite("AppSettings", "UseAddOns.UseAddOnBeforeProgramClose", .UseAddOns.UseAddOnBeforeProgramClose.Use, inidatei)
        IniWrite("AppSettings", "UseAddOns.UseAddOnIfProgramClosed", .UseAddOns.UseAddOnIfProgramClosed.Use, inidatei)
        IniWrite("AppSettings", "UseAddOns.UseAddOnAfterReceivedDataFromBarCodeReader", .UseAddOns.UseAddOnAfterReceivedDataFromBarCodeReader.Use, inidatei)
        IniWrite("AppSettings", "UseAddOns.UseAddOnAfterReceivedDataFromBarCodeReaderForTextBox", .UseAddOns.UseAddOnAfterReceivedDataFromBarCodeReaderForTextBox.Use, inidatei)
        IniWrite("AppSettings", "UseAddOns.UseAddOnAfterCreatingFileForSettingsByPalletRun", .UseAddOns.UseAddOnAfterCreatingFileForSettingsByPalletRun.Use, inidatei)
        IniWrite("AppSettings", "UseAddOns.UseAddOnAfterPartProgramWasOpen", .UseAddOns.UseAddOnAfterPartProgramWasOpen.Use, inidatei)
        IniWrite("AppSettings", "UseAddOns.UseAddOnAfterClosingOfPictureForm", .UseAddOns.UseAddOnAfterClosingOfPictureForm.Use, inidatei)
        IniWrite("AppSettings", "UseAddOns.UseAddOnStartOfOperatorInterface.ListOfUsedMethod", .UseAddOns.UseAddOnStartOfOperatorInterface.ListOfUsedMethod, inidatei)
        IniWrite("AppSettings", "UseAddOns.UseAddOnBeforeProgramStart.ListOfUsedMethod", .UseAddOns.UseAddOnBeforeProgramStart.ListOfUsedMethod, inidatei)
        IniWrite("AppSettings", "UseAddOns.UseAddOnBeforeProgramClose.ListOfUsedMethod", .UseAddOns.UseAddOnBeforeProgramClose.ListOfUsedMethod, inidatei)
        IniWrite("AppSettings", "UseAddOns.UseAddOnIfProgramClosed.ListOfUsedMethod", .UseAddOns.UseAddOnIfProgramClosed.ListOfUsedMethod, inidatei)
        IniWrite("AppSettings", "UseAddOns.UseAddOnAfterReceivedDataFromBarCodeReader.ListOfUsedMethod", .UseAddOns.UseAddOnAfterReceivedDataFromBarCodeReader.ListOfUsedMethod, inidatei)
        IniWrite("AppSettings", "UseAddOns.UseAddOnAfterReceivedDataFromBarCodeReaderForTextBox.ListOfUsedMethod", .UseAddOns.UseAddOnAfterReceivedDataFromBarCodeReaderForTextBox.ListOfUsedMethod, inidatei)
        IniWrite("AppSettings", "UseAddOns.UseAddOnAfterCreatingFileForSettingsByPalletRun.ListOfUsedMethod", .UseAddOns.UseAddOnAfterCreatingFileForSettingsByPalletRun.ListOfUsedMethod, inidatei)
        IniWrite("AppSettings", "UseAddOns.UseAddOnAfterPartProgramWasOpen.ListOfUsedMethod", .UseAddOns.UseAddOnAfterPartProgramWasOpen.ListOfUsedMethod, inidatei)
        IniWrite("AppSettings", "UseAddOns.UseAddOnAfterClosingOfPictureForm.ListOfUsedMethod", .UseAddOns.UseAddOnAfterClosingOfPictureForm.ListOfUsedMethod, inidatei)

        IniWrite("AppSettings", "UseOptions", .UseOptions, inidatei)
        IniWrite("AppSettings", "UpdateRootUrl", .UpdateRootUrl, inidatei)

        IniWrite("MultiPallet", "InitialDir", .MultiplePallet.InitDir, inidatei)
        IniWrite("MultiPallet", "Enabled", .MultiplePallet.Enabled, inidatei)
        IniWrite("MultiPallet", "UseAtStart", .MultiplePallet.UseAtStart, inidatei)
        IniWrite("MultiPallet", "UseDefinedStartOffset", .MultiplePallet.UseDefinedStartOffset, inidatei)
        IniWrite("MultiPallet", "PresetDefinedStartOffset", .MultiplePallet.PresetDefinedStartOffset, inidatei)
        IniWrite("MultiPallet", "IgnoreDefinedStartOffsetCount", .MultiplePallet.IgnoreDefinedStartOffsetCount, inidatei)

        ' The count is written before the per-index keys so that the reader knows how many keys to
        ' read. Each array must hold at least VariablenAnzahl elements, because a shorter one
        ' throws here and the move at the end is skipped. Index keys left over from an earlier,
        ' larger count stay in the file but are never read.
        With BarcodeSplitParameter
          IniWrite("AppSettings", "BarcodeSplitParameter.MusterType", .MusterType, inidatei)
          IniWrite("AppSettings", "BarcodeSplitParameter.TrennString", .TrennString, inidatei)
          IniWrite("AppSettings", "BarcodeSplitParameter.VariablenAnzahl", .VariablenAnzahl, inidatei)
          For i = 0 To .VariablenAnzahl - 1
            ' A Nothing entry is written as an empty string so that every index below the count
            ' has a key. The reader returns "" for a missing key as well, so both cases read back
            ' the same.
            pruefen = Not IsNothing(.VariablenIDs(i))
            If pruefen = False Then
              IniWrite("AppSettings", "BarcodeSplitParameter.VariablenIDs_" & i, "", inidatei)
            ElseIf pruefen = ich Then
              IniWrite("AppSettings", "BarcodeSplitParameter.VariablenIDs_" & i, .VariablenIDs(i), inidatei)
            End If
          Next
          For i = 0 To .VariablenAnzahl - 1
            pruefen = Not IsNothing(.VariablenNummern(i))
            If pruefen = False Then
              IniWrite("AppSettings", "BarcodeSplitParameter.VariablenNummern_" & i, "", inidatei)
            ElseIf pruefen = ich Then
              IniWrite("AppSettings", "BarcodeSplitParameter.VariablenNummern_" & i, .VariablenNummern(i), inidatei)
            End If
          Next
          For i = 0 To .VariablenAnzahl - 1
            pruefen = Not IsNothing(.AbschnittsLaenge(i))
            If pruefen = False Then
              IniWrite("AppSettings", "BarcodeSplitParameter.AbschnittsLaenge_" & i, "", inidatei)
            ElseIf pruefen = ich Then
              IniWrite("AppSettings", "BarcodeSplitParameter.AbschnittsLaenge_" & i, .AbschnittsLaenge(i), inidatei)
            End If
          Next
          For i = 0 To .VariablenAnzahl - 1
            pruefen = Not IsNothing(.AbschnittStart(i))
            If pruefen = False Then
              IniWrite("AppSettings", "BarcodeSplitParameter.AbschnittStart_" & i, "", inidatei)
            ElseIf pruefen = ich Then
              IniWrite("AppSettings", "BarcodeSplitParameter.AbschnittStart_" & i, .AbschnittStart(i), inidatei)
            End If
          Next
        End With

        ' Replaces the shared file with the temp file. This runs only when inidateiAlle was set
        ' for a network folder and every write above succeeded. Nothing is moved if the temp file
        ' does not exist.
        If inidateiAlle IsNot Nothing Then
          If Not inidateiAlle.Equals(inidatei) Then
            If File.Exists(inidatei) Then FileIO.FileSystem.MoveFile(inidatei, inidateiAlle, True)
          End If
        End If

      End With

      ' The per-user PCDOI.ini holds the settings password, which OiIniLesen reads back.
      OiIniSchreiben()

    Catch ex As UnauthorizedAccessException
      WriteError(ex.Message, True, True)
    Catch ex As Exception
      WriteError(ex.StackTrace, True, True)
    End Try

  End Sub

  ''' <summary>
  ''' Loads the per-user operator settings from the older files. If PCDOI.xml exists, its elements
  ''' are applied and the file is deleted, so this branch runs once. Otherwise section Einstellungen
  ''' of PCDOI.ini in the per-user folder is read. The password is handled on its own, and the other
  ''' options are taken only when APPEinstellungenPfadWaehlbar is False.
  ''' </summary>
  Public Sub OiIniLesen()

    Try

      Dim xmlDatei As String = Path.Combine(APPSetting.FolderAlleUserEinstellungen, "PCDOI.xml")

      If File.Exists(xmlDatei) Then
        ' Walks every node of the XML file. Only element nodes are inspected, and the value of
        ' each one is taken as its text content.
        Dim reader As System.Xml.XmlReader = System.Xml.XmlReader.Create(xmlDatei)
        reader.MoveToElement()
        Do While reader.Read
          If reader.NodeType = Xml.XmlNodeType.Element Then
            ' The stored password is taken only while Freigabe equals AlteFreigabe.
            If reader.Name.Equals("EinstellungenPasswort") Then
              If Freigabe = AlteFreigabe Then
                APPSetting.EinstellungenPasswort = reader.ReadString()
                AlteFreigabe = Freigabe
              End If
            Else
              ' Element names not listed in the Select Case are read and ignored.
              If Not APPSetting.APPEinstellungenPfadWaehlbar Then
                Dim elementValue As String = reader.ReadString()
                ' The name is read after ReadString, which leaves the reader on the element's end
                ' tag. For a text-only element that tag carries the same name, so the Select Case
                ' still matches.
                Dim elementName As String = reader.Name
                Select Case elementName
                  Case "PCDMIS_AutoStart"
                    APPSetting.PCDMIS_AutoStart = CBool(elementValue)
                  Case "PCDMIS_Unsichtbar"
                    APPSetting.PCDMIS_Unsichtbar = CBool(elementValue)
                  Case "BarCodeImmerWaehlbar"
                    APPSetting.BarCodeImmerWaehlbar = CBool(elementValue)
                  Case "AnzeigeDauerBarcodeStart"
                    APPSetting.AnzeigeDauerBarcodeStart = CInt(elementValue)
                  Case "BildBeiBCAnzeigen"
                    APPSetting.BildBeiBCAnzeigen = CBool(elementValue)
                  Case "LogDateiSchreiben"
                    APPSetting.LogDateiSchreiben = CBool(elementValue)
                  Case "MehrfaherLaufGesperrt"
                    APPSetting.ProgrammAuswahlSperren = CBool(elementValue)
                  Case "BestaetigungBeiPPStartMitBCOhneBestaetigungEinfachlauf"
                    APPSetting.BestaetigungBeiPPStartMitBCOhneBestaetigungEinfachlauf = CBool(elementValue)
                  Case "BestaetigungBeiPPStartMitBCOhneBestaetigung"
                    APPSetting.BestaetigungBeiPPStartMitBCOhneBestaetigungMehrfachlauf = CBool(elementValue)
                  Case "BestaetigungBeiPPStartMitBCOhneBestaetigungPalettenlauf"
                    APPSetting.BestaetigungBeiPPStartMitBCOhneBestaetigungPalettenlauf = CBool(elementValue)
                  Case "BestaetigungBeiPPStartManuellOhneBestaetigungEinfachlauf"
                    APPSetting.BestaetigungBeiPPStartManuellOhneBestaetigungEinfachlauf = CBool(elementValue)
                  Case "BestaetigungBeiPPStartManuellOhneBestaetigungPalettenlauf"
                    APPSetting.BestaetigungBeiPPStartManuellOhneBestaetigungPalettenlauf = CBool(elementValue)
                End Select
              End If
            End If
          End If
        Loop
        ' If a conversion above throws, the delete below is skipped, and the XML file is read
        ' again on the next call.
        reader.Close()
        'Datei löschen:
        File.Delete(xmlDatei)
      Else
        ' Missing PCDOI.ini keys fall back to the defaults given here, and some differ from
        ' ReadSettingsFromIniFile. AnzeigeDauerBarcodeStart defaults to 5 here and to 1 there, and
        ' ZuletztVerwendeteVariablenwertFuerJedesProgrammVorschlagen defaults to True here and
        ' False there.
        Dim inidatei As String = Path.Combine(APPSetting.FolderAlleUserEinstellungen, "PCDOI.ini")
        With APPSetting
          .EinstellungenPasswort = IniRead("Einstellungen", "EinstellungenPasswort", "", inidatei)
          If Not .APPEinstellungenPfadWaehlbar Then
            .PCDMIS_AutoStart = CBool(IniRead("Einstellungen", "PCDMIS_AutoStart", False, inidatei))
            .PCDMIS_Unsichtbar = CBool(IniRead("Einstellungen", "PCDMIS_Unsichtbar", False, inidatei))

            .BarCodeImmerWaehlbar = CBool(IniRead("Einstellungen", "BarCodeImmerWaehlbar", True, inidatei))
            .AnzeigeDauerBarcodeStart = CInt(IniRead("Einstellungen", "AnzeigeDauerBarcodeStart", 5, inidatei))
            .BildBeiBCAnzeigen = CBool(IniRead("Einstellungen", "BildBeiBCAnzeigen", True, inidatei))
            .LogDateiSchreiben = CBool(IniRead("Einstellungen", "LogDateiSchreiben", False, inidatei))

            .ProgrammAuswahlSperren = CBool(IniRead("Einstellungen", "MehrfaherLaufGesperrt", False, inidatei))

            .BestaetigungBeiPPStartMitBCOhneBestaetigungEinfachlauf = CBool(IniRead("Einstellungen", "BestaetigungBeiPPStartMitBCOhneBestaetigungEinfachlauf", False, inidatei))
            .BestaetigungBeiPPStartMitBCOhneBestaetigungMehrfachlauf = CBool(IniRead("Einstellungen", "BestaetigungBeiPPStartMitBCOhneBestaetigung", False, inidatei))
            .BestaetigungBeiPPStartMitBCOhneBestaetigungPalettenlauf = CBool(IniRead("Einstellungen", "BestaetigungBeiPPStartMitBCOhneBestaetigungPalettenlauf", False, inidatei))

            .BestaetigungBeiPPStartManuellOhneBestaetigungEinfachlauf = CBool(IniRead("Einstellungen", "BestaetigungBeiPPStartManuellOhneBestaetigungEinfachlauf", False, inidatei))
            .BestaetigungBeiPPStartManuellOhneBestaetigungPalettenlauf = CBool(IniRead("Einstellungen", "BestaetigungBeiPPStartManuellOhneBestaetigungPalettenlauf", False, inidatei))

            .NachLadenVomProgrammZuVorrichtungWechseln = CBool(IniRead("Einstellungen", "NachLadenVomProgrammZuVorrichtungWechseln", False, inidatei))
            .ShowImageAfterLoadRoutine = CBool(IniRead("Einstellungen", "ShowImageAfterLoadRoutine", False, inidatei))
            .ZuletztVerwendeteVariablenwertFuerJedesProgrammVorschlagen = CBool(IniRead("Einstellungen", "ZuletztVerwendeteVariablenwertFuerJedesProgrammVorschlagen", True, inidatei))
          End If
        End With
      End If

    Catch ex As Exception
      WriteError(ex.StackTrace, True, True)
    End Try

  End Sub

  ''' <summary>
  ''' Writes the per-user PCDOI.ini that the INI branch of OiIniLesen reads, using the same section,
  ''' the same keys and the same APPEinstellungenPfadWaehlbar condition.
  ''' </summary>
  Public Sub OiIniSchreiben()

    Try

      Dim inidatei As String = Path.Combine(APPSetting.FolderAlleUserEinstellungen, "PCDOI.ini")

      With APPSetting

        ' Deleting first makes the file hold only the keys written below. Otherwise keys from
        ' earlier saves would remain, including options skipped when APPEinstellungenPfadWaehlbar
        ' is True.
        If File.Exists(inidatei) Then File.Delete(inidatei)

        IniWrite("Einstellungen", "EinstellungenPasswort", .EinstellungenPasswort, inidatei)
        ' Records the running product version under this key every time the file is written.
        IniWrite("Einstellungen", "Settings_mooved_to_public_folder", Application.ProductVersion, inidatei)

        If Not .APPEinstellungenPfadWaehlbar Then
          IniWrite("Einstellungen", "PCDMIS_AutoStart", .PCDMIS_AutoStart, inidatei)
          IniWrite("Einstellungen", "PCDMIS_Unsichtbar", .PCDMIS_Unsichtbar, inidatei)

          IniWrite("Einstellungen", "BarCodeImmerWaehlbar", .BarCodeImmerWaehlbar, inidatei)
          IniWrite("Einstellungen", "AnzeigeDauerBarcodeStart", .AnzeigeDauerBarcodeStart, inidatei)
          IniWrite("Einstellungen", "BildBeiBCAnzeigen", .BildBeiBCAnzeigen, inidatei)
          IniWrite("Einstellungen", "LogDateiSchreiben", .LogDateiSchreiben, inidatei)

          IniWrite("Einstellungen", "MehrfaherLaufGesperrt", .ProgrammAuswahlSperren, inidatei)

          IniWrite("Einstellungen", "BestaetigungBeiPPStartMitBCOhneBestaetigungEinfachlauf", .BestaetigungBeiPPStartMitBCOhneBestaetigungEinfachlauf, inidatei)
          IniWrite("Einstellungen", "BestaetigungBeiPPStartMitBCOhneBestaetigung", .BestaetigungBeiPPStartMitBCOhneBestaetigungMehrfachlauf, inidatei)
          IniWrite("Einstellungen", "BestaetigungBeiPPStartMitBCOhneBestaetigungPalettenlauf", .BestaetigungBeiPPStartMitBCOhneBestaetigungPalettenlauf, inidatei)

          IniWrite("Einstellungen", "BestaetigungBeiPPStartManuellOhneBestaetigungEinfachlauf", .BestaetigungBeiPPStartManuellOhneBestaetigungEinfachlauf, inidatei)
          IniWrite("Einstellungen", "BestaetigungBeiPPStartManuellOhneBestaetigungPalettenlauf", .BestaetigungBeiPPStartManuellOhneBestaetigungPalettenlauf, inidatei)

          IniWrite("Einstellungen", "NachLadenVomProgrammZuVorrichtungWechseln", .NachLadenVomProgrammZuVorrichtungWechseln, inidatei)
          IniWrite("Einstellungen", "ShowImageAfterLoadRoutine", .ShowImageAfterLoadRoutine, inidatei)

          IniWrite("Einstellungen", "ZuletztVerwendeteVariablenwertFuerJedesProgrammVorschlagen", .ZuletztVerwendeteVariablenwertFuerJedesProgrammVorschlagen, inidatei)
        End If

      End With

    Catch ex As UnauthorizedAccessException
      WriteError(ex.Message, True, True)
    Catch ex As Exception
      WriteError(ex.StackTrace, True, True)
    End Try

  End Sub

  ''' <summary>
  ''' Writes only the loaded list for the given run type into the shared settings file, matching
  ''' "Einzellauf", "Mehrfachlauf" or "Palettenlauf" regardless of case, so "MEHRFACHLAUF" saves the
  ''' multi-run list. Any other value writes nothing. For Mehrfachlauf only the list is saved, not
  ''' the Messauftrag. Unlike WriteSettingsToIniFile, it writes straight to FolderAlleEinstellungen
  ''' with no temp file and no network check.
  ''' </summary>
  Public Sub SaveLoadedListToIniFile(ByVal runType As String)

    Dim loadedList As LaufType

    Try

      loadedList = APPSetting.GeladeneListe

      Dim inidatei As String = Path.Combine(APPSetting.FolderAlleEinstellungen, IniFileName)
      'Liste speichern:
      If runType.Equals("Einzellauf", StringComparison.InvariantCultureIgnoreCase) Then
        IniWrite("AppSettings", "GeladeneListe.Einzellauf", loadedList.Einzellauf, inidatei)
      ElseIf runType.Equals("Mehrfachlauf", StringComparison.InvariantCultureIgnoreCase) Then
        IniWrite("AppSettings", "GeladeneListe.Mehrfachlauf.Liste", loadedList.Mehrfachlauf.Liste, inidatei)
      ElseIf runType.Equals("Palettenlauf", StringComparison.InvariantCultureIgnoreCase) Then
        IniWrite("AppSettings", "GeladeneListe.Palettenlauf", loadedList.Palettenlauf, inidatei)
      End If

    Catch ex As Exception
      WriteError(ex.StackTrace, True, True)
    End Try

  End Sub

  ''' <summary>
  ''' Supplies the default file used by IniRead, IniWrite and DeleteSection whenever no file is
  ''' passed.
  ''' </summary>
  Public Function IniPath() As String

    Dim result As String

    Try
      ' A Static local is initialised only on the first call. The path is therefore fixed from
      ' FolderAlleEinstellungen at that moment, and later changes to the folder are not picked up.
      Static iniDateipfad As String = Path.Combine(APPSetting.FolderAlleEinstellungen, My.Application.Info.AssemblyName & ".ini")
      result = iniDateipfad
    Catch ex As Exception
      WriteError(ex.StackTrace, True, True)
      ' On failure callers receive an empty path instead of an exception.
      Return ""
    End Try

    Return result

  End Function

#End Region

End Module
