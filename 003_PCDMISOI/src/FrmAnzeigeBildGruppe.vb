Imports System.Collections.Concurrent
Imports System.Drawing.Image
Imports System.Runtime.InteropServices

Partial Public Class FrmAnzeigeBildGruppe
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set from outside the form; the back and closing handler calls Threads.ClearAll() through it.
    ''' Threads is shared, so that call also works while the field is not assigned.
    ''' </summary>
    Public dctThreadsWithImageRessourcesForDisposing As dctThreadsWithImageRessourcesForDisposingClass

#Region "Anzeigeeinstellung"

    Private intAnzahlteileX As Integer
    Private intAnzahlteileY As Integer
    Private sngBreite As Single
    Private sngHoehe As Single
    Private dctGroupPictures As ConcurrentDictionary(Of Integer, ConcurrentDictionary(Of Integer, Image))

    Private CurrentPictureIndex As Integer

    Private intSizeUeberschriften As Integer = 16
    Private blnThreadAnzeigeBildGruppeEnable As Boolean

#End Region

#Region "Fehlercode-handling"

#End Region

    Private trdDispose As Threading.Thread

    Private Delegate Sub delSubOpenNextGroup(intOldGroupIndex As Integer)

    Public Sub Init()
        InitializeComponent()

        SubLadeSprachabhaengigeSchriftarten()
    End Sub

    Private Sub SubLadeSprachabhaengigeSchriftarten()
    End Sub

#Region "Zurück"
    ''' <summary>
    ''' Wir mit dem Schliessen wird die ÜBerwachung abgebrochen
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub BtnZurueck_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnZurueck.Click, Me.FormClosing
        ' Also runs on FormClosing, and with plain EventArgs it cannot cancel the close, so on
        ' that path the form still closes after Hide.
        If trdDispose IsNot Nothing Then trdDispose.Abort()
        dctThreadsWithImageRessourcesForDisposing.Threads.ClearAll()
        Timer1Anzeigebildgruppe.Interval = 1
        blnThreadAnzeigeBildGruppeEnable = False
        Timer1Anzeigebildgruppe.Stop()
        Me.Hide()
    End Sub
#End Region

#Region "Form"


    Private Sub SubClear()
        LblCurrentHdrText.Text = ""
        If Not panz.Image Is Nothing Then
            ' The image goes through ClsToolBox.SubDispose before the reference is cleared.
            ClsToolBox.SubDispose(panz.Image)
            panz.Image = Nothing
        End If
        panz.Enabled = False
    End Sub
#End Region

#Region "Anzeigen des Bildes"
    Private Sub Tmr_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tmr.Tick
        Dim pos As Point
        pos = MousePosition
        pos = PointToClient(pos)
        ' The cursor position in client coordinates decides visibility: (40, 20) shows the back
        ' button and (120, 20) hides it. Negative values left of or above the form also show it.
        If pos.X < 100 And pos.Y < 50 Then
            BtnZurueck.Visible = True
        Else
            BtnZurueck.Visible = False
        End If
    End Sub

    Public Sub SubResizeForm(Optional ByVal blnResizeHoehe As Boolean = False, Optional ByVal blnResizeBreite As Boolean = False)
        Dim s As Object

        s = LblHeaderText
        dbResizeForm(False, intSizeUeberschriften, s.Width, s.Height)
        ' Centres the label on the primary screen, not on the form: a 1920-pixel screen and a
        ' 400-pixel label give Left = 760.
        s.Left = (Screen.PrimaryScreen.Bounds.Width - s.Width) / 2
    End Sub

    Private Sub dbResizeForm(ByVal blnResizeFont As Boolean, ByVal intFontSize As Integer, ByRef intWidth As Integer, ByRef intHeight As Integer)
        If blnResizeFont AndAlso intFontSize > 0 Then LblHeaderText.Font = New Font(LblHeaderText.Font.FontFamily, intFontSize)
        Dim sz As Size = TextRenderer.MeasureText(LblHeaderText.Text, LblHeaderText.Font)
        intWidth = sz.Width
        intHeight = sz.Height
    End Sub


    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
#If DEBUG Then
        ' Only DEBUG builds report the new instance to ClsToolBox.SubTraceNew.
        ClsToolBox.SubTraceNew(Me)
#End If
    End Sub
#End Region

    Private Class ClsToolBox
        Public Shared Sub SubDispose(ByVal objImage As Image)
            If objImage IsNot Nothing Then objImage.Dispose()
        End Sub

        Public Shared Sub SubTraceNew(ByVal objNew As Object)
            Debug.WriteLine("New " & objNew.GetType().Name)
        End Sub
    End Class

    Public Class dctThreadsWithImageRessourcesForDisposingClass
        Public Shared ReadOnly Property Threads As New ThreadsWithImageRessources

        Public Class ThreadsWithImageRessources
            Inherits ConcurrentDictionary(Of Integer, Threading.Thread)

            Public Sub ClearAll()
                For Each trd As Threading.Thread In Values
                    If trd IsNot Nothing AndAlso trd.IsAlive Then trd.Join(100)
                Next
                Clear()
            End Sub
        End Class
    End Class

End Class
