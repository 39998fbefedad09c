' Holds the outcome of checking one URL so that a later request for the same normalized URL can
' reuse it: the first and final status codes, the redirect path, the error kind, display labels,
' the HTTP method used and the timing.
Namespace Models
''' <summary>
''' 同一 URL の再チェックを避けるためのキャッシュ格納用モデル
''' </summary>
Public Class CachedUrlCheckResult
    Public Property NormalizedUrl As String = String.Empty
    Public Property InitialStatusCode As Integer?
    Public Property FinalStatusCode As Integer?
    Public Property FinalUrl As String = String.Empty
    Public Property RedirectChain As New List(Of String)()
    Public Property HasRedirect As Boolean
    Public Property IsFinalSuccess As Boolean
    Public Property ErrorKind As HttpCheckErrorKind = HttpCheckErrorKind.None
    Public Property ShortStatusLabel As String = String.Empty
    Public Property DetailMessage As String = String.Empty
    Public Property ContentType As String = String.Empty
    Public Property UsedFallbackGet As Boolean
    ''' <summary>
    ''' Starts as HEAD; the fallback flag above records a switch to GET.
    ''' </summary>
    Public Property FinalHttpMethod As String = "HEAD"
    Public Property ResponseTimeMs As Long
End Class
End Namespace
