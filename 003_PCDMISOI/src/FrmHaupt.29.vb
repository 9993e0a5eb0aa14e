Imports System.IO
Imports System.Text

Partial Public Class FrmHaupt
    Inherits System.Windows.Forms.Form

#Region "Starteinstellungen"

    ''' <summary>
    ''' Sets up the form once the settings are read: old settings paths, language, start argument,
    ''' the saved lists in their grids, the used pages in TlpHome, the tab of the last run type,
    ''' the released state and the licences. The licence answer is only stored here, before the
    ''' start argument; the Load handler checks it right after this call.
    ''' </summary>
    Public Sub StarteinstellungenHauptForm()
        Dim PRC As String = New StackTrace().GetFrame(0).GetMethod().Name
        Try
            If DebugMode Then WriteLogFile(String.Format("PRC: {0}; StarteinstellungenHauptForm = Start", PRC), "StarteinstellungenHauptForm")

            ' Paths that still point to the old settings folder are rewritten before any list is
            ' read from them.
            If SettingsMovedToPublic Then RenameOldProgramDataSettings()

            ' The language the settings hold; LoadLanguage also translates the menus and tabs.
            mdlSprache.LoadLanguage(Lng.CurLanguage)

            ' The licence object answers for this program's product code. The answer is checked by
            ' the caller, and the result converter's licence gates the short report.
            MSGBOXCommentsApplicationInformations = AllLicenseInformations(New Engine_PCDLRN.License.MSGBoxComments_ApplicationInformations)
            LicenseValid = New Engine_PCDLRN.License().CheckLicense(MSGBOXCommentsApplicationInformations)
            License.EKLizenzGueltig = ErKoLicenseValid(APPSetting.FolderForErgebnisKonverterInfos)

            ' A start command named in CmdsList.set puts its list in place of the saved one before
            ' the grids are filled, only with a valid licence: a refused start ends before the list
            ' could be put back.
            If CBool(LicenseValid.Valid) Then StartargumentListeEinsetzen(Command().ToString)

            ' The multi-pallet state starts empty with the flags the settings hold, and with the
            ' defined start offsets the settings dialog keeps in DefinedStartOffsets.json.
            MultiPallet = PalletRun.Mdl_MultiPalletHelper.ResetMultipallet()
            MultiPallet.DefinedOffset = PalletRun.Mdl_MultiPalletHelper.DefinedOffsetsFromFile()

            ' The grids' columns get the names the list routines address them by.
            GridMessauftragEinzellFormatierung()
            GridMessauftragListeFormatierung()
            GridMessauftragFormatierung()
            PalettenlaufProgrammeListeFormatierung()

            ' The saved lists go into their grids. The filter is empty at start, so every row is
            ' shown.
            FilterKrit = ""
            ListeWirdGeladen = True
            SchaltflaecheEinzelllaufLaden()
            SchaltflaecheListenListeLaden()
            SchaltflaechePalettenprogrammListeLaden()
            ListeWirdGeladen = False
            GeladeneListeGeaendert = False
            GeladeneListeListeGeaendert = False
            GeladenePalettenlaufProgrammListeGeaendert = False

            ' Only the pages the settings name are offered in TlpHome.
            mdlTabControl.ShowUsedOptions(TlpHome, APPSetting.UseOptions.Split(","c), TlpHome.GetRow(LblSingle))

            ' The tab of the stored run type is selected; the Load handler cleared the selection.
            Select Case APPSetting.Lauftyp
                Case "Mehrfachlauf"
                    SelectTabByIndex(RegisterKarten, MehrfacheLaufRegister)
                Case "Palettenlauf"
                    SelectTabByIndex(RegisterKarten, PalettenLaufRegister)
                Case Else
                    SelectTabByIndex(RegisterKarten, EinzelllaufRegister)
            End Select
            mdlTabControl.SetLabelColor(RegisterKarten, TlpHome)

            ' The stored barcode state: the barcode box, the menu item's colour and the grids' hover.
            BarcodeAktivieren()

            ' Every start begins locked; the menus follow Freigabe.
            AlteFreigabe = Freigabe
            FreigabeAnwenden()

            SchowTitle()

            ' The start timer shows the window once Load has returned; a start with an argument uses
            ' its own display time. It is started last, after the licence answer is stored.
            TimerStarttimer.Interval = StartanzeigeZeit
            TimerStarttimer.Start()

            If DebugMode Then WriteLogFile(String.Format("PRC: {0}; StarteinstellungenHauptForm = done", PRC), "StarteinstellungenHauptForm")
        Catch ex As Exception
            If DebugMode Then WriteLogFile(String.Format("PRC: {0}; StarteinstellungenHauptForm = FALSE", PRC), "StarteinstellungenHauptForm")
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Looks up the start command in CmdsList.set (lines "command;list"). Each "|"-separated token
    ''' of the command line is compared without slashes and case, as the DEBUG argument is. For the
    ''' first matching line, the list file (.SIN single run, .SIM list of lists, .SIP pallet run)
    ''' replaces the saved list of its kind, and its tab becomes the run type. Unless the command
    ''' is ALLLISTS, the saved list is kept first as ".copy", which APPSchliessen puts back at the
    ''' end. When a list was put in place, the start counts as started from the command line:
    ''' GestartetMitCommandZeile is set and TimerOIMitArgumentGestartet watches for QuitOI.dat.
    ''' Returns True only then.
    ''' </summary>
    Public Function StartargumentListeEinsetzen(befehl As String) As Boolean
        Dim PRC As String = New StackTrace().GetFrame(0).GetMethod().Name
        Try
            Dim cmdsFile As String = Path.Combine(APPSetting.FolderAlleUserEinstellungen, "CmdsList.set")
            If String.IsNullOrEmpty(befehl) OrElse befehl.Trim = "" OrElse Not File.Exists(cmdsFile) Then Return False

            Dim argumente As List(Of String) = befehl.Split(New Char() {"|"c}).Select(Function(a) a.Trim.Replace("/", "").ToUpper).ToList

            For Each zeile As String In GetFileContent(PRC, cmdsFile, Nothing)
                Dim teile() As String = zeile.Split(";"c)
                If teile.Length < 2 Then Continue For
                If Not argumente.Contains(teile(0).Trim.Replace("/", "").ToUpper) Then Continue For

                Dim liste As String = teile(1).Trim
                If Not File.Exists(liste) Then
                    If DebugMode Then WriteLogFile(String.Format("PRC: {0}; List of start argument {1} not found: {2}", PRC, teile(0), liste), "StartargumentListeEinsetzen")
                    Return False
                End If

                Dim iniName As String
                Select Case Path.GetExtension(liste).ToUpper
                    Case ".SIN"
                        iniName = "EinzellaufEinrichtung.ini"
                        APPSetting.Lauftyp = "Einfachlauf"
                        APPSetting.GeladeneListe.Einzellauf = liste
                    Case ".SIM"
                        iniName = "ListenListe.ini"
                        APPSetting.Lauftyp = "Mehrfachlauf"
                        APPSetting.GeladeneListe.Mehrfachlauf.Liste = liste
                    Case ".SIP"
                        iniName = "PalettenprogrammeListe.ini"
                        APPSetting.Lauftyp = "Palettenlauf"
                        APPSetting.GeladeneListe.Palettenlauf = liste
                    Case Else
                        Return False
                End Select

                Dim iniFile As String = Path.Combine(APPSetting.FolderAlleUserEinstellungen, iniName)
                Dim copyFile As String = Path.ChangeExtension(iniFile, ".copy")
                ' An existing ".copy" still holds the saved list of an earlier start and is kept.
                If Not befehl.Trim.ToUpper.Equals("ALLLISTS") AndAlso File.Exists(iniFile) AndAlso Not File.Exists(copyFile) Then
                    File.Copy(iniFile, copyFile)
                End If
                File.Copy(liste, iniFile, True)

                GestartetMitCommandZeile = True
                StartanzeigeZeit = StartanzeigeZeitMitArgument
                TimerOIMitArgumentGestartet.Start()

                If DebugMode Then WriteLogFile(String.Format("PRC: {0}; Start argument {1} = {2}", PRC, teile(0), liste), "StartargumentListeEinsetzen")
                Return True
            Next
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Rewrites a list or settings file so that paths under the old settings folder
    ''' (CommonApplicationData\&lt;assembly&gt;\) point to FolderAlleUserEinstellungen. Case is
    ''' ignored, as CmdsList.set holds its paths in capitals. A missing file is left alone; the
    ''' file keeps its encoding.
    ''' </summary>
    Private Sub ReplaceTheOldProgramDataFolderInsideOfList(listFile As String)
        Try
            If String.IsNullOrEmpty(listFile) OrElse Not File.Exists(listFile) Then Exit Sub

            Dim oldFolders As New List(Of String) From {
                APPSetting.OldFolderAlleUserEinstellungen,
                Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData).ToString & "\" & My.Application.Info.AssemblyName & "\"}

            Dim inhalt As String
            Dim encoding As Encoding
            Using reader As New StreamReader(listFile, System.Text.Encoding.Default, True)
                inhalt = reader.ReadToEnd()
                encoding = reader.CurrentEncoding
            End Using

            Dim neuerInhalt As String = inhalt
            For Each oldFolder As String In oldFolders.Distinct
                If String.IsNullOrEmpty(oldFolder) OrElse oldFolder.Equals(APPSetting.FolderAlleUserEinstellungen, StringComparison.OrdinalIgnoreCase) Then Continue For
                neuerInhalt = Strings.Replace(neuerInhalt, oldFolder, APPSetting.FolderAlleUserEinstellungen, 1, -1, CompareMethod.Text)
            Next

            If Not neuerInhalt.Equals(inhalt) Then
                File.WriteAllText(listFile, neuerInhalt, encoding)
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Runs when the message queue is empty. A change of Freigabe since the last pass (for example
    ''' from the security menu) is applied to the menus and controls once.
    ''' </summary>
    Private Sub Application_Idle(sender As Object, e As EventArgs)
        Try
            If Freigabe <> AlteFreigabe Then
                AlteFreigabe = Freigabe
                FreigabeAnwenden()
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

#End Region

#Region "Sicherheit"

    ''' <summary>
    ''' Applies Freigabe to the menus, grids and controls that it gates.
    ''' </summary>
    Private Sub FreigabeAnwenden()
        Try
            EnableDisableFunctions()
            ConfigureSavePlaceStatusCheckbox()
            BtDownload.Enabled = Freigabe Or String.IsNullOrEmpty(APPSetting.EinstellungenPasswort)
            If Lng.Registerkarten IsNot Nothing AndAlso Lng.Registerkarten.Length > 63 Then
                ToolTipFirst.SetToolTip(PbSaveMultiPallet, If(Freigabe, Lng.Registerkarten(59), String.Format("🛇 {0}", Lng.Registerkarten(59))))
                ToolTipFirst.SetToolTip(ChSavePlaceStatus, If(Freigabe, Lng.Registerkarten(63), String.Format("🛇 {0}", Lng.Registerkarten(63))))
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Compares an entry with the stored settings password. An empty stored password releases at
    ''' once. On a match Freigabe is set; a wrong entry leaves it as it is. Returns Freigabe's new
    ''' value for a match, False otherwise.
    ''' </summary>
    Public Shared Function PasswortPruefen(eingabe As String) As Boolean
        If String.IsNullOrEmpty(APPSetting.EinstellungenPasswort) OrElse String.Equals(If(eingabe, ""), APPSetting.EinstellungenPasswort, StringComparison.Ordinal) Then
            Freigabe = True
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Takes a new settings password when both entries are equal (two empty entries remove the
    ''' password) and locks again. Different entries change nothing and return False.
    ''' </summary>
    Public Shared Function PasswortAendern(neu As String, wiederholung As String) As Boolean
        If Not String.Equals(If(neu, ""), If(wiederholung, ""), StringComparison.Ordinal) Then Return False
        APPSetting.EinstellungenPasswort = If(neu, "")
        Freigabe = False
        Return True
    End Function

    ''' <summary>
    ''' Locked: an empty password releases at once, otherwise the password is asked for
    ''' (InfoPasswortFalsch on a wrong one). Released: a new password is asked for twice and stored
    ''' with the per-user settings, and the program is locked again
    ''' (InfoPasswortWiederhollungStimmtNicht when the two differ).
    ''' </summary>
    Private Sub SicherheitMenu_Click(sender As Object, e As EventArgs) Handles SicherheitMenu.Click
        Try
            If Not Freigabe Then
                If String.IsNullOrEmpty(APPSetting.EinstellungenPasswort) Then
                    PasswortPruefen("")
                Else
                    Dim eingabe() As String = PasswortAbfragen(PasswortText(1, "Password"), PasswortText(2, "Password:"))
                    If eingabe IsNot Nothing AndAlso Not PasswortPruefen(eingabe(0)) Then
                        InfoPasswortFalsch()
                    End If
                End If
            Else
                Dim eingabe() As String = PasswortAbfragen(PasswortText(1, "Password"), PasswortText(3, "New password:"), PasswortText(4, "Repeat password:"))
                If eingabe IsNot Nothing Then
                    If PasswortAendern(eingabe(0), eingabe(1)) Then
                        OiIniSchreiben()
                    Else
                        InfoPasswortWiederhollungStimmtNicht()
                    End If
                End If
            End If
            AlteFreigabe = Freigabe
            FreigabeAnwenden()
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Text of the [Passwort] block of the language file, or the given text when the block is
    ''' shorter.
    ''' </summary>
    Private Function PasswortText(index As Integer, standard As String) As String
        If Lng.Passwort IsNot Nothing AndAlso Lng.Passwort.Length > index AndAlso Not String.IsNullOrEmpty(Lng.Passwort(index)) Then
            Return Lng.Passwort(index)
        End If
        Return standard
    End Function

    ''' <summary>
    ''' A small modal dialog with one hidden text box per caption. Returns the entries, or Nothing
    ''' when it is cancelled.
    ''' </summary>
    Private Function PasswortAbfragen(titel As String, ParamArray beschriftungen() As String) As String()
        Using dlg As New Form With {
            .Text = titel,
            .FormBorderStyle = FormBorderStyle.FixedDialog,
            .StartPosition = FormStartPosition.CenterParent,
            .MinimizeBox = False,
            .MaximizeBox = False,
            .ShowInTaskbar = False,
            .TopMost = True,
            .ClientSize = New Size(320, 50 + beschriftungen.Length * 50)}

            Dim felder As New List(Of TextBox)
            For i As Integer = 0 To beschriftungen.Length - 1
                dlg.Controls.Add(New Label With {.Text = beschriftungen(i), .AutoSize = True, .Location = New Point(12, 10 + i * 50)})
                Dim tb As New TextBox With {.UseSystemPasswordChar = True, .Location = New Point(12, 28 + i * 50), .Width = 296}
                dlg.Controls.Add(tb)
                felder.Add(tb)
            Next

            Dim butOk As New Button With {.Text = If(Lng.Menu IsNot Nothing AndAlso Lng.Menu.Length > 32, Lng.Menu(32), "OK"), .DialogResult = DialogResult.OK, .Location = New Point(152, dlg.ClientSize.Height - 34), .Width = 75}
            Dim butAbbrechen As New Button With {.Text = If(Lng.Menu IsNot Nothing AndAlso Lng.Menu.Length > 33, Lng.Menu(33), "Cancel"), .DialogResult = DialogResult.Cancel, .Location = New Point(233, dlg.ClientSize.Height - 34), .Width = 75}
            dlg.Controls.Add(butOk)
            dlg.Controls.Add(butAbbrechen)
            dlg.AcceptButton = butOk
            dlg.CancelButton = butAbbrechen

            If dlg.ShowDialog(Me) <> DialogResult.OK Then Return Nothing
            Return felder.Select(Function(f) f.Text).ToArray
        End Using
    End Function

#End Region

End Class
