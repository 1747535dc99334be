' Stand-in for the licence server (not available): listens on 127.0.0.1 at the port its caller
' gives and refuses every request with 403 Forbidden.
Imports System.IO
Imports System.Net

Public NotInheritable Class LicenseServer
    Implements IDisposable

    Private ReadOnly listener As New HttpListener()
    Public ReadOnly Property Url As String

    Public Sub New(ByVal port As Integer)
        Url = "http://127.0.0.1:" & port & "/"
        listener.Prefixes.Add(Url)
        listener.Start()
        listener.BeginGetContext(AddressOf Refuse, Nothing)
    End Sub

    Private Sub Refuse(ByVal result As IAsyncResult)
        Try
            Dim context As HttpListenerContext = listener.EndGetContext(result)
            listener.BeginGetContext(AddressOf Refuse, Nothing)
            context.Request.InputStream.CopyTo(Stream.Null)
            context.Response.StatusCode = 403
            context.Response.Close()
        Catch
            ' The listener was closed.
        End Try
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        listener.Close()
    End Sub
End Class
