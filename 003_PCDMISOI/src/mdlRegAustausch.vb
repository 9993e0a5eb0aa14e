' Loads and saves the application settings, storing them either in the registry or in ini files in
' a settings folder. EinstellungenLesen first reads the path switch and the settings folder
' through RegKey. It then reads either the local settings or, if that folder exists, the global
' ini file. Afterwards any remembered folder that no longer exists falls back to the user settings
' folder. EinstellungenSchreiben does the reverse and, when the storage location has switched,
' copies three list files into the global folder before reloading. IniRead, IniWrite and
' DeleteSection wrap the Windows profile-string API and default to the file built by IniPath.
Option Explicit On

Imports System
Imports System.Diagnostics
Imports System.Runtime.InteropServices
Imports System.Text

Partial Module mdlRegAustausch
    ''' <summary>
    ''' Shared registry subkey; both settings routines reset it to "\Settings\" before their
    ''' registry calls, so its value after either call is that string.
    ''' </summary>
    Public SubKey As String

    ''' <summary>
    ''' Holds the last path built by IniPath; it is written nowhere else in this module.
    ''' </summary>
    Private gh As String

    ''' <summary>
    ''' ANSI API call: copies the value, or the given default, into the StringBuilder up to nSize
    ''' characters and returns the number of characters copied, not counting the terminating null.
    ''' </summary>
    Private Declare Function GetPrivateProfileStringA Lib "kernel32.dll" (ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As StringBuilder, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
    ''' <summary>
    ''' Per the Win32 contract, a null key removes the whole section and a null value removes just
    ''' that key; otherwise the pair is created or overwritten.
    ''' </summary>
    Private Declare Function WritePrivateProfileStringA Lib "kernel32.dll" (ByVal lpSection As String, ByVal lpSetting As String, ByVal lpValue As String, ByVal lpFileName As String) As Integer
    ''' <summary>
    ''' Same API entry point declared with Integer key and value, so passing 0 for both sends null
    ''' pointers and the section is removed.
    ''' </summary>
    Private Declare Function DeletePrivateProfileSection Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal Section As String, ByVal NoKey As Integer, ByVal NoSetting As Integer, ByVal FileName As String) As Integer

    ''' <summary>
    ''' Fills an unmanaged buffer with null-separated section names ending in a double null; the
    ''' caller allocates the buffer and later frees it.
    ''' </summary>
    <DllImport("kernel32.dll", EntryPoint:="GetPrivateProfileSectionNames")>
    Private Function GetPrivateProfileSectionNames(ByVal lpszReturnBuffer As IntPtr, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
    End Function

    '---------------------------------------------------------------------
    Public Sub EinstellungenLesen()
        ' Constant True used only as the Case label below, so the second branch matches when the
        ' path switch is True.
        Dim Load_FilelistPicture As Boolean = True

        ' Name of the current method, taken from the stack and used only in the debug log lines.
        Dim Mdlname = New StackTrace().GetFrame(0).GetMethod.Name

        Try
            'Allgemeine Daten lesen
            'aus Registry
            'App-Setting:
            SubKey = "\Settings\"

            'Hierbei oder in Select Case als erste Priorität:
            'APPEinstellungenPfadWaehlbar schreiben, da diese den Pfad wie die Opeelemente beeinflussen
            APPSetting.APPEinstellungenPfadWaehlbar = RegKey("APPEinstellungenPfadWaehlbar", CStr(True))

            ' Appends a trailing backslash so file names can be concatenated later, e.g. "C:\Data"
            ' becomes "C:\Data\"; an empty folder stays empty.
            If Not Right(APPSetting.FolderAlleUserEinstellungen, 1) = "\" And APPSetting.FolderAlleUserEinstellungen <> "" Then
                APPSetting.FolderAlleUserEinstellungen &= "\"
            End If
            ' The user settings folder serves as the default when the registry has no value for
            ' this key.
            APPSetting.FolderAlleEinstellungen = RegKey("FolderAlleEinstellungen", APPSetting.FolderAlleUserEinstellungen)

            'Lokal:
            LokaleVariableLesen()

            'Aus ini-Datei:
            Select Case APPSetting.APPEinstellungenPfadWaehlbar
                Case False
                    'Lokal Lesen
                    SubKey = "\Settings\"
                    ' Local branch: the switch is False, so the settings come from the local store
                    ' rather than from an ini file.
                    LesenEinstellungenLokal()

                Case Load_FilelistPicture
                    'Aus ini-Datei: Pfadangabe
                    If System.IO.Directory.Exists(APPSetting.FolderAlleEinstellungen) Then
                        APP_Ini_Lesen_WennEinstellungenGlobalSpeichern()

                        'Speziell
                        Call PCDOIINILesen()
                    Else
                        'Lesen Lokal
                        SubKey = "\Settings\"
                        LesenEinstellungenLokal()
                        ' The global folder is missing, so the switch is cleared; a later
                        ' EinstellungenSchreiben then takes its local branch instead of writing
                        ' into the absent folder.
                        APPSetting.APPEinstellungenPfadWaehlbar = False
                    End If
            End Select

            With APPSetting
                ' Each remembered path that does not exist on disk is replaced by the user
                ' settings folder, so the file dialogs always start in a valid directory.
                If Not System.IO.Directory.Exists(Listenpfad) Then Listenpfad = .FolderAlleUserEinstellungen
                If Not System.IO.Directory.Exists(PfadPPStarten) Then PfadPPStarten = .FolderAlleUserEinstellungen
                If Not System.IO.Directory.Exists(PfadImportGUIEinzelllauf) Then PfadImportGUIEinzelllauf = .FolderAlleUserEinstellungen
                If Not System.IO.Directory.Exists(PfadImportGUIMehrlauf) Then PfadImportGUIMehrlauf = .FolderAlleUserEinstellungen
                If Not System.IO.Directory.Exists(PfadPalettenlaufStarten) Then PfadPalettenlaufStarten = .FolderAlleUserEinstellungen
                If Not System.IO.Directory.Exists(PfadBildEinzelllauf) Then PfadBildEinzelllauf = .FolderAlleUserEinstellungen
                If Not System.IO.Directory.Exists(.ProgrammkopiePfad) Then .ProgrammkopiePfad = .FolderAlleUserEinstellungen
                If Not System.IO.Directory.Exists(.FolderAlleEinstellungen) Then .FolderAlleEinstellungen = .FolderAlleUserEinstellungen
            End With

            If DebugMode Then Mdl_ErrorLog.WriteLogFile($"PRC: {Mdlname}; Read from Registry = done", "EinstellungenLesen")
        Catch ex As Exception
            If DebugMode Then Mdl_ErrorLog.WriteLogFile($"PRC: {Mdlname}; Read from Registry = FALSE", "EinstellungenLesen")
            ' Errors are logged and not rethrown; any settings read before the failure keep their
            ' values.
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, True)
        End Try
    End Sub

    '---------------------------------------------------------------------
    Public Sub EinstellungenSchreiben()
        ' Constant True used as the Case label, so the second branch runs when the switch is True.
        Dim APPSettinChange As Boolean = True

        Try
            'Allgemeine Daten schreiben
            SubKey = "\Settings\"

            'Allgemein
            SaveSetting(MainKey, SubKey, "APPEinstellungenPfadWaehlbar", CStr(APPSetting.APPEinstellungenPfadWaehlbar))

            ' Ensures a trailing backslash before saving; unlike the read path, an empty folder
            ' becomes "\" here.
            If Not Right(APPSetting.FolderAlleEinstellungen, 1) = "\" Then
                APPSetting.FolderAlleEinstellungen &= "\"
            End If
            SaveSetting(MainKey, SubKey, "FolderAlleEinstellungen", APPSetting.FolderAlleEinstellungen)

            LokaleVariableSpeichern()

            Select Case APPSetting.APPEinstellungenPfadWaehlbar
                Case False
                    'Schreiben Lokal
                    SchreibenEinstellungenLokal(SubKey)

                    'Alle Files aktualisieren
                    FilterKrit = ""
                    ' The flag is raised around the reload and cleared afterwards, and the reload
                    ' is skipped while the application is closing.
                    ListeWirdGeladen = True
                    If Not APP_WirdGeschlossen Then SchaltflaecheEinzelllaufLaden()
                    ListeWirdGeladen = False

                ' EinstellungenAktuelleQuelle holds the source used at the last save, so comparing
                ' it with the switch detects a change of storage location.
                Case APPSettinChange
                    'Wenn der Pfad umgeschaltet wird, dann sollen Daten lokal / befehlslokal gesichert werden?

                    'Quelle gleich Ziel
                    If EinstellungenAktuelleQuelle = APPSetting.APPEinstellungenPfadWaehlbar Then
                        'Initdatei gleich global sichern
                        APP_Ini_Schreiben_WennEinstellungenGlobalSpeichern()

                    Else
                        'Quelle anders als Ziel
                        'Prüfen, ob die User-Dateien im allgemeinen Speicher vorhanden sind. Wenn nicht, werden sie kopiert
                        'wenn die global gespeichert sind
                        Dim Datei1 As String = "EinzellaufEinrichtung.ini"
                        Dim Datei2 As String = "ListenListe.ini"
                        Dim Datei3 As String = "PalettenprogrammeListe.ini"

                        ' A file is copied only if it is missing in the global folder and present
                        ' in the user folder; existing global files are never overwritten.
                        If Not System.IO.File.Exists(APPSetting.FolderAlleEinstellungen & Datei1) Then
                            If System.IO.File.Exists(APPSetting.FolderAlleUserEinstellungen & Datei1) Then
                                'Nur hier müssen die Files kopiert werden
                                FileCopy((APPSetting.FolderAlleUserEinstellungen & Datei1), (APPSetting.FolderAlleEinstellungen & Datei1))
                            End If
                        End If
                        If Not System.IO.File.Exists(APPSetting.FolderAlleEinstellungen & Datei2) Then
                            If System.IO.File.Exists(APPSetting.FolderAlleUserEinstellungen & Datei2) Then
                                'Nur hier müssen die Files kopiert werden
                                FileCopy((APPSetting.FolderAlleUserEinstellungen & Datei2), (APPSetting.FolderAlleEinstellungen & Datei2))
                            End If
                        End If
                        If Not System.IO.File.Exists(APPSetting.FolderAlleEinstellungen & Datei3) Then
                            If System.IO.File.Exists(APPSetting.FolderAlleUserEinstellungen & Datei3) Then
                                'Nur hier müssen die Files kopiert werden
                                FileCopy((APPSetting.FolderAlleUserEinstellungen & Datei3), (APPSetting.FolderAlleEinstellungen & Datei3))
                            End If
                        End If

                        'Alle Files aktualisieren
                        FilterKrit = ""
                        ListeWirdGeladen = True
                        ' Unlike the local branch, this reload runs even while the application is
                        ' closing.
                        SchaltflaecheEinzelllaufLaden()
                        ListeWirdGeladen = False

                    End If

                    ' When the source did not change, the global ini is written a second time here
                    ' unless the application is closing.
                    If Not APP_WirdGeschlossen Then APP_Ini_Schreiben_WennEinstellungenGlobalSpeichern()
            End Select

            ' Remembers the source just saved, so the next call can detect a switch.
            EinstellungenAktuelleQuelle = APPSetting.APPEinstellungenPfadWaehlbar

        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, True)
        End Try
    End Sub

    '=====================================================================================================
    Public Function IniPath() As String
        Try
            ' The folder is expected to end in a backslash, e.g. "C:\S\" plus assembly name "App"
            ' gives "C:\S\App.ini".
            gh = APPSetting.FolderAlleEinstellungen & My.Application.Info.AssemblyName & ".ini"
            Return gh
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, True)
        End Try
        ' Reached only when building the path threw.
        Return ""
    End Function

    '=====================================================================================================
    Public Function IniRead(ByRef Section As String, ByRef Key As String, Optional ByRef Default_Renamed As String = "", Optional ByRef IniFile As String = "") As String
        Dim sb As StringBuilder
        Dim i As Integer
        Dim result As String

        Try
            ' With a capacity of 256, the API truncates longer values to 255 characters plus the
            ' terminating null.
            sb = New StringBuilder(256)
            ' A non-zero length counts as True, so an empty file name falls back to IniPath.
            If Len(IniFile) Then
                i = GetPrivateProfileStringA(Section, Key, Default_Renamed, sb, sb.Capacity, IniFile)
            Else
                i = GetPrivateProfileStringA(Section, Key, Default_Renamed, sb, sb.Capacity, IniPath)
            End If
            ' Trims the text to the count returned by the API.
            result = Left(sb.ToString, i)
            ' German and English boolean words in any case are normalised to CStr(False) or
            ' CStr(True), e.g. "WAHR" returns "True"; other text is returned unchanged.
            Select Case result.ToLower
                Case "falsch", "false"
                    Return CStr(False)
                Case "wahr", "true"
                    Return CStr(True)
            End Select
            Return result
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, True)
        End Try

        ' Reached only after an exception, so the caller cannot tell a failure from an empty
        ' value.
        Return ""
    End Function

    ' Löscht einen Sektionsinhalt

    '=====================================================================================================
    Public Sub DeleteSection(ByRef Section As String, ByRef Key As String, ByRef Value As String, Optional ByRef IniFile As String = "")
        ' The key and value are passed through unchanged, so whether this removes anything depends
        ' on the caller passing Nothing.
        Dim i As Long
        Try
            If Len(IniFile) Then
                i = WritePrivateProfileStringA(Section, Key, Value, IniFile)
            Else
                i = WritePrivateProfileStringA(Section, Key, Value, IniPath)
            End If
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, True)
        End Try
    End Sub


    ' Schreibt ein Wertepaar.

    '=====================================================================================================
    Public Sub IniWrite(ByRef Section As String, ByRef Key As String, ByRef Value As String, Optional ByRef IniFile As String = "")
        Dim i As Long

        Try
            ' IniFile is ByRef, so when the caller passes an empty variable it receives the
            ' default path.
            If IniFile.Length <= 0 Then
                IniFile = IniPath()
            End If

            i = WritePrivateProfileStringA(Section, Key, Value, IniFile)

        Catch ex As UnauthorizedAccessException
            ' Denied access is logged with its message instead of the stack trace.
            Mdl_ErrorLog.WriteError(ex.Message, True, True)
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, True)
        End Try
    End Sub

End Module
