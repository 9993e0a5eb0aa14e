Imports System.Collections.Concurrent

Partial Public Class FrmAnzeigeBildPalette
    Inherits System.Windows.Forms.Form

#Region "Klassenvariabeln"

    ''' <summary>
    ''' Set by the caller; the close handler calls Threads.ClearAll() through it. Threads is
    ''' shared, so that call also works while the field is not assigned.
    ''' </summary>
    Public dctThreadsWithImageRessourcesForDisposing As dctThreadsWithImageRessourcesForDisposingClass

    Private CurrentPictureIndex As Integer
    Private CurrentBook As ConcurrentDictionary(Of Integer, Image)
    Private blnThreadAnzeigeBildPaletteEnable As Boolean
#End Region

#Region "Anzeigeeinstellung"
#End Region

    Private trdDispose As Threading.Thread

    Private Delegate Sub delSubOpenNextPallet(i As Integer)

    Public Sub Init()
        If BtnZurueck Is Nothing Then InitializeComponent()
    End Sub

#Region "Zurück"
    ''' <summary>
    ''' Wir mit dem Schliessen wird die ÜBerwachung abgebrochen
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub BtnZurueck_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnZurueck.Click, Me.FormClosing
        ' Handles both the back button and FormClosing; with plain EventArgs it cannot cancel
        ' closing, so on that path the form still closes after being hidden.
        If trdDispose IsNot Nothing Then trdDispose.Abort()
        dctThreadsWithImageRessourcesForDisposing.Threads.ClearAll()
        ' The interval is reset to 1 ms before Stop, so the next Start ticks almost immediately.
        Timer1Anzeigebildpalette.Interval = 1
        blnThreadAnzeigeBildPaletteEnable = False
        Timer1Anzeigebildpalette.Stop()
        Me.Hide()
    End Sub
#End Region


#Region "Form"

    Private Sub SubClear()
        LblCurrentHdrText.Text = ""
        If Not panz.Image Is Nothing Then
            ' Releases the shown image through ClsToolBox.SubDispose before clearing the
            ' reference, then disables the picture box.
            ClsToolBox.SubDispose(panz.Image)
            panz.Image = Nothing
        End If
        panz.Enabled = False
    End Sub

#End Region

#Region "Anzeigen des Bildes"


#End Region


    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
#If DEBUG Then
        ' Only DEBUG builds report new instances to ClsToolBox.SubTraceNew.
        ClsToolBox.SubTraceNew(Me)
#End If
    End Sub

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
