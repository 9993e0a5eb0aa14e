#Region "Options"
Option Strict On
Option Explicit On
#End Region
#Region "Imports"
Imports System.Runtime.InteropServices
Imports System.Threading
Imports System.ComponentModel
Imports System.Timers
Imports System.IO.Compression
Imports System.Security.Cryptography
Imports Engine_PCDLRN
Imports Engine_PCDLRN.XMLProcessor
Imports PcdOps.ModReg
Imports PCDRoutines.PCDLRN_Conversion
Imports PCDRoutines.PCDLRN_Variables_Conversion
Imports PCDRoutines.PCDMIS_Files
Imports PCDRoutines.PCDMIS_Version
Imports PCDRoutines.PCDMIS_Language
Imports PCDRoutines.PcdCmdLine
Imports PCDRoutines.PcdStartupArguments
#End Region

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class FrmHaupt
    Inherits System.Windows.Forms.Form

#Region "Deklarationen"



#Region "Startanzeige"
#End Region
    Dim WennPrueffungAus As Boolean
    Dim RestoringFixtureReleaseStatus As Boolean
#Region "PCDMIS Variablen und Klassen Deklaration"
    ' Everything related to the PCDMIS
    Dim PcDmisVersion As String

#End Region
    Dim PalettenLaufErstesProgramm As Boolean
    ''' <summary>
    ''' Declared without New, so this list is Nothing until code assigns one, and any call on it
    ''' before then raises a NullReferenceException.
    ''' </summary>
    Dim DimenCmd As List(Of ClassDimension)
    ''' <summary>
    ''' A separate list of the same element type; it is also Nothing until assigned, and it is
    ''' independent of the list above unless code assigns the same instance to both.
    ''' </summary>
    Dim DimenCmds As List(Of ClassDimension)
    Dim DimenParam As Engine_PCDLRN.PCDMIS
    Dim AddOnIsRunning As Boolean
    Dim PalletComplited As Boolean
    Dim FormIsLoaded As Boolean
    Dim FirstMrEndMulti As Boolean
    ''' <summary>
    ''' Nothing until first assigned; a comparison with "" in VB treats Nothing and an empty
    ''' string as equal, but calling a String method on it does not.
    ''' </summary>
    Dim AlteListeDerNichtGeschlossenenProzesse As String
#Region "PCDMIS Execute Dialog Box Automation"

    ''' <summary>
    ''' A Windows Forms timer raises Tick on the UI thread through the message loop, so its
    ''' handler may touch controls directly but gets no ticks while that thread is busy.
    ''' </summary>
    Dim ObjektTimerMsgBoxUpdate As System.Windows.Forms.Timer

    ''' <summary>
    ''' A thread object is started only once; running the work again needs a new Thread
    ''' instance.
    ''' </summary>
    Dim ThreadDisableStartButtons As System.Threading.Thread
    Dim OnHyperOpen As OnHyperReport
    Dim RoutineIsLoaded As Boolean
    Private curPlace As Integer
    Dim FrmWait As FrmWarten
    Dim scanner As PCDMIS_OI.UsbBarcodeScanner.BarcodeScanner
    Private updater As LORROTIX.Updater

#End Region

#Region "max. Zeile eines Datagrid"
    ''' <summary>
    ''' An array field declared without bounds, so it is Nothing until ReDim or an assignment
    ''' gives it elements.
    ''' </summary>
    Dim Listen() As Liste
#End Region
#Region "Parameter Einstellung Beim Start"

    Dim GesetzteParameterAmMessauftragStartPalettenlauf As LaufParameter
    Private AnzeigeStartPosition As Bereiche

    Dim MessauftragAusgeloest As Boolean

#End Region
#Region "ToolTip"
    Dim ToolTipTextVisible As Boolean

#End Region
#Region "PCDMIS MessageBoxe"
    Const IDD_EXECUTE_OPTIONS As Integer = 338

    ''' <summary>
    ''' Stored as a 32-bit Integer, the same type as the hDlg parameters of SendDlgItemMessage
    ''' and GetDlgItem declared below, so it can be passed to them without conversion.
    ''' </summary>
    Private pcdMsgBoxHWnd As Integer
    ''' <summary>
    ''' This field and the three below are Integers, the same type as GetDlgItem returns and as
    ''' the nIDDlgItem parameter of SendDlgItemMessage takes, so they can be passed straight to
    ''' those calls.
    ''' </summary>
    Dim myBtnCancel As Integer
    Dim myBtnContinue As Integer
    Dim myBtnStop As Integer
    Dim myBtnEraseHit As Integer
    ''' <summary>
    ''' Win32 button message that makes the target button behave as if the user had clicked it;
    ''' its wParam and lParam are unused and passed as zero, so sending it through
    ''' SendDlgItemMessage presses a dialog button by its item id.
    ''' </summary>
    Public Const BM_CLICK As Integer = &HF5
    Dim StopPressed As Boolean

#End Region
#Region "GroupboxrandFarbe"
    ''' <summary>
    ''' Color is a structure, so before assignment this holds Color.Empty rather than Nothing.
    ''' </summary>
    Dim StartFarbe As Color
#End Region

    Private Pic As Integer

#Region "Datagrids"
    Dim PressMultiselection As PressMouseMultiselect

#End Region
#Region "Timer"
#End Region

#Region "CmdLine"
    Dim TempPalettenProgramm As String

#End Region

    Dim ExecWinAPI As PcdExecuteDialogAPI



#End Region

#Region "Properties"
    Dim PcdAutoContinueMsg As Boolean 'If the MSG has an OK button, and there is no plus or minus character in the MSG name then it will be clicked.
    ''' <summary>
    ''' Nothing until an object is assigned, so code must test it for Nothing before reading it.
    ''' </summary>
    Dim PCD_MessageBox As PCDLRN.PCDMessageBox
    Dim Pcd_InputDialog As PCDLRN.CommentInputDialog
    ''' <summary>
    ''' An enum field starts as the member whose value is zero until it is assigned.
    ''' </summary>
    Dim PressPcdMsgButton As PCDLRN.ENUM_PRESS_BUTTON_RESULTS

#End Region

    ''' <summary>
    ''' In the Windows Forms designer pattern, non-visual components such as the Forms timers
    ''' and tooltips are created with this container, so disposing the container disposes them
    ''' along with the form.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    Friend WithEvents butCancel As Button
    Friend WithEvents lblPCDMISMessageBox As Label
    Friend WithEvents butStop As Button
    Friend WithEvents butEraseHit As Button
    Friend WithEvents TimerMsgBoxUpdate As System.Windows.Forms.Timer
    Friend WithEvents tbxMeinKommentar As TextBox
    Friend WithEvents TimerEingabeFeldTimer As System.Windows.Forms.Timer
    Friend WithEvents TimerOIMitArgumentGestartet As System.Windows.Forms.Timer
    Friend WithEvents TimerTasteranzeigeMonitor As System.Windows.Forms.Timer
    Friend WithEvents SprungInBarcodeBereichMenu2 As ToolStripMenuItem
    Friend WithEvents TimerBarcodeActiviert As System.Windows.Forms.Timer
    Friend WithEvents TimerEventsStarter As System.Windows.Forms.Timer
    Friend WithEvents ListenSpeichernMenu As ToolStripMenuItem
    Friend WithEvents TimerSetFilter As System.Windows.Forms.Timer
    Friend WithEvents TimerCopyBarcodeFromFile As System.Windows.Forms.Timer
    Friend WithEvents TimerMonitoringBarcodeFileExists As System.Windows.Forms.Timer
    Friend WithEvents butPause As Button
    Friend WithEvents TimerRunPartProgram As System.Windows.Forms.Timer
    ''' <summary>
    ''' BackgroundWorker runs DoWork on a thread-pool thread, while ProgressChanged and
    ''' RunWorkerCompleted are raised on the thread that called RunWorkerAsync when that is the
    ''' UI thread, so only those two handlers may update controls directly.
    ''' </summary>
    Friend WithEvents AsyncWorker As BackgroundWorker
    Friend WithEvents MenueBarcodeFileReadingActivate As ToolStripMenuItem
    ''' <summary>
    ''' A text box hosted in a ToolStrip, so its text is read through its Text property like a
    ''' normal TextBox, but it sits in the strip's layout rather than the form's.
    ''' </summary>
    Friend WithEvents tbxBarkodeStart As ToolStripTextBox
    Friend WithEvents RegisterKarten As TabControl
    ''' <summary>
    ''' Declared as a status-strip label rather than a Button, so it reacts to Click but cannot
    ''' take keyboard focus or be pressed with Enter or Space.
    ''' </summary>
    Friend WithEvents butStartPalletRun As ToolStripStatusLabel
    Friend WithEvents MenuSpanisch As ToolStripMenuItem
    Friend WithEvents MenuStartMessungErneut As ToolStripMenuItem
    Friend WithEvents DataGridViewTextBoxColumn2 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewImageColumn3 As DataGridViewImageColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn5 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn6 As DataGridViewTextBoxColumn
    Friend WithEvents MnuManual As ToolStripMenuItem
    Friend WithEvents MnuFlash As ToolStripMenuItem
    Friend WithEvents ToolTipPallet As ToolTip
    Friend WithEvents DataGridViewTextBoxColumn1 As DataGridViewTextBoxColumn
    Friend WithEvents VariablenWert As DataGridViewTextBoxColumn
    Friend WithEvents grb_BereicheTabelle As GroupBox
    Friend WithEvents dgvMessauftragPalettenlaufBereiche As DataGridView
    Friend WithEvents LblStop As Label
    Friend WithEvents LblPause As Label
    Friend WithEvents PbLoadMultiPallet As PictureBox
    Friend WithEvents TbMultiPalletName As CustControl.CustomTextBox
    Friend WithEvents PbImage As PictureBox
    Friend WithEvents TimerMultiPallet As System.Windows.Forms.Timer
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents LblCurrentPallet As Label
    Friend WithEvents PbSelectAllPlaces As PictureBox
    Friend WithEvents PbDeselectAllPlaces As PictureBox
    Friend WithEvents PbSaveMultiPallet As PictureBox
    Friend WithEvents TbStartCode As CustControl.CustomTextBox
    Friend WithEvents cbx_ListeDerExtAusrichtungen As CustControl.CustomComboBox
    Friend WithEvents MnuChanges As ToolStripMenuItem
    Friend WithEvents SeparatorHelp As ToolStripSeparator
    Friend WithEvents MnuIdeaCenter As ToolStripMenuItem
    Friend WithEvents SeparatorFile As ToolStripSeparator
    Friend WithEvents TlpUpdate As TableLayoutPanel
    Friend WithEvents LbUpdate As Label
    Friend WithEvents BtDownload As Button
    Friend WithEvents BtClose As Button
    Friend WithEvents ChSavePlaceStatus As CheckBox

    ''' <summary>
    ''' Sends the message to the child control with id nIDDlgItem inside the dialog hDlg and
    ''' returns that control's result; it equals a GetDlgItem lookup followed by SendMessage,
    ''' and the A alias selects the ANSI variant.
    ''' </summary>
    Public Declare Function SendDlgItemMessage Lib "user32" Alias "SendDlgItemMessageA" (ByVal hDlg As Integer, ByVal nIDDlgItem As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
    ''' <summary>
    ''' Returns the handle of the child control with the given id in the dialog, or zero when
    ''' the dialog has no such control or the handle is invalid.
    ''' </summary>
    Private Declare Function GetDlgItem Lib "user32.dll" (ByVal hDlg As Integer, ByVal nIDDlgItem As Integer) As Integer
    ''' <summary>
    ''' ANSI variant chosen by its alias; it copies at most cch characters of the window's title
    ''' or control text into the buffer lpString, including the terminating null, and returns
    ''' the number of characters copied without the null.
    ''' </summary>
    Private Declare Function GetWindowText Lib "user32.dll" Alias "GetWindowTextA" (ByVal hwnd As Integer, ByVal lpString As String, ByVal cch As Integer) As Integer
    ''' <summary>
    ''' Returns the text length in characters without the terminating null, so a buffer for
    ''' GetWindowText must be one larger than this value to hold the whole text.
    ''' </summary>
    Private Declare Function GetWindowTextLength Lib "user32.dll" Alias "GetWindowTextLengthA" (ByVal hwnd As Integer) As Integer

End Class
