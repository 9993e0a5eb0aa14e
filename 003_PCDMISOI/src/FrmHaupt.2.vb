Imports System.Data.OleDb
Imports Engine

Imports System.ComponentModel
Imports System.IO
Imports System.Threading
Imports PCDLRN

Imports System.Diagnostics
Imports System.Reflection

Partial Public Class FrmHaupt
    Inherits Form

#Region "Const public"
#End Region

#Region "Declarations"
    Private StartanzeigeZeit As Integer = 100
    Private ReadOnly StartanzeigeZeitMitArgument As Integer = 100
    Public WithEvents Pcd_EventsMaschine As PCDLRN.Machine
    Public WithEvents PCD_Events As PCDLRN.ApplicationObjectEvents
    Private ReadOnly PCDMISDongleExistiert As Boolean = True
    Private IsAfterOnStartEvent As Boolean = False
    Private StartRowSingleType As Integer = -1
    Private WithEvents TimerPcdMessage As System.Timers.Timer
    Private WithEvents TimerPcdAutoContinueMsg As System.Timers.Timer
    Private WithEvents TimerShowLblTimeRemaining As System.Timers.Timer
    Private WithEvents TimerGrabPcdExecuteWindow As System.Timers.Timer
    Private WithEvents TimerActivateMachineEvents As System.Timers.Timer
    Private WithEvents TimerUpdateExecutionWindow As System.Timers.Timer
    Private _savePlaceStatus As Boolean? = False
    Private MsgboxAngezeigt As Boolean = False
    Private PartTerminationType As Integer = -1
    Private ListeBoxWirdResetet As Boolean = False
    Private tt As Object = New ToolTip() With {.InitialDelay = 200, .UseAnimation = False, .UseFading = False}
    Public PcdMsgText As String = ""
    Private MsgType As String = ""
    Private PcdErrorText As String = ""
    Private PcdStatusText As String = ""
    Private PcdMsgOkButtonText As String = ""

#End Region

    Private Property SavePlaceStatus As Boolean?
        Get
            Return _savePlaceStatus
        End Get
        Set(value As Boolean?)
            _savePlaceStatus = value
        End Set
    End Property

    Public Sub New()
        ' The flag is cleared before anything else runs, so the beta icon branch in the Load
        ' handler stays off unless something later sets it again.
        MdlDeclarations.APPSetting.IsBETAVersion = False
        If Not FormIsLoaded Then
            ' If the engine refuses to start the application under this assembly name, End stops
            ' the whole process before the form's controls are created, so no other startup code
            ' runs.
            If Not New Engine_PCDLRN.PCDMIS().ApplicationCanBeStart(My.Application.Info.AssemblyName) Then
                End
            End If
            InitializeComponent()
            ' The update row starts collapsed; the Load handler later calls RunUpdateCheckAsync,
            ' and the close button collapses the row again.
            ShowHideUpdateRow(False)
        End If
    End Sub

    ''' <summary>
    ''' Shows or collapses the update row in TlpHome by setting that row's height to 30 when shown
    ''' and 0 when hidden. The row index comes from the layout panel rather than a fixed number, so
    ''' moving TlpUpdate keeps this working.
    ''' </summary>
    Private Sub ShowHideUpdateRow(show As Boolean)
        Try
            With TlpHome
                Dim row As Integer = .GetRow(TlpUpdate)
                ' Layout is suspended so the height change and the visibility change are applied
                ' in one layout pass instead of two.
                Me.SuspendLayout()
                .RowStyles(row).Height = If(show, 30, 0)
                TlpUpdate.Visible = show
                ' Download is allowed when the user has Freigabe or when no settings password is
                ' set. For example, an empty password enables the button even without Freigabe.
                BtDownload.Enabled = MdlDeclarations.Freigabe Or MdlDeclarations.APPSetting.EinstellungenPasswort = ""
                Me.ResumeLayout()
            End With
        Catch ex As Exception
            ' Any failure, for example TlpUpdate not being a child of TlpHome, only breaks into an
            ' attached debugger; the form keeps running with the row unchanged.
            Debugger.Break()
        End Try
    End Sub

    ''' <summary>
    ''' Startup sequence: fill in paths and process settings, move the all-user settings folder,
    ''' check rights and run start add-ons, read settings, check the licence, then wire up the UI.
    ''' Each step relies on the values set before it, so the order must be kept. Any failure that is
    ''' not handled inside is logged with its stack trace.
    ''' </summary>
    Private Sub Frm_Haupt_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim procName As String = New StackTrace().GetFrame(0).GetMethod().Name
        Try
            Dim app As Engine.Applications
            Dim prop As PropertyInfo
            Try
                ' DoubleBuffered is a protected property of Control, so it is reached through
                ' reflection to reduce flicker on the grid and the pallet tab page. Any reflection
                ' failure is ignored, and the form loads without double buffering on those
                ' controls.
                prop = GetType(Control).GetProperty("DoubleBuffered", BindingFlags.Instance Or BindingFlags.NonPublic)
                If prop IsNot Nothing Then
                    prop.SetValue(dgvFictureAssignment, True, Nothing)
                End If
                If prop IsNot Nothing Then
                    prop.SetValue(PalettenLaufRegister, True, Nothing)
                End If
            Catch ex As Exception
            End Try
            ConfigureSavePlaceStatusCheckbox()
            ' The process bitness, not the OS bitness, decides the recorded CPU string: a 32-bit
            ' process on 64-bit Windows records "x86".
            Select Case Environment.Is64BitProcess
                Case False
                    MdlDeclarations.APPSetting.UsedCPU = "x86"
                Case True
                    MdlDeclarations.APPSetting.UsedCPU = "x64"
            End Select
            MdlDeclarations.MainKey = "PCDMIS-OI\"
            MdlDeclarations.APPAdresse = System.Windows.Forms.Application.StartupPath & Path.DirectorySeparatorChar
            ' The old location under CommonApplicationData is recorded first so that
            ' MoveAllUserSettingsFolder can carry its contents over to the new folder returned by
            ' the engine.
            MdlDeclarations.APPSetting.OldFolderAlleUserEinstellungen = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData).ToString() & "\" & My.Application.Info.AssemblyName & "\"
            app = New Engine.Applications()
            MdlDeclarations.APPSetting.FolderAlleUserEinstellungen = app.GetPathFolderAllUserSettings("", "Operator Interface", Nothing)
            ' If moving the settings folder fails, the form exits before any rights check or
            ' settings read.
            If Not MoveAllUserSettingsFolder() Then
                System.Windows.Forms.Application.Exit()
                Exit Sub
            End If
            MdlDeclarations.AppAsAdmin = mdlFunktionenBerechnungen.IsAdmin()
            If MdlDeclarations.DebugMode Then
                Mdl_ErrorLog.WriteLogFile(String.Format("PRC: {0}; AppStartAsAdmin = {1}", procName, MdlDeclarations.AppAsAdmin), "Frm_Haupt_Load")
            End If
            ' UserRights creates the settings folders, checks rights and runs start add-ons. Only
            ' when it succeeds are settings read and the registry startup values written.
            ' Otherwise the process ends at once through End.
            If UserRights() Then
                If MdlDeclarations.DebugMode Then
                    Mdl_ErrorLog.WriteLogFile(String.Format("PRC: {0}; Call EinstellungenLesen() = Start", procName), "Frm_Haupt_Load")
                End If
                ' Clearing the tab selection before the settings are read means no tab page is
                ' active while StarteinstellungenHauptForm sets up the form.
                RegisterKarten.SelectedIndex = -1
                Mdl_Settings.EinstellungenLesen()
                SaveSetting("PCDMIS-OI", "Startup", "Path", System.Windows.Forms.Application.StartupPath)
                SaveSetting("PCDMIS-OI", "Startup", "Name", My.Application.Info.AssemblyName)
                SaveSetting("PCDMIS-OI", "Startup", "WindowText", String.Format("{0} {1}", System.Windows.Forms.Application.ProductName, MdlDeclarations.AppVersion))
                ' The Ready status is stored as the string "False" at this point.
                SaveSetting("PCDMIS-OI", "Status", "Ready", CStr(False))
                ' The product code must be set before StarteinstellungenHauptForm and the licence
                ' check below use the License object.
                MdlDeclarations.License.gintProductCode = 180464
                StarteinstellungenHauptForm()
                ' An invalid licence stops the process with End right after Application.Exit, so
                ' nothing after this line runs.
                If Not CBool(mdlFunktionenBerechnungen.LicenseValid.Valid) Then
                    System.Windows.Forms.Application.Exit()
                    End
                End If
            Else
                System.Windows.Forms.Application.Exit()
                End
            End If
            EinstellungenMenu.Enabled = MdlDeclarations.Freigabe
            mdlNotifyIcon.NotifyHandler(NotifyIcon1)
            If MdlDeclarations.APPSetting.IsBETAVersion Then
                Dim iconPath As String = Path.Combine(System.Windows.Forms.Application.StartupPath, "OI_BETA.ico")
                If File.Exists(iconPath) Then
                    Icon = New System.Drawing.Icon(iconPath)
                End If
            End If
            ' The start code box is only changed when multiple pallets are both enabled and used
            ' at start. It is shown only if DgvRow finds a "Barcode_Liste" row in the pallet run
            ' grid, and otherwise it keeps its designer state.
            If MdlDeclarations.APPSetting.MultiplePallet.UseAtStart AndAlso MdlDeclarations.APPSetting.MultiplePallet.Enabled Then
                Dim row As DataGridViewRow = DgvRow(dgvMessauftragListenPalettenlauf, "Barcode_Liste")
                TbStartCode.Visible = row IsNot Nothing
            End If
            Me.DoubleBuffered = True
            ' FormIsLoaded is set only after the whole startup succeeded.
            FormIsLoaded = True
            AddHandler System.Windows.Forms.Application.Idle, AddressOf Application_Idle
            ' Without Freigabe, the tooltip text gets a 🛇 prefix to mark the feature as locked.
            ' For example, entry 59 of Registerkarten becomes "🛇 " followed by that text.
            ToolTipFirst.SetToolTip(PbSaveMultiPallet, If(MdlDeclarations.Freigabe, MdlDeclarations.Lng.Registerkarten(59), String.Format("🛇 {0}", MdlDeclarations.Lng.Registerkarten(59))))
            ToolTipFirst.SetToolTip(ChSavePlaceStatus, If(MdlDeclarations.Freigabe, MdlDeclarations.Lng.Registerkarten(63), String.Format("🛇 {0}", MdlDeclarations.Lng.Registerkarten(63))))
            ' The menu handlers are attached on the UI thread, which owns the menu items.
            AddMenuItemsHandler()
            RunUpdateCheckAsync()
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only if every required folder exists or could be created, both registry keys
    ''' are writable, and the all-user folder allows read, copy, write and delete. Along the way it
    ''' fixes the settings folder and runs the start add-ons. The first failed check returns False
    ''' at once, and the Load handler then ends the process.
    ''' </summary>
    Private Function UserRights() As Boolean
        Dim procName As String = New StackTrace().GetFrame(0).GetMethod().Name
        Try
            ' SubKey is set before the RegKey reads below, and both reads fall back to the given
            ' defaults: True for path selection and the all-user folder for the settings folder.
            MdlDeclarations.SubKey = "\Settings\"
            MdlDeclarations.APPSetting.APPEinstellungenPfadWaehlbar = CBool(Mdl_SettingsRegistry.RegKey("APPEinstellungenPfadWaehlbar", CStr(True)))
            MdlDeclarations.DefaultSettingsFile = Path.Combine(MdlDeclarations.APPSetting.FolderAlleUserEinstellungen, String.Format("{0}.ini", System.Windows.Forms.Application.ProductName))
            Dim folders As List(Of String)
            Dim rights As Engine.UserAccessRights
            Dim regKeys, permissions As List(Of String)
            Dim iniFile As String
            ' A trailing backslash is needed because the subfolder paths below are built by plain
            ' concatenation. For example, "C:\Data\OI" becomes "C:\Data\OI\", then
            ' "C:\Data\OI\Files".
            If Not String.IsNullOrEmpty(MdlDeclarations.APPSetting.FolderAlleUserEinstellungen) AndAlso Not MdlDeclarations.APPSetting.FolderAlleUserEinstellungen.EndsWith("\") Then
                MdlDeclarations.APPSetting.FolderAlleUserEinstellungen &= "\"
            End If
            MdlDeclarations.APPSetting.FolderAlleEinstellungen = Mdl_SettingsRegistry.RegKey("FolderAlleEinstellungen", MdlDeclarations.APPSetting.FolderAlleUserEinstellungen)
            ' The folders are listed parent first, so each CreateDirectory runs after its parent
            ' already exists.
            folders = New List(Of String) From {MdlDeclarations.APPSetting.FolderAlleUserEinstellungen, MdlDeclarations.APPSetting.FolderAlleUserEinstellungen & "Files", MdlDeclarations.APPSetting.FolderAlleUserEinstellungen & "Files\PalletPictures\"}
            For Each folder As String In folders
                If Not Directory.Exists(folder) Then
                    If mdlFunktionenBerechnungen.UserPermission(folder, "MkDir", 5000) Then
                        Directory.CreateDirectory(folder)
                    Else
                        Return False
                    End If
                End If
            Next
            rights = New Engine.UserAccessRights("")
            ' Both the PCDLRN.Application class key and the VB settings key under which
            ' SaveSetting stores values must be writable, or startup is refused.
            regKeys = New List(Of String) From {"HKEY_CLASSES_ROOT\PCDLRN.Application\", "HKEY_CURRENT_USER\Software\VB and VBA Program Settings\PCDMIS-OI\"}
            For Each regKeyPath As String In regKeys
                If Not rights.WritePermissionsForRegistryExist(MdlDeclarations.APPSetting.FolderAlleUserEinstellungen, regKeyPath) Then
                    Return False
                End If
            Next
            permissions = New List(Of String) From {"FileRead", "FileCopy", "FileWrite", "FileDelete"}
            For Each permission As String In permissions
                If Not mdlFunktionenBerechnungen.UserPermission(MdlDeclarations.APPSetting.FolderAlleUserEinstellungen, permission, 5000) Then
                    Return False
                End If
            Next
            ' When the settings path is selectable but the chosen folder is not writable, the path
            ' falls back to the all-user folder, and that fallback is saved so later starts use it
            ' too.
            If MdlDeclarations.APPSetting.APPEinstellungenPfadWaehlbar AndAlso Not mdlFunktionenBerechnungen.UserPermission(MdlDeclarations.APPSetting.FolderAlleEinstellungen, "FileWrite", 5000) Then
                MdlDeclarations.APPSetting.FolderAlleEinstellungen = MdlDeclarations.APPSetting.FolderAlleUserEinstellungen
                SaveSetting(MdlDeclarations.MainKey, "\Settings\", "FolderAlleEinstellungen", MdlDeclarations.APPSetting.FolderAlleEinstellungen)
            End If
            iniFile = System.Windows.Forms.Application.ProductName.ToString() & ".ini"
            With MdlDeclarations.APPSetting.UseAddOns.UseAddOnStartOfOperatorInterface
                ' Where the add-on switches come from follows the same choice as the settings
                ' path. With a selectable path they are read from the product's ini file in
                ' FolderAlleEinstellungen, otherwise from the registry. In both cases the defaults
                ' are False and "Main".
                Select Case MdlDeclarations.APPSetting.APPEinstellungenPfadWaehlbar
                    Case True
                        .Use = CBool(Mdl_SettingsIniFile.IniRead("AppSettings", "UseAddOns.UseAddOnStartOfOperatorInterface", CStr(False), MdlDeclarations.APPSetting.FolderAlleEinstellungen & iniFile))
                        .ListOfUsedMethod = Mdl_SettingsIniFile.IniRead("AppSettings", "UseAddOnStartOfOperatorInterface.ListOfUsedMethod", "Main", MdlDeclarations.APPSetting.FolderAlleEinstellungen & iniFile)
                    Case False
                        .Use = CBool(Mdl_SettingsRegistry.RegKey("UseAddOns.UseAddOnStartOfOperatorInterface", CStr(False)))
                        .ListOfUsedMethod = Mdl_SettingsRegistry.RegKey("UseAddOns.UseAddOnStartOfOperatorInterface.ListOfUsedMethod", "Main")
                End Select
                If .Use Then
                    mdlAddOnsAccessPoints.RunAddOns(.Use, .ListOfUsedMethod, "At operator interface start", "On start of Operator Interface")
                End If
            End With
            If MdlDeclarations.DebugMode Then
                Mdl_ErrorLog.WriteLogFile(String.Format("PRC: {0}; AddOnsReaded = done", procName), "UserRights")
            End If
            Return True
        Catch ex As UnauthorizedAccessException
            ' A rights error is shown to the user above all other windows, using a new TopMost
            ' form as owner. Other errors are only logged. Both cases fall through to Return
            ' False.
            Using ownerForm As New Form() With {.TopMost = True}
                MessageBox.Show(ownerForm, ex.Message, procName, MessageBoxButtons.OK, MessageBoxIcon.Hand)
            End Using
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
        Return False
    End Function

    Private Sub AddMenuItemsHandler()
        ' The walk starts at the top-level menu strip items; IterateMenuItems then goes into every
        ' submenu.
        IterateMenuItems(MenuLeiste.Items)
    End Sub

    Private Sub IterateMenuItems(items As ToolStripItemCollection)
        Try
            For Each item As ToolStripItem In items
                ' The barcode file reading item is left out of hover styling, so its colours and
                ' image never change on hover.
                If item IsNot MenueBarcodeFileReadingActivate Then
                    AddHandler item.MouseEnter, AddressOf Menu_MouseEnter
                    AddHandler item.MouseLeave, AddressOf Menu_MouseLeave
                End If
                ' Top-level items have no OwnerItem, so the null-conditional result is Nothing and
                ' counts as False. Only the direct children of SpracheMenu get the ChangeLanguage
                ' click handler.
                If item.OwnerItem?.Name?.Equals(SpracheMenu.Name) Then
                    AddHandler item.Click, AddressOf ChangeLanguage
                End If
                ' Recursion goes one level per submenu, so every depth of the menu gets the same
                ' handlers.
                If TypeOf item Is ToolStripMenuItem AndAlso DirectCast(item, ToolStripMenuItem).HasDropDownItems Then
                    IterateMenuItems(DirectCast(item, ToolStripMenuItem).DropDownItems)
                End If
            Next
        Catch ex As Exception
            Debugger.Break()
        End Try
    End Sub

    Private Sub BtClose_MouseDown(sender As Object, e As MouseEventArgs) Handles BtClose.MouseDown
        ' Only a left click collapses the update row; other mouse buttons do nothing.
        If e.Button = MouseButtons.Left Then
            ShowHideUpdateRow(False)
        End If
    End Sub

    Private Sub AddKeyDown()
        Try
            Dim Forms = Me.GetType().Assembly.GetTypes()
            For Each Form In Forms
                If Form.BaseType.Name = "Form" Then
                    Dim f = CType(System.Activator.CreateInstance(Form), Form)
                    f.KeyPreview = True
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Hover styling turns the item and up to two owner levels black, matching the white set on
    ''' leave.
    ''' </summary>
    Private Sub Menu_MouseEnter(sender As Object, e As EventArgs)
        Try
            Dim item As ToolStripMenuItem = TryCast(sender, ToolStripMenuItem)
            If item IsNot Nothing Then
                item.ForeColor = Color.Black
                If item.OwnerItem IsNot Nothing Then
                    item.OwnerItem.ForeColor = Color.Black
                    If item.OwnerItem.OwnerItem IsNot Nothing Then
                        item.OwnerItem.OwnerItem.ForeColor = Color.Black
                    End If
                    ' Images of language entries and of top-level items are never inverted. Every
                    ' other item is passed through InvertImageColors on enter and again on leave,
                    ' so the two handlers must stay paired.
                    If item.OwnerItem IsNot SpracheMenu Then
                        item.Image = mdlFunktionenBerechnungen.InvertImageColors(item.Image)
                    End If
                End If
            End If
        Catch ex As Exception
            Debugger.Break()
        End Try
    End Sub

    ''' <summary>
    ''' Mirror of Menu_MouseEnter: it restores white text on the item and up to two owner levels,
    ''' and sends the image through the same inversion call a second time.
    ''' </summary>
    Private Sub Menu_MouseLeave(sender As Object, e As EventArgs)
        Try
            Dim item As ToolStripMenuItem = TryCast(sender, ToolStripMenuItem)
            If item IsNot Nothing Then
                item.ForeColor = Color.White
                If item.OwnerItem IsNot Nothing Then
                    item.OwnerItem.ForeColor = Color.White
                    If item.OwnerItem.OwnerItem IsNot Nothing Then
                        item.OwnerItem.OwnerItem.ForeColor = Color.White
                    End If
                    If item.OwnerItem IsNot SpracheMenu Then
                        item.Image = mdlFunktionenBerechnungen.InvertImageColors(item.Image)
                    End If
                End If
            End If
        Catch ex As Exception
            Debugger.Break()
        End Try
    End Sub


    Private Sub Add_Handler()
        ' Errors while walking the menu do not abort. Execution continues with the next statement.
        On Error Resume Next

        For Each mi As ToolStripMenuItem In MenuLeiste.Items
            ' The barcode reading item gets no hover colouring itself, but its drop-down items
            ' still do.
            If mi IsNot MenueBarcodeFileReadingActivate Then
                AddHandler mi.MouseEnter, AddressOf Menu_MouseEnter
                AddHandler mi.MouseLeave, AddressOf Menu_MouseLeave
            End If
            For Each smi As ToolStripMenuItem In mi.DropDownItems
                AddHandler smi.MouseEnter, AddressOf Menu_MouseEnter
                AddHandler smi.MouseLeave, AddressOf Menu_MouseLeave
                Dim isSMISprache = smi Is SpracheMenu
                For Each ssmi As ToolStripMenuItem In smi.DropDownItems
                    AddHandler ssmi.MouseEnter, AddressOf Menu_MouseEnter
                    AddHandler ssmi.MouseLeave, AddressOf Menu_MouseLeave
                    ' Only items directly below SpracheMenu switch the language. Items deeper than
                    ' three levels get no handlers.
                    If isSMISprache Then AddHandler ssmi.Click, AddressOf ChangeLanguage
                Next
            Next
        Next
        On Error GoTo 0

    End Sub
End Class
