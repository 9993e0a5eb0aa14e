Imports PCDMIS_OI.PalletRun

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmEinstellungen
    Inherits System.Windows.Forms.Form

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    Friend WithEvents tbxShutDownCounter As CustControl.CustomTextBox
    Friend WithEvents LbCancelTraceField As Label
    Friend WithEvents TbCancelTraceField As CustControl.CustomTextBox
    Friend WithEvents TbTempOrdnerFuerMessablauf As CustControl.CustomTextBox
    Friend WithEvents TbListenpfad As CustControl.CustomTextBox
    Friend WithEvents TbEinstellungenpfad As CustControl.CustomTextBox
    Friend WithEvents TbBarcodeStartFile As CustControl.CustomTextBox
    Friend WithEvents TbAplicationFullName As CustControl.CustomTextBox
    ''' <summary>
    ''' A check box only holds Checked or CheckState. Any effect of this option comes from code that
    ''' reads it when the form is accepted or loaded.
    ''' </summary>
    Friend WithEvents ChSettingsReadOnly As CheckBox
    Friend WithEvents GbSettingsLocation As GroupBox
    Friend WithEvents RbRegistry As CustControl.CustRadioButton
    Friend WithEvents RbFile As CustControl.CustRadioButton
    Friend WithEvents BtDefaultSettingsPath As Button
    Friend WithEvents BtSaveIni As Button
    ''' <summary>
    ''' The last control field. Each control added with the designer gets another WithEvents Friend
    ''' field in this list.
    ''' </summary>
    Friend WithEvents ChbProbeValidation As CheckBox

#Region " ------------------------------------------------------- Definitionen "

    '''<summary>Definiert den Formularstatus. </summary>
    ''' <remarks>Beim initialisieren des Formulars ist dieser Wert "FALSE", nach dem Laden
    ''' beim anzeigen des Formulars wird der Wert auf "TRUE" gesetzt. Der Wert wird 
    ''' in der Klasse verwendet, um zu prüfen, ob steuerelemente beim laden des Formulars
    ''' verändert werden. So kann zielicher prüfung des Formstatus auf veränderung der Werte
    ''' abgefragt werden.</remarks>
    Private FormLoaded As Boolean

    ''' <summary>
    ''' An array reference, so it is Nothing until assigned. Using Length or For Each before then
    ''' throws, while an empty array allows both and simply has no elements.
    ''' </summary>
    Private usePages As String()
    ''' <summary>
    ''' An Integer starts at 0, which is also the index of a grid's first row. On its own, the
    ''' default value cannot tell "first row selected" apart from "nothing selected yet".
    ''' </summary>
    Private SelectedRow As Integer
    ''' <summary>
    ''' Assigning a grid to this field stores a reference, not a copy. Edits made through MyDGV
    ''' change the grid it points to, and the field stays Nothing until it is set.
    ''' </summary>
    Private MyDGV As DataGridView
    ''' <summary>
    ''' Point is a structure, so this field starts at (0, 0). Assigning it from another Point copies
    ''' the X and Y values rather than sharing them.
    ''' </summary>
    Private point As Point
    ''' <summary>
    ''' Holds a reference to a Label. Setting Text through this field changes whichever label it
    ''' currently points to, and it is Nothing until assigned.
    ''' </summary>
    Private runLabel As Label
    ''' <summary>
    ''' A list reference that is Nothing until created. Calling Count or Add on it before assignment
    ''' throws, and a newly created list starts empty.
    ''' </summary>
    Private oriStartOffset As List(Of Cls_StartOffset)
    ''' <summary>
    ''' Boolean fields start as False. Both offset flags therefore count as off until code sets
    ''' them.
    ''' </summary>
    Private useMPDefaultOffset As Boolean
    Private useMPPresetOffset As Boolean

#End Region

End Class
