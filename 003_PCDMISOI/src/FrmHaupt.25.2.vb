Partial Public Class FrmHaupt
    Inherits System.Windows.Forms.Form

#Region "Eigen definierte Typen"
    ''' <summary>
    ''' Ändert abhängig ob eine Messung gelaufen ist die Objekt-Farbe, wie es vorher war.
    ''' </summary>
    ''' <param name="ObjectID">Die Form oder das Objekt</param>
    ''' <param name="bEnable">Ob eine Messung gelaufen ist</param>
    Public Delegate Sub OE(ByVal ObjectID As Object, ByVal bEnable As Boolean)
    ''' <summary>
    ''' Schreibt Text in ein Label oder TextBox. Ersetzt Werte wenn welche
    ''' in der {} Struktur erstellt worden ist. Zb.: {Zahl}
    ''' Verwendete Schreibweise bei einer Textbox statt Textbox benutzen los.
    ''' </summary>
    ''' <param name="ObjectID">Die Form oder das Objekt</param>
    ''' <param name="bEnable"></param>
    Public Delegate Sub bWertSchreiben(ByVal ObjektID As Object, ByVal bEnable As Boolean)
    ''' <summary>
    ''' Schreibt Text in ein Label oder TextBox. Ersetzt Werte wenn welche
    ''' in der {} Struktur erstellt worden ist. Zb.: {Zahl}
    ''' Verwendete Schreibweise bei einer Textbox statt Textbox benutzen los.
    ''' </summary>
    ''' <param name="ObjektID">Die Form</param>
    ''' <param name="sString">Text</param>
    Public Delegate Sub sWertSchreiben(ByVal ObjektID As Object, ByVal sString As String)
    ''' <summary>
    ''' Simulieren einer Texteingabe durch Barcode lesen:
    Public Delegate Sub StrText(ByVal ObjectID As Object, ByVal bEnable As Boolean)
    ''' <summary>
    ''' Simulieren einer BoolText eingabe durch Barcode lesen Ja/Nein, True/False:
    Public Delegate Sub ValueText(ByVal ObjectID As Object, ByVal bEnable As Boolean)
    ''' <summary>
    ''' Same parameter list as OE, StrText and ValueText, so any method matching one fits them all.
    ''' </summary>
    Public Delegate Sub TS(ByVal TimerID As Object, ByVal bEnable As Boolean)
    Public Delegate Sub MYObjektText(ByVal ObjektID As Object, ByVal sMyString As String)
    ''' <summary>
    ''' Each field is a plain Boolean flag. Because this is a structure, a copy taken into a local
    ''' variable has its own flags, and setting one there leaves the original unchanged.
    ''' </summary>
    Public Structure MyTimers
        Public Starttimer As Boolean
        Public ProgrammAbbruchStarten As Boolean
        Public MsgBoxUpdate As Boolean
        Public OIMitArgumentGestartet As Boolean
        Public EingabeFeldTimer As Boolean
        Public RahmenFarbeProzesseUmschalten As Boolean
        Public MessAblaufStart As Boolean
        Public EventsStarter As Boolean
        Public ProgrammAngehaltenEinfachlauf As Boolean
        Public ProgrammEndeEinfachlauf As Boolean
        Public ProzesseGeschlossenEinfachlauf As Boolean
        Public BCProgrammStart As Boolean
        Public BCMessung As Boolean
        Public BCFokus As Boolean
        Public ProgrammEndeMehrfachlauf As Boolean
        Public ProzesseGeschlossenMehrfachlauf As Boolean
        Public CopyBarcodeFromFile As Boolean
        Public ProgrammEndePalettenlauf As Boolean
        Public ProzesseGeschlossenPalettenlauf As Boolean
        Public LaufFreigabePalettenlauf As Boolean
        Public ProgrammAngehalten As Boolean
        Public MonitoringBarcodeFileExists As Boolean
        Public ProgrammLaufEnde As Boolean
        Public TasteranzeigeMonitor As Boolean
        Public SetFilter As Boolean
        Public BarcodeActiviert As Boolean
        Public RunPartProgram As Boolean
    End Structure
#End Region

#Region "Mouse Multiselect"
    Public Structure PressMouseMultiselect
        ''' <summary>
        ''' StartPos and EndPos are not ordered by the structure, so EndPos may be smaller than
        ''' StartPos.
        ''' </summary>
        Public CTRLPresed As Boolean
        Public StartPos As Integer
        Public EndPos As Integer
    End Structure
#End Region

#Region "Programm Variationen"
    ''' <summary>
    ''' Daten eines Programmes was gemessen werden soll
    ''' </summary>
    ''' <remarks></remarks>
    Private Structure Liste
        ''' <summary>
        ''' Dim inside a Structure declares public fields. Since Liste is private, they are still
        ''' only reachable within FrmHaupt.
        ''' </summary>
        Dim Type As String
        Dim File As String
        Dim Startkommando As String
    End Structure

#End Region

#Region "Mehrfachlauf Vars"
    ''' <summary>
    ''' Startposition und Anzahl der Teile als Parameter lesen
    ''' </summary>
    ''' <remarks></remarks>
    Private Structure LaufParameter
        ''' <summary>
        ''' Both values are zero until assigned. The structure does not check the start place or the
        ''' part count.
        ''' </summary>
        Dim StartPlatz As Integer
        Dim AnzahlDerTeile As Integer
    End Structure

#End Region

#Region "Paletten"
    ''' <summary>
    ''' RowCol and Adress_ hold the same two values in opposite field order. They are distinct
    ''' types, so one cannot be assigned to the other without copying the fields.
    ''' </summary>
    Public Structure RowCol
        Public Col As Integer
        Public Row As Integer
    End Structure
#End Region

#Region "Programm Menue"
    Public Structure Bereiche
        Public Variablen As BereichLage
        Public od As BereichLage

    End Structure

    Public Structure Adress_
        Public Row As Integer
        Public Col As Integer
    End Structure

    ''' <summary>
    ''' Holds only a position, with no width or height. Because it is a value type, each Bereiche
    ''' field stores its own copy.
    ''' </summary>
    Public Structure BereichLage
        Public Top As Integer
        Public Left As Integer
    End Structure
#End Region
End Class
