' Runs the main form's start-up and its menu hover styling. The constructor asks the PCDMIS engine
' whether the application may start, ends the process if not, and builds the form only while
' FormIsLoaded is still false. The Load handler sets the CPU tag and paths and moves the all-user
' settings folder. It then calls UserRights for folder, registry and add-on checks before reading
' settings, writing start-up registry values and checking the license. FormIsLoaded is set last.
' The two mouse handlers are a pair: enter darkens the text and inverts the image, and leave
' restores the text and inverts the image back.
Imports System.ComponentModel
Imports System.IO
Imports System.Threading
Imports System.Timers

Partial Public Class FrmHaupt
    Inherits System.Windows.Forms.Form

#Region "DeclarationsPcdEvents"

#End Region

#Region "TimersPcdEvents"
    'Zeigt MessageBox oder Status nur x ticks nach Event an (pcdStatusText, pcdErrorText, pcdMsgText

    'OperatorPrompt Timer
    'Zeigt die Countdowntime des Events 

    'AutoContinue Countdown  für die VerbleibendeZeit Anzeige
    'Zeigt nach einem OperatorPrompt die verbleibende Anzeigezeit der PcdMeldung

    'Liest die Handleinfos des geöffneten PCD-Mis Fensters her

    'Wird zur Verzögerung aufgerufen um die Pcdmis Executewindow Events zu deaktivieren bei ‚Automode = wahr

    'Wird benötigt um bei der SingleRow abwicklung im Pcdmis das aktuell aktivierte Feld erneut zu aktivieren
#End Region

#Region "Timers_StartParameter"
#End Region

#Region "DeklarationsMenu"

#End Region

    ' DurchlaufZähler

    Dim tt As Object = New Windows.Forms.ToolTip With {
    .InitialDelay = 200,
    .UseAnimation = False,
    .UseFading = False
}

    Public Sub New()
        If Not FormIsLoaded Then ' Auto-Load verhindert
            Dim PCDMIS = New Engine_PCDLRN.PCDMIS
            ' The End statement stops the process at once, so no form is created and no later code
            ' runs when the engine refuses the start.
            If Not PCDMIS.ApplicationCanBeStart(My.Application.Info.AssemblyName) Then
                End
            End If
            InitializeComponent()
        End If

    End Sub

    Private Sub Frm_Haupt_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim bolTrue As Boolean = True
        ' Frame 0 of a fresh stack trace is this method, so PRC holds "Frm_Haupt_Load" and tags
        ' the debug log lines below.
        Dim PRC As String = New StackTrace().GetFrame(0).GetMethod().Name
        Try
            ' Zugriff erlaubt ?
            If Environment.Is64BitProcess = False Then
                APPSetting.UsedCPU = "x86"
            ElseIf Environment.Is64BitProcess = bolTrue Then
                APPSetting.UsedCPU = "x64"
            End If
            MainKey = "PCDMIS-OI\"
            APPAdresse = Application.StartupPath & "\"


            ' The old CommonApplicationData path and the new folder from Engine.Applications are
            ' both stored before MoveAllUserSettingsFolder runs; if that call returns False, the
            ' load stops and the application exits.
            APPSetting.OldFolderAlleUserEinstellungen = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData).ToString & "\" & My.Application.Info.AssemblyName & "\"

            Dim appObj = New Engine.Applications
            APPSetting.FolderAlleUserEinstellungen = appObj.GetPathFolderAllUserSettings("", "Operator Interface")
            If Not MoveAllUserSettingsFolder() Then Application.Exit() : Exit Sub

            AppAsAdmin = IsAdmin()
            If DebugMode Then
                WriteLogFile($"PRC: {PRC}; AppStartAsAdmin = {AppAsAdmin}", "Frm_Haupt_Load")
            End If

            ' UserRights must come before EinstellungenLesen because it sets SubKey and
            ' FolderAlleEinstellungen, and a False result exits before any settings are read or
            ' written.
            If UserRights() = bolTrue Then
                If DebugMode Then
                    WriteLogFile($"PRC: {PRC}; Call EinstellungenLesen() = Start", "Frm_Haupt_Load")
                End If

                RegisterKarten.SelectedIndex = -1
                EinstellungenLesen()

                ' SaveSetting writes below HKEY_CURRENT_USER\Software\VB and VBA Program
                ' Settings\PCDMIS-OI, the branch that UserRights has just checked for write
                ' access; Ready is stored as False here.
                SaveSetting("PCDMIS-OI", "Startup", "Path", Application.StartupPath)
                SaveSetting("PCDMIS-OI", "Startup", "Name", My.Application.Info.AssemblyName)
                SaveSetting("PCDMIS-OI", "Startup", "WindowText", $"{Application.ProductName} {APPVersion}")
                SaveSetting("PCDMIS-OI", "Status", "Ready", False)

                ' The product code is set before StarteinstellungenHauptForm, and LicenseValid is
                ' read only after that call; an invalid license exits the application and ends the
                ' process.
                License.gintProductCode = 180464
                StarteinstellungenHauptForm()
                If Not LicenseValid.Valid Then
                    Application.Exit() : End
                End If

            Else
                Application.Exit() : Exit Sub
            End If
            EinstellungenMenu.Enabled = Freigabe
            NotifyHandler(NotifyIcon1)
            If APPSetting.IsBETAVersion Then
                Dim iconPath As String = Path.Combine(Application.StartupPath, "OI_BETA.ico")
                If File.Exists(iconPath) Then
                    Me.Icon = New Icon(iconPath)
                End If
            End If

            ' TbStartCode is changed only when both pallet flags are set; it then shows only if
            ' DgvRow finds a "Barcode_Liste" row, otherwise it keeps its designer visibility.
            If APPSetting.MultiplePallet.UseAtStart AndAlso APPSetting.MultiplePallet.Enabled Then
                Dim CodeStartDgvRow = DgvRow(dgvMessauftragListenPalettenlauf, "Barcode_Liste")
                TbStartCode.Visible = CodeStartDgvRow IsNot Nothing
            End If

            Me.DoubleBuffered = True
            ' If an exception is thrown earlier, this line is skipped and FormIsLoaded stays
            ' False.
            FormIsLoaded = True
            ' Runs only after FormIsLoaded is set, on the UI thread, which owns the menu items.
            Add_Handler()

        Catch ex As Exception
            ' Errors are logged by stack trace only, and the form stays open with whatever
            ' start-up steps had already completed.
            WriteError(ex.StackTrace, True, False)
        End Try

    End Sub

#Region "Startbedingungen"
    ''' <summary>
    ''' Returns True only when every folder, registry and permission check passes; the first failure
    ''' returns False. An UnauthorizedAccessException shows its message in a top-most box, any other
    ''' exception is logged, and both also end in False.
    ''' </summary>
    Private Function UserRights() As Boolean
        Dim bolTrue As Boolean = True
        Dim PRC As String = New StackTrace().GetFrame(0).GetMethod().Name
        Try

            SubKey = "\Settings\"
            APPSetting.APPEinstellungenPfadWaehlbar = CBool(RegKey("APPEinstellungenPfadWaehlbar", False))

            ' The trailing backslash is needed for the concatenations below, e.g. "C:\OI" becomes
            ' "C:\OI\", which yields "C:\OI\Files" and "C:\OI\Files\PalletPictures\".
            If APPSetting.FolderAlleUserEinstellungen <> "" AndAlso Not APPSetting.FolderAlleUserEinstellungen.EndsWith("\") Then APPSetting.FolderAlleUserEinstellungen &= "\"
            ' A registry value can point the shared settings folder elsewhere; without one it
            ' defaults to the all-user folder.
            APPSetting.FolderAlleEinstellungen = RegKey("FolderAlleEinstellungen", APPSetting.FolderAlleUserEinstellungen)

            Dim MyUserAccessRights2 = New Engine.UserAccessRights(APPSetting.FolderAlleUserEinstellungen)
            Dim Ordner2 As New List(Of String) From {APPSetting.FolderAlleUserEinstellungen, APPSetting.FolderAlleUserEinstellungen & "Files",
                                                                  APPSetting.FolderAlleUserEinstellungen & "Files\PalletPictures\"}

            ' Missing folders are created in list order, parent first, and only after a MkDir
            ' permission check; the first folder that may not be created makes the whole check
            ' fail.
            For Each item As String In Ordner2
                If Not IO.Directory.Exists(item) Then
                    If MyUserAccessRights2.DirectoryPermissionsExist(APPSetting.FolderAlleUserEinstellungen, item, "MkDir") Then
                        IO.Directory.CreateDirectory(item)
                    Else
                        Return False
                    End If
                End If
            Next

            Dim MyUserAccessRights3 = New Engine.UserAccessRights("")

            ' Write access is needed on the PCDLRN.Application class key and on the VB settings
            ' branch that SaveSetting uses in the Load handler.
            Dim RegZweig As New List(Of String) From {$"HKEY_CLASSES_ROOT\PCDLRN.Application\",
                                                      $"HKEY_CURRENT_USER\Software\VB and VBA Program Settings\PCDMIS-OI\"}
            For Each Item As String In RegZweig
                Dim HatRegAuth = MyUserAccessRights3.WritePermissionsForRegistryExist(APPSetting.FolderAlleUserEinstellungen, Item)

                If Not HatRegAuth Then
                    Return False
                End If
            Next

            MyUserAccessRights2 = New Engine.UserAccessRights(APPSetting.FolderAlleUserEinstellungen)
            ' All four file permissions must be present on the all-user folder, and any missing
            ' one fails the check.
            Dim DirPermissionType As New List(Of String) From {"FileRead", "FileCopy", "FileWrite", "FileDelete"}
            For Each item As String In DirPermissionType
                If Not MyUserAccessRights2.DirectoryPermissionsExist(APPSetting.FolderAlleUserEinstellungen, APPSetting.FolderAlleUserEinstellungen, item) Then
                    Return False
                End If
            Next

            MyUserAccessRights2 = New Engine.UserAccessRights(APPSetting.FolderAlleEinstellungen)
            ' FolderAlleEinstellungen may differ from the all-user folder, so write access is
            ' checked on it separately.
            Dim ZugriffsStatus As Boolean = MyUserAccessRights2.DirectoryPermissionsExist(APPSetting.FolderAlleUserEinstellungen, APPSetting.FolderAlleEinstellungen, "FileWrite")

            If Not ZugriffsStatus Then
                Return False
            End If

            Dim INIFile As String = $"{Application.ProductName.ToString}.ini"

            With APPSetting.UseAddOns.UseAddOnStartOfOperatorInterface
                ' APPEinstellungenPfadWaehlbar picks the source: the registry, or the
                ' product-named INI file in FolderAlleEinstellungen, with "Main" as the default
                ' method list.
                If APPSetting.APPEinstellungenPfadWaehlbar = False Then
                    .Use = CBool(RegKey("UseAddOns.UseAddOnStartOfOperatorInterface", False))
                    .ListOfUsedMethod = RegKey($"UseAddOns.UseAddOnStartOfOperatorInterface.ListOfUsedMethod", "Main")
                ElseIf APPSetting.APPEinstellungenPfadWaehlbar = True Then
                    .Use = CBool(IniRead("AppSettings", "UseAddOns.UseAddOnStartOfOperatorInterface", False, $"{APPSetting.FolderAlleEinstellungen}{INIFile}"))
                    .ListOfUsedMethod = IniRead("AppSettings", "UseAddOnStartOfOperatorInterface.ListOfUsedMethod", "Main", $"{APPSetting.FolderAlleEinstellungen}{INIFile}")
                End If

                If .Use Then
                    Dim Succes = RunAddOns(.Use, .ListOfUsedMethod, "At operator interface start", "On start of Operator Interface")
                End If
            End With


            If DebugMode Then
                WriteLogFile($"PRC: {PRC}; AddOnsReaded = done", "UserRights")
            End If
            Return True

        Catch ex As UnauthorizedAccessException
            Using owner As New Form With {.TopMost = True}
                MessageBox.Show(owner, ex.Message, PRC, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Using
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        Return False
    End Function

#End Region

#Region "EventsMenu"

#Region "hider"
    ''' <summary>
    ''' Looks for assembly types whose direct base type is named "Form", creates a new instance of
    ''' each and turns on KeyPreview for it; any exception silently ends the loop.
    ''' </summary>
    Private Sub AddKeyDown()
        Try
            For Each t As Type In Me.GetType().Assembly.GetTypes()
                If t.BaseType.Name = "Form" Then
                    CType(Activator.CreateInstance(t), Form).KeyPreview = True
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Turns the item and up to two owner levels black. The image is inverted only for nested items
    ''' outside SpracheMenu, the same condition Menu_MouseLeave uses, so each enter/leave pair
    ''' inverts twice and the original image comes back.
    ''' </summary>
    Private Sub Menu_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim Menu = DirectCast(sender, ToolStripMenuItem)
            Menu.ForeColor = Color.Black
            If Menu.OwnerItem IsNot Nothing Then
                Menu.OwnerItem.ForeColor = Color.Black
                If Menu.OwnerItem.OwnerItem IsNot Nothing Then Menu.OwnerItem.OwnerItem.ForeColor = Color.Black
                'nur Sprache ausklammern, da Bild nicht angezeigt wird
                If Not Menu.OwnerItem Is SpracheMenu Then Menu.Image = InvertImageColors(Menu.Image)

            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors Menu_MouseEnter with white text; its second inversion restores the image that
    ''' Menu_MouseEnter inverted.
    ''' </summary>
    Private Sub Menu_MouseLeave(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim Menu = DirectCast(sender, ToolStripMenuItem)
            Menu.ForeColor = Color.White
            If Menu.OwnerItem IsNot Nothing Then
                Menu.OwnerItem.ForeColor = Color.White
                If Menu.OwnerItem.OwnerItem IsNot Nothing Then Menu.OwnerItem.OwnerItem.ForeColor = Color.White
                'nur Sprache ausklammern, da Bild nicht angezeigt wird
                If Not Menu.OwnerItem Is SpracheMenu Then Menu.Image = InvertImageColors(Menu.Image)
            End If
        Catch
        End Try
    End Sub

#End Region

End Class
