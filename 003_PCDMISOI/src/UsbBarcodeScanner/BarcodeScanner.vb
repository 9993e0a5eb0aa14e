Namespace UsbBarcodeScanner
''' <summary>
''' Listens to the keys of a form for a USB scanner working as a keyboard. Such a scanner types
''' the code into the form like a keyboard, so a scan is told from typing by its keys: all of them
''' arrive within MaxKeyInterval of each other and the last one is Enter. The keys are only
''' watched, never swallowed, so they still reach the focused control.
''' </summary>
Public Class BarcodeScanner

    Public Event BarcodeScanned(sender As Object, e As BarcodeScannedEventArgs)

    ''' <summary>
    ''' Longest pause between two keys of one scan, Enter included. A person typing is slower.
    ''' </summary>
    Public Property MaxKeyInterval As TimeSpan = TimeSpan.FromMilliseconds(50)

    ''' <summary>
    ''' Fewest characters a scan must have before its Enter.
    ''' </summary>
    Public Property MinLength As Integer = 3

    Private ReadOnly target As Form
    Private ReadOnly buffer As New System.Text.StringBuilder
    Private lastKeyTime As DateTime = DateTime.MinValue
    Private running As Boolean

    Public Sub New(form As Form)
        target = form
    End Sub

    Public ReadOnly Property IsRunning As Boolean
        Get
            Return running
        End Get
    End Property

    ''' <summary>
    ''' Starts watching the form's keys. KeyPreview lets the form see the keys before the focused
    ''' control does.
    ''' </summary>
    Public Sub Start()
        If running OrElse target Is Nothing Then Exit Sub
        buffer.Clear()
        target.KeyPreview = True
        AddHandler target.KeyPress, AddressOf Target_KeyPress
        AddHandler target.KeyDown, AddressOf Target_KeyDown
        running = True
    End Sub

    Public Sub [Stop]()
        If Not running OrElse target Is Nothing Then Exit Sub
        RemoveHandler target.KeyPress, AddressOf Target_KeyPress
        RemoveHandler target.KeyDown, AddressOf Target_KeyDown
        buffer.Clear()
        running = False
    End Sub

    ''' <summary>
    ''' The decision, fed one key at a time with the time it arrived. Returns the scanned code when
    ''' keyChar is Enter (vbCr) and ends a scan, otherwise Nothing. A key that comes later than
    ''' MaxKeyInterval after the one before starts the collection anew, so typed text never
    ''' reaches MinLength fast enough: for example "4711" at 10 ms intervals followed by Enter gives
    ''' "4711", the same keys at 200 ms intervals give Nothing.
    ''' </summary>
    Public Function KeyReceived(keyChar As Char, time As DateTime) As String
        Dim inTime As Boolean = (time - lastKeyTime) <= MaxKeyInterval
        lastKeyTime = time

        If keyChar = ControlChars.Cr Then
            Dim code As String = Nothing
            If inTime AndAlso buffer.Length >= MinLength Then
                code = buffer.ToString()
            End If
            buffer.Clear()
            Return code
        End If

        If Not inTime Then buffer.Clear()
        If Not Char.IsControl(keyChar) Then buffer.Append(keyChar)
        Return Nothing
    End Function

    Private Sub Target_KeyPress(sender As Object, e As KeyPressEventArgs)
        ' Enter is taken from KeyDown, which comes before the focused control handles it.
        If e.KeyChar = ControlChars.Cr Then Exit Sub
        KeyReceived(e.KeyChar, DateTime.Now)
    End Sub

    Private Sub Target_KeyDown(sender As Object, e As KeyEventArgs)
        If e.KeyCode <> Keys.Enter Then Exit Sub
        Dim code As String = KeyReceived(ControlChars.Cr, DateTime.Now)
        If code IsNot Nothing Then
            RaiseEvent BarcodeScanned(Me, New BarcodeScannedEventArgs(code))
        End If
    End Sub

End Class
End Namespace
