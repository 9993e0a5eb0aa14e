' Hands a scanned barcode string to event handlers, which cannot change it.
Namespace UsbBarcodeScanner
  Public Class BarcodeScannedEventArgs
    Inherits EventArgs

    Public ReadOnly Property Barcode() As String

    Public Sub New(barcode As String)
      ' Sets the backing field of the read-only auto-property.
      _Barcode = barcode
    End Sub

  End Class
End Namespace
