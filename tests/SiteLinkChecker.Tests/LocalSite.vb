Imports System.Net
Imports System.Text

''' <summary>
''' A small web site on 127.0.0.1 (and localhost, the same server under another host name) that a
''' test fills with pages. Unknown paths answer 404; a page with NeverAnswer gets no response.
''' </summary>
Public NotInheritable Class LocalSite
    Implements IDisposable

    Public Class Page
        ''' <summary>
        ''' A page answers 200 with an empty UTF-8 HTML body unless a test changes these fields;
        ''' Location is sent only when it is set.
        ''' </summary>
        Public Status As Integer = 200
        Public ContentType As String = "text/html; charset=utf-8"
        Public Body As String = String.Empty
        Public Location As String
        Public NeverAnswer As Boolean
    End Class

    Private ReadOnly _listener As New HttpListener()
    ''' <summary>
    ''' Contexts of NeverAnswer requests are kept here and never closed, so the client gets no
    ''' response.
    ''' </summary>
    Private ReadOnly _held As New List(Of HttpListenerContext)()
    ''' <summary>
    ''' Tests fill this map directly; ServeAsync locks it while it looks up a path.
    ''' </summary>
    Public ReadOnly Pages As New Dictionary(Of String, Page)()
    ''' <summary>
    ''' Field initializers run before the constructor body, so the prefixes below already see the
    ''' chosen port.
    ''' </summary>
    Public ReadOnly Port As Integer = FreePort()

    Public Sub New()
        ' Two prefixes on one port make the same pages reachable under two host names.
        _listener.Prefixes.Add($"http://127.0.0.1:{Port}/")
        _listener.Prefixes.Add($"http://localhost:{Port}/")
        _listener.Start()
        ' The serve loop runs in the background, and the constructor returns without waiting for
        ' it.
        Task.Run(AddressOf ServeAsync)
    End Sub

    Public ReadOnly Property BaseUrl As String
        Get
            ' No trailing slash, so callers append paths that begin with "/".
            Return $"http://127.0.0.1:{Port}"
        End Get
    End Property

    Public Sub Add(path As String, body As String, Optional contentType As String = "text/html; charset=utf-8")
        ' A second Add for the same path replaces the earlier page.
        Pages(path) = New Page() With {.Body = body, .ContentType = contentType}
    End Sub

    ''' <summary>A port that nothing listens on once this returns.</summary>
    Public Shared Function FreePort() As Integer
        ' Port 0 lets the system pick an unused port, which is released again by Stop.
        Dim probe As New Sockets.TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        Return port
    End Function

    Private Async Function ServeAsync() As Task
        While _listener.IsListening
            Dim context As HttpListenerContext
            Try
                ' Once the listener is closed, GetContextAsync throws and the loop returns.
                context = Await _listener.GetContextAsync()
            Catch
                Return
            End Try
            Dim page As Page = Nothing
            SyncLock Pages
                ' The lookup uses AbsolutePath, so a query string does not change which page
                ' answers; unknown paths get a 404 page.
                If Not Pages.TryGetValue(context.Request.Url.AbsolutePath, page) Then
                    page = New Page() With {.Status = 404, .Body = "<html><body>not found</body></html>"}
                End If
            End SyncLock
            If page.NeverAnswer Then
                SyncLock _held
                    _held.Add(context)
                End SyncLock
                ' The held request is left open, and the loop moves on to the next request.
                Continue While
            End If
            Try
                context.Response.StatusCode = page.Status
                context.Response.ContentType = page.ContentType
                ' RedirectLocation sets the Location header, which the 301 page needs.
                If page.Location IsNot Nothing Then context.Response.RedirectLocation = page.Location
                Dim bytes = Encoding.UTF8.GetBytes(page.Body)
                ' The length is set for HEAD as well, so a HEAD reply reports the size of the body
                ' it leaves out.
                context.Response.ContentLength64 = bytes.Length
                If context.Request.HttpMethod <> "HEAD" Then context.Response.OutputStream.Write(bytes, 0, bytes.Length)
                ' A failure while answering one request is swallowed, so the loop keeps serving
                ' the others.
                context.Response.Close()
            Catch
            End Try
        End While
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            ' Closing the listener makes the pending GetContextAsync fail, which ends ServeAsync.
            _listener.Close()
        Catch
        End Try
    End Sub
End Class
