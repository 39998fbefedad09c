Option Strict On

Imports System.IO
Imports System.Net
Imports System.Net.Http
Imports System.Net.Sockets
Imports System.Security.Authentication
Imports System.Threading
Imports SiteLinkChecker.Models

Namespace Services

''' <summary>
''' 1 つの URL を HTTP で確認する（リダイレクトは 1 件ずつ追跡し、結果を分類する）
''' </summary>
Public NotInheritable Class HttpCheckClient
    Implements IDisposable

    ''' <summary>
    ''' Every request from this instance reuses this client. It is created once in the constructor
    ''' and released only by Dispose.
    ''' </summary>
    Private ReadOnly _client As HttpClient

    Public Sub New()
        ' Redirects are followed by hand, so each hop's status and address are recorded.
        Dim handler As New HttpClientHandler() With {
            .AllowAutoRedirect = False,
            .UseCookies = False,
            .AutomaticDecompression = DecompressionMethods.GZip Or DecompressionMethods.Deflate
        }
        ' Passing True makes the client dispose the handler along with it. The client-wide timeout
        ' is disabled because RequestAsync enforces its own per-hop limit through a linked
        ' CancellationTokenSource.
        _client = New HttpClient(handler, True) With {.Timeout = System.Threading.Timeout.InfiniteTimeSpan}
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _client.Dispose()
    End Sub

    ''' <summary>巡回用に HTML ページを GET で取得する（本文も返す）</summary>
    Public Async Function FetchHtmlPageAsync(url As String, options As CrawlOptions, semaphore As SemaphoreSlim,
                                             rateLimiter As HostRateLimiter, cancellationToken As CancellationToken) As Task(Of HtmlPageFetchResult)
        ' The request asks for the body, but a body comes back only for a 2xx HTML or XHTML
        ' response. Every other outcome gives an empty HtmlText while CheckResult still carries
        ' the classification.
        Dim outcome = Await RequestAsync(url, HttpMethod.Get, True, options, semaphore, rateLimiter, cancellationToken).ConfigureAwait(False)
        Return New HtmlPageFetchResult() With {
            .CheckResult = outcome.Result,
            .IsHtmlContent = outcome.IsHtml,
            .HtmlText = If(outcome.Body Is Nothing, String.Empty, HtmlResourceExtractor.DecodeHtmlBytes(outcome.Body, outcome.Result.ContentType))
        }
    End Function

    ''' <summary>リソースの死活を HEAD で確認する（HEAD を受け付けないサーバーには GET で再確認）</summary>
    Public Async Function CheckResourceAsync(url As String, options As CrawlOptions, semaphore As SemaphoreSlim,
                                             rateLimiter As HostRateLimiter, cancellationToken As CancellationToken) As Task(Of CachedUrlCheckResult)
        Dim outcome = Await RequestAsync(url, HttpMethod.Head, False, options, semaphore, rateLimiter, cancellationToken).ConfigureAwait(False)
        Dim status = outcome.Result.FinalStatusCode
        ' 405 and 501 mean the server refused or does not implement HEAD. FinalStatusCode is empty
        ' when the URL was invalid or no response arrived, so those cases are not retried.
        If status.HasValue AndAlso (status.Value = 405 OrElse status.Value = 501) Then
            ' The GET walks the whole redirect chain again from the original URL, and its result
            ' replaces the HEAD result entirely.
            outcome = Await RequestAsync(url, HttpMethod.Get, False, options, semaphore, rateLimiter, cancellationToken).ConfigureAwait(False)
            outcome.Result.UsedFallbackGet = True
        End If
        Return outcome.Result
    End Function

    Private NotInheritable Class RequestOutcome
        Public Result As CachedUrlCheckResult
        Public IsHtml As Boolean
        Public Body As Byte()
    End Class

    Private Async Function RequestAsync(url As String, method As HttpMethod, readHtmlBody As Boolean, options As CrawlOptions,
                                        semaphore As SemaphoreSlim, rateLimiter As HostRateLimiter,
                                        cancellationToken As CancellationToken) As Task(Of RequestOutcome)
        ' NormalizedUrl and FinalUrl start as the input, so even an InvalidUrl result names the
        ' address that was requested.
        Dim result As New CachedUrlCheckResult() With {.NormalizedUrl = url, .FinalUrl = url, .FinalHttpMethod = method.Method}
        Dim outcome As New RequestOutcome() With {.Result = result}
        Dim elapsed As New Stopwatch()

        Dim currentUri As Uri = Nothing
        ' A relative path or a scheme such as mailto returns InvalidUrl before any timing starts,
        ' so ResponseTimeMs keeps its default.
        If Not Uri.TryCreate(url, UriKind.Absolute, currentUri) OrElse
           (currentUri.Scheme <> Uri.UriSchemeHttp AndAlso currentUri.Scheme <> Uri.UriSchemeHttps) Then
            SetError(result, HttpCheckErrorKind.InvalidUrl, "不正なURL", "URLの形式が正しくないため確認できませんでした。")
            Return outcome
        End If

        ' The chain starts with the start URL, so RedirectChain.Count - 1 is the number of hops
        ' taken. Visited entries drop the fragment and compare ordinally.
        Dim visited As New HashSet(Of String)(StringComparer.Ordinal) From {UrlNormalizer.NormalizeWithoutFragment(currentUri)}
        result.RedirectChain.Add(UrlNormalizer.NormalizeWithoutFragment(currentUri))

        Try
            Do
                ' One slot is held per hop and taken before the Try, so the Finally releases only
                ' a slot that was acquired. Continue Do and Exit Do both pass through that
                ' Finally.
                Await semaphore.WaitAsync(cancellationToken).ConfigureAwait(False)
                Try
                    ' The limiter is keyed by host, so a redirect to another host waits for that
                    ' host's turn.
                    Await rateLimiter.WaitTurnAsync(currentUri.Host, options.RequestIntervalMs, cancellationToken).ConfigureAwait(False)
                    ' The stopwatch resumes on each hop and stops in the Finally. ResponseTimeMs
                    ' therefore sums the send and body-read time across hops, excluding semaphore
                    ' and rate-limiter waits.
                    elapsed.Start()
                    Using timeoutCts = CancellationTokenSource.CreateLinkedTokenSource(cancellationToken)
                        ' The timeout applies per hop, not to the whole chain. With TimeoutSeconds
                        ' 10 and three hops, one check can take about 30 seconds.
                        timeoutCts.CancelAfter(TimeSpan.FromSeconds(options.TimeoutSeconds))
                        Using request As New HttpRequestMessage(method, currentUri)
                            ' ResponseHeadersRead returns as soon as the headers arrive, so the
                            ' body is downloaded only by the explicit copy below.
                            Using response = Await _client.SendAsync(request, HttpCompletionOption.ResponseHeadersRead, timeoutCts.Token).ConfigureAwait(False)
                                Dim statusCode = CInt(response.StatusCode)
                                ' Only the first hop sets InitialStatusCode: a 301 followed by a
                                ' 200 leaves Initial 301 and Final 200.
                                If Not result.InitialStatusCode.HasValue Then result.InitialStatusCode = statusCode
                                result.FinalStatusCode = statusCode
                                result.FinalUrl = UrlNormalizer.NormalizeWithoutFragment(currentUri)
                                result.ContentType = If(response.Content.Headers.ContentType Is Nothing, String.Empty, response.Content.Headers.ContentType.ToString())

                                Dim location = response.Headers.Location
                                ' A 3xx without a Location header is not followed. It falls
                                ' through, and SetStatusResult records it as OtherHttpError.
                                If statusCode >= 300 AndAlso statusCode < 400 AndAlso location IsNot Nothing Then
                                    Dim nextUri = If(location.IsAbsoluteUri, location, New Uri(currentUri, location))
                                    Dim nextUrl = UrlNormalizer.NormalizeWithoutFragment(nextUri)
                                    result.HasRedirect = True
                                    result.RedirectChain.Add(nextUrl)
                                    ' The URL is added to the chain before this check, so A to B
                                    ' to A fails here with A listed twice.
                                    If Not visited.Add(nextUrl) Then
                                        SetError(result, HttpCheckErrorKind.RedirectLoop, "リダイレクトループ",
                                                 "リダイレクトがループしています（" & nextUrl & " へ再び転送されました）。")
                                        Exit Do
                                    End If
                                    ' With MaxRedirects 5, the sixth redirect makes the chain 7
                                    ' entries long, and 6 > 5. The last URL is never requested,
                                    ' and FinalStatusCode stays the 3xx.
                                    If result.RedirectChain.Count - 1 > options.MaxRedirects Then
                                        SetError(result, HttpCheckErrorKind.TooManyRedirects, "リダイレクト過多",
                                                 "リダイレクトが多すぎます（上限 " & options.MaxRedirects.ToString() & " 回を超えました）。")
                                        Exit Do
                                    End If
                                    ' The next pass keeps the same method, so a HEAD check stays
                                    ' HEAD through every redirect.
                                    currentUri = nextUri
                                    Continue Do
                                End If

                                ' MediaType excludes parameters, so "text/html; charset=utf-8"
                                ' still counts as HTML.
                                Dim mediaType = If(response.Content.Headers.ContentType Is Nothing, String.Empty, response.Content.Headers.ContentType.MediaType)
                                outcome.IsHtml = String.Equals(mediaType, "text/html", StringComparison.OrdinalIgnoreCase) OrElse
                                                 String.Equals(mediaType, "application/xhtml+xml", StringComparison.OrdinalIgnoreCase)
                                ' Error pages, non-HTML resources and HEAD responses are never
                                ' read.
                                If response.IsSuccessStatusCode AndAlso outcome.IsHtml AndAlso readHtmlBody Then
                                    Using bodyStream = Await response.Content.ReadAsStreamAsync().ConfigureAwait(False)
                                        Using buffer As New MemoryStream()
                                            ' The copy uses the per-hop token, so a slow body
                                            ' download also counts against TimeoutSeconds.
                                            Await bodyStream.CopyToAsync(buffer, 81920, timeoutCts.Token).ConfigureAwait(False)
                                            outcome.Body = buffer.ToArray()
                                        End Using
                                    End Using
                                End If
                                SetStatusResult(result, statusCode, response.ReasonPhrase)
                                Exit Do
                            End Using
                        End Using
                    End Using
                Finally
                    elapsed.Stop()
                    semaphore.Release()
                End Try
            Loop
        Catch ex As Exception
            ' Cancellation by the caller is thrown on; everything else is a result.
            cancellationToken.ThrowIfCancellationRequested()
            ClassifyException(result, ex, currentUri, options)
        End Try

        ' This is set on every path past the URL check, errors included.
        result.ResponseTimeMs = elapsed.ElapsedMilliseconds
        Return outcome
    End Function

    Private Shared Sub SetStatusResult(result As CachedUrlCheckResult, statusCode As Integer, reasonPhrase As String)
        ' For example, 404 with "Not Found" gives "404 Not Found". Trim drops the trailing space
        ' when the reason phrase is empty or Nothing.
        Dim codeText = (statusCode.ToString() & " " & If(reasonPhrase, String.Empty)).Trim()
        If statusCode >= 200 AndAlso statusCode < 300 Then
            result.IsFinalSuccess = True
            result.ErrorKind = HttpCheckErrorKind.None
            If result.HasRedirect Then
                ' HasRedirect is set only after a response arrived, so InitialStatusCode has a
                ' value here and the label shows the first hop's code.
                result.ShortStatusLabel = "リダイレクト (" & result.InitialStatusCode.Value.ToString() & ")"
                result.DetailMessage = "HTTP " & result.InitialStatusCode.Value.ToString() & " で " & result.FinalUrl &
                                       " へ転送され（" & (result.RedirectChain.Count - 1).ToString() & " 回）、HTTP " & codeText & " で応答しました。"
            Else
                result.ShortStatusLabel = "正常"
                result.DetailMessage = "HTTP " & codeText & " で正常に応答しました。"
            End If
        ElseIf statusCode = 404 OrElse statusCode = 410 Then
            SetError(result, HttpCheckErrorKind.NotFound, codeText,
                     "リンク先が見つかりません（HTTP " & codeText & "）。URLの誤りか、ページが削除・移動された可能性があります。")
        Else
            SetError(result, HttpCheckErrorKind.OtherHttpError, codeText,
                     "サーバーがエラーを返しました（HTTP " & codeText & "）。")
        End If
    End Sub

    ''' <summary>
    ''' Status codes, FinalUrl and the redirect chain are left untouched, so an error result still
    ''' shows how far the request got.
    ''' </summary>
    Private Shared Sub SetError(result As CachedUrlCheckResult, kind As HttpCheckErrorKind, label As String, message As String)
        result.IsFinalSuccess = False
        result.ErrorKind = kind
        result.ShortStatusLabel = label
        result.DetailMessage = message
    End Sub

    ''' <summary>通信例外をエラー種別に分類する（呼び出し元のキャンセルはここに来ない）</summary>
    Private Shared Sub ClassifyException(result As CachedUrlCheckResult, ex As Exception, targetUri As Uri, options As CrawlOptions)
        ' Caller cancellation is rethrown before this call, so an OperationCanceledException here
        ' comes from the per-hop CancelAfter. TaskCanceledException derives from it and is handled
        ' the same way.
        If TypeOf ex Is OperationCanceledException Then
            SetError(result, HttpCheckErrorKind.Timeout, "タイムアウト",
                     options.TimeoutSeconds.ToString() & " 秒以内に応答がありませんでした（タイムアウト）。")
            Return
        End If
        ' This check runs before the inner-exception walk, so whenever it matches, Offline takes
        ' precedence over the DNS, SSL and timeout kinds below.
        If UserErrorHelper.IsOfflineNetworkError(ex, targetUri) Then
            SetError(result, HttpCheckErrorKind.Offline, "オフライン (未接続)",
                     "ネットワークに接続されていないため確認できませんでした（オフライン）。")
            Return
        End If

        Dim detail = ex.Message
        Dim current As Exception = ex
        ' The walk goes from the outer exception inward, and the first level matching any rule
        ' decides the kind. detail ends as that level's message, or the innermost message when
        ' nothing matched.
        While current IsNot Nothing
            detail = current.Message
            Dim webEx = TryCast(current, WebException)
            If webEx IsNot Nothing Then
                Select Case webEx.Status
                    Case WebExceptionStatus.NameResolutionFailure
                        SetError(result, HttpCheckErrorKind.DnsFailure, "DNS解決失敗", "ドメイン名を解決できませんでした：" & detail)
                        Return
                    Case WebExceptionStatus.TrustFailure, WebExceptionStatus.SecureChannelFailure
                        SetError(result, HttpCheckErrorKind.SslCertificateError, "SSL証明書エラー", "SSL/TLS 証明書の検証に失敗しました：" & detail)
                        Return
                    Case WebExceptionStatus.Timeout
                        SetError(result, HttpCheckErrorKind.Timeout, "タイムアウト",
                                 options.TimeoutSeconds.ToString() & " 秒以内に応答がありませんでした（タイムアウト）。")
                        Return
                End Select
            End If
            ' HostNotFound, NoData and TryAgain are socket-level name-resolution failures, so all
            ' three share the DNS kind.
            Dim socketEx = TryCast(current, SocketException)
            If socketEx IsNot Nothing AndAlso (socketEx.SocketErrorCode = SocketError.HostNotFound OrElse
                                               socketEx.SocketErrorCode = SocketError.NoData OrElse
                                               socketEx.SocketErrorCode = SocketError.TryAgain) Then
                SetError(result, HttpCheckErrorKind.DnsFailure, "DNS解決失敗", "ドメイン名を解決できませんでした：" & detail)
                Return
            End If
            If TypeOf current Is AuthenticationException Then
                SetError(result, HttpCheckErrorKind.SslCertificateError, "SSL証明書エラー", "SSL/TLS 証明書の検証に失敗しました：" & detail)
                Return
            End If
            current = current.InnerException
        End While

        ' This fallback tests only the outermost exception's type. An unmatched
        ' HttpRequestException, WebException or IOException becomes ConnectionFailure, and
        ' anything else becomes UnknownError.
        If TypeOf ex Is HttpRequestException OrElse TypeOf ex Is WebException OrElse TypeOf ex Is IOException Then
            SetError(result, HttpCheckErrorKind.ConnectionFailure, "接続失敗", "サーバーに接続できませんでした：" & detail)
        Else
            SetError(result, HttpCheckErrorKind.UnknownError, "不明なエラー", "確認中に予期しないエラーが発生しました：" & detail)
        End If
    End Sub

End Class

End Namespace
