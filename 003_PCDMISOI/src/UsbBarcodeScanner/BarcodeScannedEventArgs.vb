Namespace UsbBarcodeScanner
Public Class BarcodeScannedEventArgs
    Inherits EventArgs

    ''' <summary>
    ''' Set once in the constructor, so handlers sharing these args cannot change it.
    ''' </summary>
    Public ReadOnly Property Barcode As String
    Public Sub New(barcode As String)
        Me.Barcode = barcode
    End Sub
End Class
End Namespace
