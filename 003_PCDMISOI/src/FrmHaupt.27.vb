Option Explicit On

Imports System
Imports System.Diagnostics
Imports System.Math
Imports System.Windows.Forms
Imports System.Drawing
Imports Engine_PCDLRN

Imports System.Threading
Imports System.Threading.Thread
Imports System.ComponentModel
Imports System.Timers

Imports System.Drawing.Drawing2D
Imports System.Diagnostics.Eventing

Imports PCDMIS_OI.UsbBarcodeScanner
Imports PCDMIS_OI.ProgressBarWithCaption
Imports Newtonsoft.Json
Imports System.Runtime.InteropServices


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class FrmHaupt
    Inherits System.Windows.Forms.Form

#Region "Felder der Klasse FrmHaupt"


#Region "Felder : DeadTime, Start Ende"
    'ACHTUNG: Wenn Programmstart erkannt wurde, Zeit aller Timer für den Zeitaufwand stoppen und wieder starten, sobald Programmstart vorbei ist.


#End Region


#Region "Felder der MessStart,Pallenlauf"

    'MessStart für den Palettenlauf

    'Hier wird das Ende des Messstartes registriert

#End Region


#Region "Felder Messaftrag Start, Dimensionen"
    'Variable hier wird als Start für die Strings verwendet

    'Dimensionen fürdie verschiedenen Dimensionstypes


#End Region


#Region "Felder AddOn"


    'Wenn die MultiPallet Maske geladen ist, darf das geladene Einzelteil NICHT in den aktuellen PALL-Wert gesetzt werden.
    'Dies wird verhindert, weil die Maske nachVorgabe von FF erst für das laufende Teil nach dem Einfügen des
    'PALLET(TDOC(TPOS,TPAL)) Befehls angezeigt werden.

#End Region


#Region "Felder Prozess abfrage"
#End Region

#Region "Felder Timers"
    'Timer für das Anzeigen der Tasten auf dem Monitor


#End Region

#Region "Felder OI Öffnen , Reports , DOS Commando Prompte"


#End Region

#Region "Felder Standart"
    'Pictureboxen listen für Wartung, Hupe, Lichter


#End Region

#Region "Programm Ende"
    'wird verwendet, um der Variable in PcdMsgBox mitzuteilen, dass die PCDMIS Meldungsfenster geöffnet sind.
    'eden PCDMSg:: Diese Variable wird missbraucht um zu sehen, ob die PcdMsgBox vom Anwender angezeigt wurde.



#End Region

#Region "ToolTip Text"
#End Region


#Region "Felder und Paramin Konstanten von PCDLRN.CellularSearchBx"
    'FindWindow:

    'Für das suchen des Fensters in das die Werte geschrieben werden müssen...(ExecuteOptions)
    'Erklärung: ExecuteOptions ist der Speicher in dem die Werte welche bearbeitet, bzw, ausgeführt werden, gespeichert sind.

    'Fügt etwas in den ausgewählten Textbereich ein ()
    Public Const BM_CLICK As Integer = 245

    'Handle für die Messageboxen

    ''' <summary>
    ''' Sends one window message to the control with ID nIDDlgItem inside dialog hDlg, so a button
    ''' can be pressed by its dialog ID without first looking up its own handle. With BM_CLICK,
    ''' wParam and lParam are both 0. The button then gets a press and release and notifies the
    ''' dialog as if the operator had clicked it. The click can fail while the dialog is not the
    ''' active window. The "A" alias takes ANSI text, matching the Ansi keyword.
    ''' </summary>
    Public Declare Ansi Function SendDlgItemMessage Lib "user32" Alias "SendDlgItemMessageA" (ByVal hDlg As Integer, ByVal nIDDlgItem As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
    ''' <summary>
    ''' Returns the handle of the child control with the given ID, or 0 when hDlg is not a dialog or
    ''' has no control with that ID. A 0 result must be checked before it is used as a handle.
    ''' </summary>
    Private Declare Ansi Function GetDlgItem Lib "user32.dll" (ByVal hDlg As Integer, ByVal nIDDlgItem As Integer) As Integer
    ''' <summary>
    ''' The function writes at most cch - 1 characters plus a terminating null into lpString, so the
    ''' string passed in must already hold at least cch characters. Text goes through the system
    ''' ANSI code page, so characters outside it come back as question marks.
    ''' </summary>
    Private Declare Ansi Function GetWindowText Lib "user32.dll" Alias "GetWindowTextA" (ByVal hwnd As Integer, ByVal lpString As String, ByVal cch As Integer) As Integer
    ''' <summary>
    ''' Returns the title length without the terminating null. Example: a title of 12 characters
    ''' returns 12, so the buffer and cch for GetWindowText must be 13 to get the whole title.
    ''' </summary>
    Private Declare Ansi Function GetWindowTextLength Lib "user32.dll" Alias "GetWindowTextLengthA" (ByVal hwnd As Integer) As Integer


#End Region

    'Flag um zu testen, ob der Stop Button die Messung angehalten hat

    'Felder für Lichter und Hupe


    '******************************************
    'Flag um Zu prüfen, ob auch immer nur ein Programm in die Liste eingefügt wurd
    ' PROGRAMMLISTE:

    'Flag das Prüft, ob in einem Bild eine Selektion mit der Maus gemacht wird.
    'Beim Loslassen der Maustaste wird gleichzeitig ein Doppelklick simuliert.

    'Objekt mit dem die Timer für alle Eventgesteuerten Ereignisse gestartet werden

    'Variable für den Überschreibungsschutz für den Programmnamen in der Spalte 3 der Dataypes.
    'Wenn die Maske für das Einfügen per Barcode ausgewählt wird und das Fenster zum Speichern der Liste aufgeht,
    'wird der Name der Testtyp-Spalte (3) überschrieben.

    'Klassen Objekt um zu sehen meine Configuratoren scaht ich an

    'Klasse um die Maske per API zu finden, Sperren, aufrufen und die Daten schreiben welche automatisch um gewünschten Programm ausgewählt werden sollen.


    'Wird in der frmPcdMessageBox aufgerufen und hier von anderen Forms aufgerufen.
    'Um zu schauen, ob es sich um ein "Program Was Stopped By Programm"-Grund gehandelt hat.

    'Umd die Meldung wo ein Fehler gesucht wird, rausfischen zu können.

    'Um zu sehen, ob gerade eine Meldung geöffnet wurde.
    'Um zu sehen, ob die Msg autoContinue=True hat.



#End Region


#Region "Vom Designer generierter Code"

    'Die Komponenten der auftragsoberfläche


#End Region

End Class
