Partial Public Class FrmHaupt
    Inherits System.Windows.Forms.Form

#Region "Lokale Variablen"

#Region "Bereich Sperren"
    ''' <summary>
    ''' Top and Left integer offsets; as a Structure it is copied on assignment, so changing a copy
    ''' leaves the stored position unchanged.
    ''' </summary>
    Public Structure BereichLage
        Dim Top As Integer
        Dim Left As Integer
    End Structure
    ''' <summary>
    ''' Groups two BereichLage values, one each under the names Variablen and qc; both start with
    ''' zero offsets.
    ''' </summary>
    Public Structure Bereiche
        Dim Variablen As BereichLage
        Dim qc As BereichLage
    End Structure
#End Region

#Region "Bereich ListBoxen"
    ''' <summary>
    ''' Holds a row then a column; RowCol below has the same two integers declared column first, so
    ''' converting between them means copying fields one by one.
    ''' </summary>
    Public Structure Adress_
        Dim Row As Integer
        Dim Col As Integer
    End Structure

    Public Structure RowCol
        Dim Col As Integer
        Dim Row As Integer
    End Structure

    ''' <summary>
    ''' Multi-select state: a Ctrl flag plus start and end positions; nothing here keeps StartPos at
    ''' or below EndPos.
    ''' </summary>
    Public Structure PressMouseMultiselect
        Dim CTRLPresed As Boolean
        Dim StartPos As Integer
        Dim EndPos As Integer
    End Structure
#End Region

#Region "Bereich Prozess_Ablauf"
    ''' <summary>
    ''' One process list entry of three strings, each Nothing until assigned.
    ''' </summary>
    Private Structure Liste
        Dim Type As String
        Dim File As String
        Dim Startkommando As String
    End Structure

    'variable für platzfindung
    Private Structure LaufParameter
        ''' <summary>
        ''' Start slot and part count for a run; both are zero on declaration.
        ''' </summary>
        Dim StartPlatz As Integer
        Dim AnzahlDerTeile As Integer
    End Structure

#End Region

#Region "Timer"
    ''' <summary>
    ''' Every field is an independent Boolean defaulting to False, so any number of flags can be set
    ''' together.
    ''' </summary>
    Public Structure MyTimers
        Dim Starttimer As Boolean
        Dim ProgrammAbbruchStarten As Boolean
        Dim MsgBoxUpdate As Boolean
        Dim OIMitArgumentGestartet As Boolean
        Dim EingabeFeldTimer As Boolean
        Dim RahmenFarbeProzesseUmschalten As Boolean
        Dim MessAblaufStart As Boolean
        Dim EventsStarter As Boolean
        Dim ProgrammAngehaltenEinfachlauf As Boolean
        Dim ProgrammEndeEinfachlauf As Boolean
        Dim ProzesseGeschlossenEinfachlauf As Boolean
        Dim BCProgrammStart As Boolean
        Dim BCMessung As Boolean
        Dim BCFokus As Boolean
        Dim ProgrammEndeMehrfachlauf As Boolean
        Dim ProzesseGeschlossenMehrfachlauf As Boolean
        Dim CopyBarcodeFromFile As Boolean
        Dim ProgrammEndePalettenlauf As Boolean
        Dim ProzesseGeschlossenPalettenlauf As Boolean
        Dim LaufFreigabePalettenlauf As Boolean
        Dim ProgrammAngehalten As Boolean
        Dim MonitoringBarcodeFileExists As Boolean
        Dim ProgrammLaufEnde As Boolean
        Dim TasteranzeigeMonitor As Boolean
        Dim SetFilter As Boolean
        Dim BarcodeActiviert As Boolean
        Dim RunPartProgram As Boolean
    End Structure
#End Region

#Region "Delegates"
    ''' <summary>
    ''' StrText and ValueText take a Boolean rather than a string, so they share the OE and
    ''' bWertSchreiben signature; MYObjektText and sWertSchreiben pass a string.
    ''' </summary>
    Public Delegate Sub MYObjektText(ObjektID As Object, sMyString As String)
    Public Delegate Sub OE(ObjectID As Object, bEnable As Boolean)
    Public Delegate Sub StrText(ObjectID As Object, bEnable As Boolean)
    Public Delegate Sub TS(TimerID As Object, bEnable As Boolean)
    Public Delegate Sub ValueText(ObjectID As Object, bEnable As Boolean)
    Public Delegate Sub bWertSchreiben(ObjektID As Object, bEnable As Boolean)
    Public Delegate Sub sWertSchreiben(ObjektID As Object, sString As String)
#End Region

#End Region

End Class
