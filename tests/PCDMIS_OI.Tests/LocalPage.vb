' Runs a small HTTP server on a random loopback port under the /updates/ prefix and answers each
' request from an in-memory table of names and bytes. The constructor starts the listener and its
' background thread before any Add call, so tests add pages after construction. Names missing from
' the table get 404. Dispose closes the listener, which ends the serving loop.
Imports System.Net
Imports System.Text
Imports System.Threading

''' <summary>Serves fixed pages and files from 127.0.0.1 for the updater tests.</summary>
Public NotInheritable Class LocalPage
    Implements IDisposable

    Private ReadOnly _listener As New HttpListener()
    Private ReadOnly _files As New Dictionary(Of String, Byte())(StringComparer.OrdinalIgnoreCase)
    Public ReadOnly Property Root As String

    Public Sub New()
        Dim port = New Random().Next(20000, 60000)
        Root = $"http://127.0.0.1:{port}/updates/"
        _listener.Prefixes.Add(Root)
        _listener.Start()
        Dim t As New Thread(AddressOf Serve) With {.IsBackground = True}
        t.Start()
    End Sub

    Public Sub Add(name As String, content As Byte())
        _files(name) = content
    End Sub

    Public Sub Add(name As String, text As String)
        _files(name) = Encoding.UTF8.GetBytes(text)
    End Sub

    Private Sub Serve()
        While _listener.IsListening
            Dim ctx As HttpListenerContext
            Try
                ctx = _listener.GetContext()
            Catch
                ' GetContext throws once Dispose has closed the listener, and returning here lets
                ' the background thread finish.
                Return
            End Try
            ' The key is the path after the prefix, so a request for /updates/a/b looks up "a/b",
            ' compared without regard to case.
            Dim name = ctx.Request.Url.AbsolutePath.Substring("/updates/".Length)
            Dim body As Byte() = Nothing
            If _files.TryGetValue(name, body) Then
                ctx.Response.StatusCode = 200
                ctx.Response.OutputStream.Write(body, 0, body.Length)
            Else
                ctx.Response.StatusCode = 404
            End If
            ctx.Response.Close()
        End While
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _listener.Close()
    End Sub
End Class
