' Crawls a site from a start URL with a pool of worker tasks, checks each link, image, stylesheet
' and script it finds, and reports every check as a result item through a callback, while a
' timer-driven pump reports progress snapshots. RunAsync seeds a page queue, and workers hand each
' dequeued page to ProcessHtmlPageAsync. That method parses the HTML, queues same-site pages and
' starts one background check per reference through a shared URL cache, so each URL is requested
' once per run. Same-page anchors are verified at once, while links to anchors on other pages are
' collected and verified only after all pages and resource checks finish. Every result passes
' through EmitRecord, which numbers it and updates the counters that the snapshots read;
' RecheckSingleItemAsync re-runs one earlier result on its own without touching any of this run
' state.
Option Strict On
Option Compare Binary
Option Explicit On

Imports System.Collections.Concurrent
Imports System.Diagnostics
Imports System.Threading
Imports SiteLinkChecker.Models

Namespace Services

    ''' <summary>
    ''' Holds all per-run state in instance fields that RunAsync clears through ResetState before
    ''' each crawl, so one instance runs one crawl at a time. The counters are updated with
    ''' Interlocked from many tasks at once.
    ''' </summary>
    Public NotInheritable Class LinkCheckerService

        ' スクリプト経由ルート（#! / #/ など、クロールアンカー特例の例外）
        Private Const ScriptRouteReason As String = "JavaScript用のリンク（#! / #/〜）のため、アンカーの確認対象外です。"

        ''' <summary>
        ''' Receives every result item from EmitRecord; it is called from whichever worker or check
        ''' task produced the item, so several calls can overlap.
        ''' </summary>
        Private ReadOnly _onResultItem As Action(Of CheckResultItem)
        ''' <summary>
        ''' Receives a progress snapshot about every 150 ms from the progress pump, and once more
        ''' with the final snapshot when RunAsync ends.
        ''' </summary>
        Private ReadOnly _onProgress As Action(Of CrawlProgressInfo)
        ''' <summary>
        ''' Maps a normalized URL to a lazily started check task. Queued pages store a task backed
        ''' by their TaskCompletionSource, so a link check of the same URL waits for the page fetch
        ''' instead of sending a second request; cancelled entries are removed so later lookups
        ''' start over.
        ''' </summary>
        Private ReadOnly _urlCheckCache As New System.Collections.Concurrent.ConcurrentDictionary(Of String, Lazy(Of Task(Of CachedUrlCheckResult)))(StringComparer.Ordinal)
        ''' <summary>
        ''' Set of normalized page URLs already queued or reached by redirect; only the keys matter,
        ''' and every value added is 1. Entries stay even when the page cap rejects a URL, so that
        ''' URL is not offered again.
        ''' </summary>
        Private ReadOnly _visitedPages As New System.Collections.Concurrent.ConcurrentDictionary(Of String, Byte)(StringComparer.Ordinal)
        ' 同一巡回中に読み込んだHTMLページのアンカー ID（id属性 / a[name]属性）集合キャッシュ（インメモリのみ・永続保存なし）
        Private ReadOnly _pageAnchorsCache As New System.Collections.Concurrent.ConcurrentDictionary(Of String, HashSet(Of String))(StringComparer.Ordinal)
        ' ページ間アンカー検証（#id）で対象ページHTMLを1URL1回だけ取得するためのキャッシュ（in-flight共有）
        Private ReadOnly _anchorFetchCache As New System.Collections.Concurrent.ConcurrentDictionary(Of String, Lazy(Of Task(Of HashSet(Of String))))(StringComparer.Ordinal)
        ' 巡回中に収集した「ページ内リンクのページ間アンカー（#id）」検証待ちエントリ（巡回完了後に検証）
        Private ReadOnly _pendingCrossPageAnchors As New System.Collections.Concurrent.ConcurrentBag(Of PendingCrossPageAnchor)
        ''' <summary>
        ''' Last sequence number handed out; EmitRecord increments it atomically, so the first item
        ''' gets 1 and each later item gets the next number.
        ''' </summary>
        Private _sequenceNo As Integer
        ''' <summary>
        ''' Counts pages whose response was non-empty HTML, unlike _processedQueueCount, which
        ''' counts every dequeued page whose fetch returned.
        ''' </summary>
        Private _crawledPageCount As Integer
        ''' <summary>
        ''' Pages taken from the queue whose fetch returned; it is divided by _discoveredPageCount
        ''' to get the progress percentage.
        ''' </summary>
        Private _processedQueueCount As Integer
        ''' <summary>
        ''' Pages accepted into the crawl, start page included; TryEnqueueInternalPage keeps it at
        ''' or below MaxPages.
        ''' </summary>
        Private _discoveredPageCount As Integer
        Private _totalCheckedItems As Integer
        Private _totalErrorCount As Integer
        Private _brokenLinkCount As Integer
        Private _brokenImageCount As Integer
        Private _redirectCount As Integer
        Private _mixedContentCount As Integer
        ''' <summary>
        ''' Counts check requests answered by an existing cache entry rather than by a new HTTP
        ''' request.
        ''' </summary>
        Private _cacheHitCount As Integer
        ''' <summary>
        ''' Written and read with Volatile because workers set it while the progress pump reads it.
        ''' </summary>
        Private _currentUrl As String = String.Empty
        Private _statusMessage As String = "待機中"
        ''' <summary>
        ''' Guidance text set when the start page fails or redirects to another site; it stays empty
        ''' on a normal start and is copied into every snapshot.
        ''' </summary>
        Private _startPageFailureMessage As String = String.Empty
        ''' <summary>
        ''' A 0/1 flag set to 1 by Interlocked.Exchange on the first offline result; it stays 1
        ''' until the next ResetState, so a single offline check marks the whole run.
        ''' </summary>
        Private _detectedOffline As Integer = 0
        ''' <summary>
        ''' Measures the run's elapsed time; it is restarted in RunAsync and stopped after all
        ''' waiting is over.
        ''' </summary>
        Private _stopwatch As New Stopwatch()
        ''' <summary>
        ''' Host scope the crawl stays within; it starts as the start URI and is replaced once if
        ''' the start page redirects to its www or non-www variant.
        ''' </summary>
        Private _crawlScopeUri As Uri

        ''' <summary>
        ''' Either callback may be Nothing; every call site uses ?.Invoke, so results or progress
        ''' are then simply not reported.
        ''' </summary>
        Public Sub New(onResultItem As Action(Of CheckResultItem),
                       onProgress As Action(Of CrawlProgressInfo))
            _onResultItem = onResultItem
            _onProgress = onProgress
        End Sub

        ''' <summary>
        ''' Adds a newly found internal page to the crawl queue at most once, and only while the
        ''' page cap allows. The first read is a cheap filter; the cap is enforced after the atomic
        ''' increment, which undoes itself when it overshoots. Example with maxPages 3 and a count
        ''' of 2: two threads pass the first check, their increments return 3 and 4, and the second
        ''' decrements back to 3 and returns, leaving its URL in _visitedPages so it is never queued
        ''' later.
        ''' </summary>
        Private Sub TryEnqueueInternalPage(normalizedUrl As String,
                                           sourcePageUrl As String,
                                           linkText As String,
                                           maxPages As Integer,
                                           pageQueue As ConcurrentQueue(Of PageQueueEntry),
                                           queueSignal As SemaphoreSlim)

            If Volatile.Read(_discoveredPageCount) >= maxPages Then
                Return
            End If

            ' TryAdd checks and claims the URL in one step, so two pages linking the same URL
            ' cannot both queue it.
            If Not _visitedPages.TryAdd(normalizedUrl, 1) Then
                Return
            End If

            Dim discoveredCount = Interlocked.Increment(_discoveredPageCount)
            If discoveredCount > maxPages Then
                Interlocked.Decrement(_discoveredPageCount)
                Return
            End If

            ' 取得完了待ちのTaskCompletionSourceをキャッシュに登録し、
            ' ページ取得結果を同じURLへのリンク検査と共有する
            Dim pageCompletionSource As New TaskCompletionSource(Of CachedUrlCheckResult)(TaskCreationOptions.RunContinuationsAsynchronously)
            ' TryAdd leaves any entry already present, such as a check of this URL that started
            ' earlier; the page is still queued and completes its own TCS, but cached lookups keep
            ' using the earlier entry.
            _urlCheckCache.TryAdd(normalizedUrl, New Lazy(Of Task(Of CachedUrlCheckResult))(Function() pageCompletionSource.Task))

            pageQueue.Enqueue(New PageQueueEntry() With {
                .NormalizedUrl = normalizedUrl,
                .SourcePageUrl = sourcePageUrl,
                .LinkText = linkText,
                .CompletionSource = pageCompletionSource
            })
            ' Wakes one worker waiting on the semaphore; workers also poll every 200 ms, so the
            ' semaphore count need not match the queue length.
            queueSignal.Release()
        End Sub

        Private Shared Function ShouldCheckReference(category As ResourceCategory,
                                                     options As CrawlOptions,
                                                     isMixedContentCandidate As Boolean) As Boolean

            If isMixedContentCandidate Then
                Return True
            End If

            Select Case category
                Case ResourceCategory.InternalLink,
                         ResourceCategory.Anchor
                    Return options.CheckInternalLinksAndAnchors

                Case ResourceCategory.Image
                    Return options.CheckImages

                Case ResourceCategory.Stylesheet,
                         ResourceCategory.Script
                    Return options.CheckCssAndJs

                Case ResourceCategory.ExternalLink
                    Return options.CheckExternalLinks

                Case Else
                    Return False
            End Select
        End Function

        ''' <summary>
        ''' Reports a link to an anchor on the page it appears in, using the anchor set already
        ''' parsed from that page, so no request is made; that is why ResponseTimeMs is 0 and
        ''' UsedCache is True in all three outcomes. An empty fragment or 'top' in any letter case
        ''' counts as the page top, script routes pass without lookup, and anything else must be
        ''' found in pageAnchorIds or is emitted as a broken-link error.
        ''' </summary>
        Private Sub VerifySamePageAnchor(sourcePageUrl As String,
                                         fragment As String,
                                         linkText As String,
                                         pageAnchorIds As HashSet(Of String))
            Dim displayUrl = UrlNormalizer.BuildDisplayUrl(sourcePageUrl, fragment, True)

            ' アンカーなし（top / 空）は判定不要で正常
            If String.IsNullOrEmpty(fragment) OrElse
               String.Equals(fragment, "top", StringComparison.OrdinalIgnoreCase) Then

                EmitRecord(New CheckResultItem() With {
                    .Severity = CheckSeverity.Ok,
                    .StatusLabel = "正常",
                    .HttpStatusCode = Nothing,
                    .HttpStatusDisplay = "---",
                    .Category = ResourceCategory.Anchor,
                    .CategoryLabel = CheckResultItem.GetCategoryLabel(ResourceCategory.Anchor),
                    .TargetUrl = displayUrl,
                    .FinalUrl = displayUrl,
                    .SourcePageUrl = sourcePageUrl,
                    .LinkText = linkText,
                    .DetailReason = "ページ先頭アンカーとして正常です。",
                    .ResponseTimeMs = 0,
                    .UsedCache = True
                })
                Return
            End If

            ' スクリプト経由ルート（#! / #/〜）は、クロールアンカー特例としてキャッシュ参照なしで正常扱い
            Dim isScriptRoute = IsScriptRouteFragment(fragment)

            ' The script-route test comes first, so a route fragment passes even when
            ' pageAnchorIds is Nothing.
            If isScriptRoute OrElse AnchorExists(pageAnchorIds, fragment) Then
                EmitRecord(New CheckResultItem() With {
                    .Severity = CheckSeverity.Ok,
                    .StatusLabel = "正常",
                    .HttpStatusCode = Nothing,
                    .HttpStatusDisplay = "---",
                    .Category = ResourceCategory.Anchor,
                    .CategoryLabel = CheckResultItem.GetCategoryLabel(ResourceCategory.Anchor),
                    .TargetUrl = displayUrl,
                    .FinalUrl = displayUrl,
                    .SourcePageUrl = sourcePageUrl,
                    .LinkText = linkText,
                    .DetailReason = If(isScriptRoute, ScriptRouteReason, "ページ内にアンカー '#" & fragment & "' が存在します。"),
                    .ResponseTimeMs = 0,
                    .UsedCache = True
                })
                Return
            End If

            ' Reaching here means the fragment is non-empty, not a route and not in the set, which
            ' includes the case where pageAnchorIds is Nothing; the record adds to the broken-link
            ' total.
            EmitRecord(New CheckResultItem() With {
                .Severity = CheckSeverity.Error,
                .StatusLabel = "アンカー不在",
                .HttpStatusCode = Nothing,
                .HttpStatusDisplay = "ANCHOR",
                .Category = ResourceCategory.Anchor,
                .CategoryLabel = CheckResultItem.GetCategoryLabel(ResourceCategory.Anchor),
                .TargetUrl = displayUrl,
                .FinalUrl = displayUrl,
                .SourcePageUrl = sourcePageUrl,
                .LinkText = linkText,
                .DetailReason = "同一ページ内にアンカー '#" & fragment & "'（id属性またはa[name]属性）が見つかりません。",
                .ResponseTimeMs = 0,
                .UsedCache = True,
                .IsBrokenLink = True
            })
        End Sub

        ''' <summary>
        ''' Fragments are compared without the leading '#' (the recheck path trims it and messages
        ''' add it back), so '#!/home' is tested as '!/home' and '#/list' as '/list'; both match,
        ''' while 'list' or an empty fragment does not.
        ''' </summary>
        Private Shared Function IsScriptRouteFragment(fragment As String) As Boolean
            If String.IsNullOrEmpty(fragment) Then
                Return False
            End If
            Return fragment.StartsWith("!", StringComparison.Ordinal) OrElse
                   fragment.StartsWith("/", StringComparison.Ordinal)
        End Function

        ''' <summary>
        ''' Looks the fragment up as written, then once more percent-decoded, so a link written as
        ''' 'section%201' still matches an element whose id is 'section 1'. A Nothing set or an
        ''' empty fragment gives False; whether letter case matters depends on the comparer the set
        ''' was built with.
        ''' </summary>
        Private Shared Function AnchorExists(anchorIds As HashSet(Of String),
                                             fragment As String) As Boolean
            If anchorIds Is Nothing OrElse String.IsNullOrEmpty(fragment) Then
                Return False
            End If
            If anchorIds.Contains(fragment) Then
                Return True
            End If
            ' 日本語などのフラグメントは %E3%83... の形でエンコードされていることがあるため、デコード後も照合する
            Try
                ' A failure while unescaping is swallowed and treated as no match, so a malformed
                ' escape cannot stop the check.
                Dim decoded = Uri.UnescapeDataString(fragment)
                If anchorIds.Contains(decoded) Then
                    Return True
                End If
            Catch
            End Try
            Return False
        End Function

        ''' <summary>
        ''' Turns a finished HTTP check into a result item and emits it; besides building the item,
        ''' it only raises the sticky offline flag that the progress snapshots expose.
        ''' </summary>
        Private Sub EmitResultFromHttpCheck(checkResult As CachedUrlCheckResult,
                                            category As ResourceCategory,
                                            targetDisplayUrl As String,
                                            sourcePageUrl As String,
                                            linkText As String,
                                            usedCache As Boolean,
                                            isMixedContent As Boolean)

            ' オフライン判定はここで検出し、進捗情報に反映する
            If checkResult.ErrorKind = HttpCheckErrorKind.Offline Then
                Interlocked.Exchange(_detectedOffline, 1)
            End If

            Dim item = BuildResultItemFromHttpCheck(checkResult, category, targetDisplayUrl,
                                                    sourcePageUrl, linkText, usedCache, isMixedContent)
            EmitRecord(item)
        End Sub

        Private Shared Function BuildResultItemFromHttpCheck(checkResult As CachedUrlCheckResult,
                                                             category As ResourceCategory,
                                                             targetDisplayUrl As String,
                                                             sourcePageUrl As String,
                                                             linkText As String,
                                                             usedCache As Boolean,
                                                             isMixedContent As Boolean) As CheckResultItem
            Dim item As New CheckResultItem() With {
                .Category = category,
                .CategoryLabel = CheckResultItem.GetCategoryLabel(category),
                .TargetUrl = targetDisplayUrl,
                .FinalUrl = If(String.IsNullOrEmpty(checkResult.FinalUrl), targetDisplayUrl, checkResult.FinalUrl),
                .SourcePageUrl = sourcePageUrl,
                .LinkText = linkText,
                .ResponseTimeMs = If(usedCache, 0L, checkResult.ResponseTimeMs),
                .UsedCache = usedCache,
                .IsMixedContent = isMixedContent
            }

            ' When a redirect ended in success, the first status is shown so the row reads, say,
            ' 301 rather than the final 200; failed checks show the final status, and no status at
            ' all displays as 'ERR'.
            item.HttpStatusCode = If(checkResult.IsFinalSuccess AndAlso checkResult.HasRedirect,
                                     checkResult.InitialStatusCode,
                                     checkResult.FinalStatusCode)
            item.HttpStatusDisplay = If(item.HttpStatusCode.HasValue, item.HttpStatusCode.Value.ToString(), "ERR")

            Dim hasError = Not checkResult.IsFinalSuccess
            Dim isImage = (category = ResourceCategory.Image)

            ' Images mark IsImageBroken and every other category marks IsBrokenLink, so each
            ' failure feeds exactly one of the two broken counters in EmitRecord.
            If hasError Then
                item.Severity = CheckSeverity.Error
                If isImage Then
                    item.IsImageBroken = True
                    item.StatusLabel = If(isMixedContent, "画像切れ + Mixed Content", BuildImageErrorStatusLabel(checkResult))
                Else
                    item.IsBrokenLink = True
                    item.StatusLabel = If(isMixedContent, "リンク切れ + Mixed Content", BuildLinkErrorStatusLabel(checkResult))
                End If
                Dim reason = checkResult.DetailMessage
                ' The mixed-content text is put in front of the fetch failure message so both
                ' problems stay visible in one reason.
                If isMixedContent Then
                    reason = "【混在コンテンツ】HTTPSページ内で非暗号化 http:// リソースを参照しています。さらにリソース取得に失敗：" & reason
                End If
                item.DetailReason = reason
            ElseIf isMixedContent Then
                item.Severity = CheckSeverity.Error
                item.StatusLabel = "Mixed Content"
                item.IsRedirect = checkResult.HasRedirect
                item.DetailReason = "HTTPSページ内で非暗号化の http:// リソース（" & item.CategoryLabel & "）を参照しています。" &
                                    "ブラウザでブロック・警告される原因になります。（応答：" & checkResult.DetailMessage & "）"
            ElseIf checkResult.HasRedirect Then
                item.Severity = CheckSeverity.Redirect
                item.IsRedirect = True
                item.StatusLabel = checkResult.ShortStatusLabel
                item.DetailReason = checkResult.DetailMessage
            Else
                item.Severity = CheckSeverity.Ok
                item.StatusLabel = "正常"
                item.DetailReason = checkResult.DetailMessage
            End If

            Return item
        End Function

        ''' <summary>
        ''' The ranged case depends on the declaration order of HttpCheckErrorKind: every kind from
        ''' NotFound through OtherHttpError, plus Offline, is labelled with its short status label.
        ''' Other kinds fall back to the numeric final status, so a final 403 gives a label ending
        ''' in '(403)', or to the bare label when there is no status.
        ''' </summary>
        Private Shared Function BuildImageErrorStatusLabel(checkResult As CachedUrlCheckResult) As String
            Select Case checkResult.ErrorKind
                Case HttpCheckErrorKind.NotFound To HttpCheckErrorKind.OtherHttpError,
                     HttpCheckErrorKind.Offline
                    Return "画像切れ (" & checkResult.ShortStatusLabel & ")"

                Case Else
                    If checkResult.FinalStatusCode.HasValue Then
                        Return "画像切れ (" & checkResult.FinalStatusCode.Value.ToString() & ")"
                    End If

                    Return "画像切れ"
            End Select
        End Function

        ''' <summary>
        ''' Same split as the image version, except that the named kinds return their short label
        ''' unchanged instead of wrapping it.
        ''' </summary>
        Private Shared Function BuildLinkErrorStatusLabel(checkResult As CachedUrlCheckResult) As String
            Select Case checkResult.ErrorKind
                Case HttpCheckErrorKind.NotFound To HttpCheckErrorKind.OtherHttpError,
                     HttpCheckErrorKind.Offline
                    Return checkResult.ShortStatusLabel

                Case Else
                    If checkResult.FinalStatusCode.HasValue Then
                        Return "リンク切れ (" & checkResult.FinalStatusCode.Value.ToString() & ")"
                    End If

                    Return "リンク切れ"
            End Select
        End Function

        ''' <summary>
        ''' Picks the guidance shown when the start page itself fails, one text per error kind; only
        ''' the certificate and fallback texts append DetailMessage, and the offline text comes from
        ''' UserErrorHelper without the URL.
        ''' </summary>
        Private Shared Function BuildStartPageFailureGuidance(startUrl As String,
                                                              checkResult As CachedUrlCheckResult) As String
            Select Case checkResult.ErrorKind
                Case HttpCheckErrorKind.Offline
                    Return UserErrorHelper.GetOfflineGuidanceMessage()

                Case HttpCheckErrorKind.DnsFailure
                    Return "起点URLのドメイン名を解決できませんでした。" & Environment.NewLine &
                           "URLの入力ミスがないか、およびインターネット接続が正常かをご確認ください。" & Environment.NewLine &
                           Environment.NewLine &
                           "対象URL：" & startUrl

                Case HttpCheckErrorKind.SslCertificateError
                    Return "起点URLのSSL/TLS証明書エラーにより接続できませんでした。" & Environment.NewLine &
                           "サイトのSSL証明書期限切れ・設定不備、またはパソコンの日時設定をご確認ください。" & Environment.NewLine &
                           Environment.NewLine &
                           "対象URL：" & startUrl & Environment.NewLine &
                           "詳細：" & checkResult.DetailMessage

                Case HttpCheckErrorKind.Timeout
                    Return "起点URLからの応答がタイムアウトしました。" & Environment.NewLine &
                           "対象サーバーが混雑しているか通信が不安定な可能性があります。上部ツールバーの［詳細設定］で「タイムアウト (秒)」を延ばして再試行してください。" & Environment.NewLine &
                           Environment.NewLine &
                           "対象URL：" & startUrl

                Case HttpCheckErrorKind.ConnectionFailure
                    Return "起点URLのサーバーへ接続できませんでした。" & Environment.NewLine &
                           "インターネット接続、ファイアウォール／プロキシ設定、または対象サーバーの稼働状況をご確認ください。" & Environment.NewLine &
                           Environment.NewLine &
                           "対象URL：" & startUrl

                Case Else
                    Return "起点URLの取得に失敗したためサイト巡回を開始できませんでした。" & Environment.NewLine &
                           "URLと詳細原因をご確認のうえ再試行してください。" & Environment.NewLine &
                           Environment.NewLine &
                           "対象URL：" & startUrl & Environment.NewLine &
                           "詳細：" & checkResult.DetailMessage
            End Select
        End Function

        ''' <summary>
        ''' Used when the start page ends on a different site that is not just the www or non-www
        ''' variant of its host; the crawl stops there, and the text names both the requested URL
        ''' and where it ended up.
        ''' </summary>
        Private Shared Function BuildStartRedirectedAwayGuidance(startUrl As String,
                                                                 finalUrl As String) As String
            Return "起点URLが別のサイトへ転送されたため、サイト巡回を行いませんでした。" & Environment.NewLine &
                   "転送先のURLを起点URLに指定して、もう一度チェックしてください。" & Environment.NewLine &
                   Environment.NewLine &
                   "対象URL：" & startUrl & Environment.NewLine &
                   "転送先：" & finalUrl
        End Function

        ''' <summary>
        ''' Single path that every result of a run goes through: it stamps the next sequence number
        ''' and the local time, bumps each matching counter atomically, then hands the item to the
        ''' callback. Because callers run on many tasks, the callback can receive items out of
        ''' sequence-number order.
        ''' </summary>
        Private Sub EmitRecord(item As CheckResultItem)
            item.SequenceNo = Interlocked.Increment(_sequenceNo)
            item.CheckedAt = DateTime.Now

            Interlocked.Increment(_totalCheckedItems)

            If item.IsError Then
                Interlocked.Increment(_totalErrorCount)
            End If

            If item.IsBrokenLink Then
                Interlocked.Increment(_brokenLinkCount)
            End If

            If item.IsImageBroken Then
                Interlocked.Increment(_brokenImageCount)
            End If

            If item.IsRedirect Then
                Interlocked.Increment(_redirectCount)
            End If

            If item.IsMixedContent Then
                Interlocked.Increment(_mixedContentCount)
            End If

            _onResultItem?.Invoke(item)
        End Sub

        ''' <summary>
        ''' Builds a progress snapshot from the counters without locking, so values may come from
        ''' slightly different moments. Discovered pages are clamped to at least 1 to avoid dividing
        ''' by zero, and the percentage stays at 99 or below until a run finishes uncancelled; 7
        ''' processed of 20 discovered gives floor(35.0) = 35, and 20 of 20 still shows 99 until
        ''' completion.
        ''' </summary>
        Private Function BuildProgressSnapshot(pageQueue As ConcurrentQueue(Of PageQueueEntry),
                                               isCompleted As Boolean,
                                               wasCanceled As Boolean) As CrawlProgressInfo
            Dim crawledPageCount As Integer = Volatile.Read(_crawledPageCount)
            Dim processedQueueCount As Integer = Volatile.Read(_processedQueueCount)
            Dim discoveredPageCount = Math.Max(1, Volatile.Read(_discoveredPageCount))

            Dim progressPercent As Integer
            If isCompleted AndAlso
               Not wasCanceled Then
                progressPercent = 100
            Else
                progressPercent = CInt(Math.Min(99, Math.Floor(processedQueueCount * 100.0 / discoveredPageCount)))
            End If

            Return New CrawlProgressInfo() With {
                .CrawledPageCount = crawledPageCount,
                .DiscoveredPageCount = discoveredPageCount,
                .QueuedPageCount = pageQueue.Count,
                .TotalCheckedItems = Volatile.Read(_totalCheckedItems),
                .TotalErrorCount = Volatile.Read(_totalErrorCount),
                .BrokenLinkCount = Volatile.Read(_brokenLinkCount),
                .BrokenImageCount = Volatile.Read(_brokenImageCount),
                .RedirectCount = Volatile.Read(_redirectCount),
                .MixedContentCount = Volatile.Read(_mixedContentCount),
                .CacheHitCount = Volatile.Read(_cacheHitCount),
                .CurrentUrl = Volatile.Read(_currentUrl),
                .StatusMessage = _statusMessage,
                .Elapsed = _stopwatch.Elapsed,
                .ProgressPercent = progressPercent,
                .IsCompleted = isCompleted,
                .WasCanceled = wasCanceled,
                .StartPageFailureMessage = _startPageFailureMessage,
                .DetectedOffline = Volatile.Read(_detectedOffline) = 1
            }
        End Function

        ''' <summary>
        ''' Clears every cache and counter so a new run starts with no results, visits or pending
        ''' anchors from the previous one; RunAsync calls it before any worker or the progress pump
        ''' starts, so the plain writes do not race with them.
        ''' </summary>
        Private Sub ResetState()
            _urlCheckCache.Clear()
            _visitedPages.Clear()
            _pageAnchorsCache.Clear()
            _anchorFetchCache.Clear()
            ' The bag is emptied one item at a time with TryTake until IsEmpty reports nothing
            ' left.
            While Not _pendingCrossPageAnchors.IsEmpty
                Dim discarded As PendingCrossPageAnchor = Nothing
                _pendingCrossPageAnchors.TryTake(discarded)
            End While
            _sequenceNo = 0
            _crawledPageCount = 0
            _processedQueueCount = 0
            _discoveredPageCount = 0
            _totalCheckedItems = 0
            _totalErrorCount = 0
            _brokenLinkCount = 0
            _brokenImageCount = 0
            _redirectCount = 0
            _mixedContentCount = 0
            _cacheHitCount = 0
            _currentUrl = String.Empty
            _statusMessage = String.Empty
            _startPageFailureMessage = String.Empty
            _detectedOffline = 0
        End Sub

        ''' <summary>
        ''' One queued page: the URL to fetch, the page and link text that led to it, and the TCS
        ''' that publishes its fetch result to cached link checks.
        ''' </summary>
        Private NotInheritable Class PageQueueEntry
            Public Property NormalizedUrl As String = String.Empty
            Public Property SourcePageUrl As String = String.Empty
            Public Property LinkText As String = String.Empty
            ' ページ取得完了をキャッシュ利用側へ通知するためのTCS
            Public Property CompletionSource As TaskCompletionSource(Of CachedUrlCheckResult)
        End Class

        ''' <summary>
        ''' A link to a '#fragment' on another page, recorded during the crawl and checked in
        ''' VerifyCrossPageAnchorsAsync once every page has been parsed.
        ''' </summary>
        Private NotInheritable Class PendingCrossPageAnchor
            Public Property SourcePageUrl As String = String.Empty
            Public Property TargetNormalizedUrl As String = String.Empty
            Public Property TargetUri As Uri
            Public Property Fragment As String = String.Empty
            Public Property LinkText As String = String.Empty
        End Class

        ''' <summary>
        ''' Runs one complete crawl and returns the final progress snapshot, after throwing
        ''' ArgumentException with the normalizer's message if the start URL is unusable.
        ''' Cancellation is not thrown to the caller: the run stops, remaining queue entries are
        ''' released, and the snapshot comes back with WasCanceled set. Order matters: page workers
        ''' finish, then the extracted resource checks, then cross-page anchors, because the anchor
        ''' pass reads anchor sets that only finished page parsing provides.
        ''' </summary>
        Public Async Function RunAsync(rawOptions As CrawlOptions, cancellationToken As CancellationToken) As Task(Of CrawlProgressInfo)
            Dim options = rawOptions.Normalize()

            Dim startUri As Uri = Nothing
            Dim errorMessage As String = String.Empty
            If Not UrlNormalizer.TryCreateStartUri(options.StartUrl, startUri, errorMessage) Then
                Throw New ArgumentException(errorMessage)
            End If

            ResetState()
            ' The scope is published before any worker runs; ProcessHtmlPageAsync may later swap
            ' it for the start page's www or non-www variant.
            Volatile.Write(_crawlScopeUri, startUri)
            _stopwatch.Restart()
            _statusMessage = "巡回を準備しています..."

            Dim normalizedStartUrl = UrlNormalizer.NormalizeWithoutFragment(startUri)
            Dim pageQueue As New ConcurrentQueue(Of PageQueueEntry)()
            Dim queueSignal As New SemaphoreSlim(0)
            ' 起点URLの取得完了をキャッシュ経由で共有するためのTCS
            Dim startPageCompletionSource As New TaskCompletionSource(Of CachedUrlCheckResult)(TaskCreationOptions.RunContinuationsAsynchronously)

            ' The start page is registered by hand the same way TryEnqueueInternalPage registers
            ' other pages, bypassing the MaxPages check and leaving the discovered count at 1.
            _visitedPages.TryAdd(normalizedStartUrl, 1)
            _urlCheckCache.TryAdd(normalizedStartUrl, New Lazy(Of Task(Of CachedUrlCheckResult))(Function() startPageCompletionSource.Task))
            Interlocked.Increment(_discoveredPageCount)

            ' This SourcePageUrl text is how ProcessHtmlPageAsync recognises the start page, so
            ' both places must use exactly the same text.
            pageQueue.Enqueue(New PageQueueEntry() With {
                .NormalizedUrl = normalizedStartUrl,
                .SourcePageUrl = "(起点URL)",
                .LinkText = "(巡回開始ページ)",
                .CompletionSource = startPageCompletionSource
            })
            queueSignal.Release()

            ' Collects every resource check task started by page processing so the run can wait
            ' for them after the page workers stop.
            Dim resourceTasks As New ConcurrentBag(Of Task)()
            ' exitSignalSent is a 0/1 flag meaning the exit signal has been sent;
            ' activeHtmlWorkers counts workers currently inside a page.
            Dim activeHtmlWorkers = 0
            ' Workers end when this flag is set, or when they see no active worker and an empty
            ' queue; whichever worker sets it first with CompareExchange releases the semaphore
            ' once per worker so none keeps waiting.
            Dim exitSignalSent = 0

            Using httpClient As New HttpCheckClient()
            Using rateLimiter As New HostRateLimiter()
            ' MaxConcurrency sets the number of page workers and the size of this semaphore, which
            ' is handed to every page fetch and resource check of the run.
            Using globalHttpSemaphore As New SemaphoreSlim(options.MaxConcurrency, options.MaxConcurrency)
                Using linkedCts = CancellationTokenSource.CreateLinkedTokenSource(cancellationToken)
                    ' The pump uses the linked token, which the Finally block cancels, so the pump
                    ' stops when the run ends even if the caller never cancels.
                    Dim progressPumpTask = RunProgressPumpAsync(pageQueue, linkedCts.Token)

                    Try
                        Dim htmlWorkerCount = options.MaxConcurrency
                        Dim htmlWorkers As New List(Of Task)(htmlWorkerCount)

                        ' Workers watch the caller's token directly, not the linked one.
                        For i = 1 To htmlWorkerCount
                            htmlWorkers.Add(Task.Run(
                            Async Function()
                                ' Each pass takes one page if available; otherwise it decides
                                ' whether the crawl is over or waits for a signal.
                                While Not cancellationToken.IsCancellationRequested

                                    Dim currentEntry As PageQueueEntry = Nothing
                                    If pageQueue.TryDequeue(currentEntry) Then
                                        ' The active count is raised only after a successful
                                        ' dequeue, and pages found while processing are queued
                                        ' before it drops back, so a worker that finishes last
                                        ' with an empty queue knows its page added nothing more.
                                        Interlocked.Increment(activeHtmlWorkers)

                                        Try
                                            Await ProcessHtmlPageAsync(currentEntry,
                                                                       options,
                                                                       httpClient,
                                                                       globalHttpSemaphore,
                                                                       rateLimiter,
                                                                       pageQueue,
                                                                       queueSignal,
                                                                       resourceTasks,
                                                                       cancellationToken).ConfigureAwait(False)
                                        Finally
                                            ' 処理途中で抜けた場合に備えて取得完了待ちを解除する
                                            If currentEntry.CompletionSource IsNot Nothing Then
                                                ' TrySetCanceled does nothing if the page already
                                                ' published its result, so this only releases link
                                                ' checks still waiting when processing ended early
                                                ' by exception or cancellation.
                                                currentEntry.CompletionSource.TrySetCanceled()
                                            End If

                                            ' 最後のワーカーが処理を終えてキューも空なら、全ワーカーの待機を解除する
                                            If Interlocked.Decrement(activeHtmlWorkers) = 0 AndAlso
                                               pageQueue.IsEmpty AndAlso
                                               Interlocked.CompareExchange(exitSignalSent, 1, 0) = 0 Then

                                                ' One release per worker wakes every worker blocked
                                                ' in WaitAsync; each then fails to dequeue, sees the
                                                ' flag and leaves the loop.
                                                queueSignal.Release(htmlWorkerCount)
                                            End If
                                        End Try
                                    Else
                                        ' 終了シグナル送出済みなら終了する
                                        If Volatile.Read(exitSignalSent) = 1 Then
                                            Exit While
                                        End If

                                        ' 処理中ワーカーがなくキューも空なら、全ワーカーへ終了を通知して終了する
                                        If Volatile.Read(activeHtmlWorkers) = 0 AndAlso
                                           pageQueue.IsEmpty Then
                                            If Interlocked.CompareExchange(exitSignalSent, 1, 0) = 0 Then

                                                queueSignal.Release(htmlWorkerCount)
                                            End If

                                            Exit While
                                        End If

                                        Try
                                            ' Waiting at most 200 ms makes idle workers re-test
                                            ' the exit conditions even without a release, so a
                                            ' missed or surplus signal only costs a short delay.
                                            Await queueSignal.WaitAsync(200, cancellationToken).ConfigureAwait(False)
                                        Catch ex As OperationCanceledException
                                            Exit While
                                        End Try
                                    End If
                                End While
                            End Function, cancellationToken))
                        Next

                        ' Once every worker has returned, no page is being processed, so no new
                        ' resource tasks can be added and the ToArray snapshot below covers all of
                        ' them.
                        Await Task.WhenAll(htmlWorkers).ConfigureAwait(False)
                        If Not cancellationToken.IsCancellationRequested Then
                            ' ページ処理完了後も抽出リソースの検査タスクが残っていれば、すべて完了するまで待機する
                            _statusMessage = "抽出リソースの死活チェック完了を待機しています..."
                            Dim pendingTasks = resourceTasks.ToArray()
                            If pendingTasks.Length > 0 Then
                                ' An exception other than cancellation from a resource check
                                ' surfaces here and propagates out of RunAsync after the Finally
                                ' block and the Using blocks run.
                                Await Task.WhenAll(pendingTasks).ConfigureAwait(False)
                            End If
                        End If

                        ' ページ間アンカー（#id）の存在検証（巡回完了後・全ページHTML取得済み前提）
                        If Not cancellationToken.IsCancellationRequested AndAlso
                           options.CheckInternalLinksAndAnchors AndAlso
                           Not _pendingCrossPageAnchors.IsEmpty Then

                            _statusMessage = "ページ間アンカー（#id）の存在を検証しています..."
                            ' Runs only after the waits above, so the anchor cache already holds
                            ' every crawled page and most targets need no new request.
                            Await VerifyCrossPageAnchorsAsync(options,
                                                              httpClient,
                                                              globalHttpSemaphore,
                                                              rateLimiter,
                                                              cancellationToken).ConfigureAwait(False)
                        End If
                    Catch ex As OperationCanceledException
                    Finally
                        ' Entries never processed are drained so their TCS tasks are cancelled and
                        ' their cache entries removed; a link check awaiting one of them then sees
                        ' cancellation rather than waiting forever.
                        Dim droppedEntry As PageQueueEntry = Nothing
                        While pageQueue.TryDequeue(droppedEntry)
                            If droppedEntry.CompletionSource IsNot Nothing Then
                                droppedEntry.CompletionSource.TrySetCanceled()
                            End If
                            Dim discardedTask As Lazy(Of Task(Of CachedUrlCheckResult)) = Nothing
                            _urlCheckCache.TryRemove(droppedEntry.NormalizedUrl, discardedTask)
                        End While

                        ' Cancelling the linked source stops the progress pump; the semaphore is
                        ' disposed only after the wait on all page workers.
                        linkedCts.Cancel()
                        queueSignal.Dispose()
                    End Try

                    ' プログレスポンプの終了を待つ（例外は無視する）
                    Try
                        ' Awaited outside the Try so a pump failure cannot replace the run's
                        ' result; any exception from it is discarded.
                        Await progressPumpTask.ConfigureAwait(False)
                    Catch
                    End Try

                    ' 停止時は残りの検査タスクを最大3秒だけ待つ
                    If cancellationToken.IsCancellationRequested Then
                        Dim remainingTasks = resourceTasks.ToArray()
                        If remainingTasks.Length > 0 Then
                            Await Task.WhenAny(Task.WhenAll(remainingTasks), Task.Delay(3000)).ConfigureAwait(False)
                        End If
                    End If

                End Using
            End Using
            End Using
            End Using

            _stopwatch.Stop()
            Dim wasCanceled = cancellationToken.IsCancellationRequested
            _statusMessage = If(wasCanceled, "チェックを停止しました（ここまでの結果を表示中）。", "チェックが完了しました。")

            ' Built after all waiting is over, so its counters include results emitted during the
            ' shutdown wait; it is both sent to the callback and returned.
            Dim finalProgress = BuildProgressSnapshot(pageQueue, True, wasCanceled)
            _onProgress?.Invoke(finalProgress)

            Return finalProgress
        End Function

        ''' <summary>
        ''' Fetches one queued page, publishes the fetch result to anyone awaiting that URL and, for
        ''' HTML inside the crawl scope, parses it and dispatches each reference: same-page anchors
        ''' are verified at once, internal pages are queued, links to anchors on other pages are
        ''' deferred, and each checked reference gets its own background task. Only the start page
        ''' emits a row for the page itself; other pages appear through the link checks of links
        ''' pointing at them.
        ''' </summary>
        Private Async Function ProcessHtmlPageAsync(entry As PageQueueEntry,
                                                    options As CrawlOptions,
                                                    httpClient As HttpCheckClient,
                                                    globalHttpSemaphore As SemaphoreSlim,
                                                    rateLimiter As HostRateLimiter,
                                                    pageQueue As ConcurrentQueue(Of PageQueueEntry),
                                                    queueSignal As SemaphoreSlim,
                                                    resourceTasks As ConcurrentBag(Of Task),
                                                    cancellationToken As CancellationToken) As Task
            ' A page dequeued after cancellation is dropped here; the worker's Finally then
            ' cancels its TCS.
            cancellationToken.ThrowIfCancellationRequested()
            Volatile.Write(_currentUrl, entry.NormalizedUrl)
            _statusMessage = "巡回中: " & entry.NormalizedUrl

            Dim fetchResult As HtmlPageFetchResult
            Try
                fetchResult = Await httpClient.FetchHtmlPageAsync(entry.NormalizedUrl,
                                                                  options,
                                                                  globalHttpSemaphore,
                                                                  rateLimiter,
                                                                  cancellationToken).ConfigureAwait(False)
            Catch ex As OperationCanceledException
                If entry.CompletionSource IsNot Nothing Then
                    entry.CompletionSource.TrySetCanceled()
                End If
                Dim removedEntry As Lazy(Of Task(Of CachedUrlCheckResult)) = Nothing
                _urlCheckCache.TryRemove(entry.NormalizedUrl, removedEntry)
                Throw
            Catch ex As Exception
                If entry.CompletionSource IsNot Nothing Then
                    entry.CompletionSource.TrySetException(ex)
                End If
                Throw
            End Try

            Dim checkResult = fetchResult.CheckResult
            If entry.CompletionSource IsNot Nothing Then
                ' Completing the TCS wakes link checks of this URL that started while the page was
                ' queued; an entry without a TCS gets a finished cache entry instead, unless one
                ' already exists.
                entry.CompletionSource.TrySetResult(checkResult)
            Else
                Dim cachedEntry As New Lazy(Of Task(Of CachedUrlCheckResult))(Function() Task.FromResult(checkResult))
                _urlCheckCache.TryAdd(entry.NormalizedUrl, cachedEntry)
            End If

            ' 転送先URLも巡回済みとして登録する
            If Not String.IsNullOrEmpty(checkResult.FinalUrl) AndAlso
               Not String.Equals(checkResult.FinalUrl, entry.NormalizedUrl, StringComparison.Ordinal) Then
                ' Marking the redirect target visited keeps a later link to that target from
                ' queueing the same page again, provided the link normalizes to the same text.
                _visitedPages.TryAdd(checkResult.FinalUrl, 1)
            End If

            ' Matches the marker RunAsync puts on the start entry.
            Dim isStartPage = String.Equals(entry.SourcePageUrl, "(起点URL)", StringComparison.Ordinal)
            If isStartPage Then
                If Not checkResult.IsFinalSuccess Then
                    _startPageFailureMessage = BuildStartPageFailureGuidance(entry.NormalizedUrl, checkResult)
                End If
                ' The start page has no referring link whose check would report it, so it gets its
                ' own InternalPage row here, without cache and before any parsing.
                EmitResultFromHttpCheck(checkResult, ResourceCategory.InternalPage, entry.NormalizedUrl,
                                        entry.SourcePageUrl, entry.LinkText, False, False)
            End If

            ' Counted for every page whose fetch returned, HTML or not, which is what the progress
            ' percentage measures.
            Interlocked.Increment(_processedQueueCount)

            If fetchResult.IsHtmlContent AndAlso Not String.IsNullOrWhiteSpace(fetchResult.HtmlText) Then
                Interlocked.Increment(_crawledPageCount)

                ' References are resolved against where the page actually ended up, so a
                ' redirected page is parsed under its final URL.
                Dim pageUrl = If(String.IsNullOrEmpty(checkResult.FinalUrl), entry.NormalizedUrl, checkResult.FinalUrl)
                Dim pageUri As Uri = Nothing
                If Uri.TryCreate(pageUrl, UriKind.Absolute, pageUri) Then
                    Dim scopeUri = Volatile.Read(_crawlScopeUri)
                    If Not UrlNormalizer.IsSameDomain(scopeUri, pageUri) Then
                        ' 巡回範囲外のページは解析しない（起点URLの www 有無の違いのみ範囲を切り替える）
                        If Not isStartPage Then
                            Return
                        End If
                        If Not UrlNormalizer.IsWwwVariantHost(scopeUri.IdnHost, pageUri.IdnHost) Then
                            _startPageFailureMessage = BuildStartRedirectedAwayGuidance(entry.NormalizedUrl, pageUrl)
                            Return
                        End If
                        scopeUri = pageUri
                        Volatile.Write(_crawlScopeUri, scopeUri)
                    End If

                    Dim pageData = HtmlResourceExtractor.Extract(fetchResult.HtmlText, pageUri, scopeUri)
                    If Not String.IsNullOrEmpty(pageData.ParseErrorMessage) Then
                        ' On a parse failure both keys are stored with Nothing; the cross-page
                        ' pass then finds the key, gets no anchor set and skips the page instead
                        ' of fetching it again.
                        _pageAnchorsCache(entry.NormalizedUrl) = Nothing
                        _pageAnchorsCache(pageUrl) = Nothing
                        EmitRecord(New CheckResultItem() With {
                            .Severity = CheckSeverity.Error,
                            .StatusLabel = "ページ解析不可",
                            .HttpStatusCode = checkResult.FinalStatusCode,
                            .HttpStatusDisplay = If(checkResult.FinalStatusCode.HasValue, checkResult.FinalStatusCode.Value.ToString(), "---"),
                            .Category = ResourceCategory.InternalPage,
                            .CategoryLabel = CheckResultItem.GetCategoryLabel(ResourceCategory.InternalPage),
                            .TargetUrl = pageUrl,
                            .FinalUrl = pageUrl,
                            .SourcePageUrl = entry.SourcePageUrl,
                            .LinkText = entry.LinkText,
                            .DetailReason = pageData.ParseErrorMessage,
                            .ResponseTimeMs = 0,
                            .UsedCache = False
                        })
                    Else
                        ' Stored under both the queued URL and the final URL so cross-page lookups
                        ' hit whichever form the link used.
                        _pageAnchorsCache(entry.NormalizedUrl) = pageData.AnchorIds
                        _pageAnchorsCache(pageUrl) = pageData.AnchorIds

                        Dim isHttpsPage = String.Equals(pageUri.Scheme, Uri.UriSchemeHttps, StringComparison.OrdinalIgnoreCase)

                        For Each reference In pageData.References
                            cancellationToken.ThrowIfCancellationRequested()

                            ' Fragment-only references bypass the exclusion patterns; every other
                            ' reference whose fragment-free URL matches a pattern is skipped
                            ' entirely, neither checked nor queued.
                            If reference.IsFragmentOnly OrElse
                               Not UrlNormalizer.IsExcluded(reference.NormalizedUrlWithoutFragment, options.ExcludePatterns) Then

                                ' A reference with OccurrenceCount above 1 is still handled once
                                ' here; its link text is extended with the count.
                                Dim displayLinkText = If(reference.OccurrenceCount > 1,
                                                         reference.LinkText & "（同ページ内 " & reference.OccurrenceCount.ToString() & "箇所）",
                                                         reference.LinkText)

                                If reference.Category = ResourceCategory.Anchor Then
                                    If options.CheckInternalLinksAndAnchors Then
                                        VerifySamePageAnchor(pageUrl, reference.Fragment, displayLinkText, pageData.AnchorIds)
                                    End If
                                Else
                                    ' Queueing does not depend on the check options: pages are
                                    ' crawled even when internal link checks are off, but URLs
                                    ' that look like non-HTML files are not queued.
                                    If reference.Category = ResourceCategory.InternalLink AndAlso
                                       Not UrlNormalizer.IsLikelyNonHtmlResource(reference.ResolvedUri) Then
                                        TryEnqueueInternalPage(reference.NormalizedUrlWithoutFragment, pageUrl, displayLinkText,
                                                               options.MaxPages, pageQueue, queueSignal)
                                    End If

                                    Dim isMixedContentCandidate = options.CheckMixedContent AndAlso
                                                                  isHttpsPage AndAlso
                                                                  reference.IsEmbeddedSubResource AndAlso
                                                                  String.Equals(reference.ResolvedUri.Scheme, Uri.UriSchemeHttp, StringComparison.OrdinalIgnoreCase)

                                    If ShouldCheckReference(reference.Category, options, isMixedContentCandidate) Then
                                        ' Deferred anchor checks are recorded here, before the
                                        ' HTTP check starts, so they exist even if that check is
                                        ' later cancelled; the 'top' and script-route cases are
                                        ' filtered out only when the pending list is verified.
                                        If reference.Category = ResourceCategory.InternalLink AndAlso
                                           options.CheckInternalLinksAndAnchors AndAlso
                                           Not String.IsNullOrEmpty(reference.Fragment) Then
                                            _pendingCrossPageAnchors.Add(New PendingCrossPageAnchor() With {
                                                .SourcePageUrl = pageUrl,
                                                .TargetNormalizedUrl = reference.NormalizedUrlWithoutFragment,
                                                .TargetUri = reference.ResolvedUri,
                                                .Fragment = reference.Fragment,
                                                .LinkText = displayLinkText
                                            })
                                        End If

                                        ' The background task closes over these copies of the loop
                                        ' values.
                                        Dim capturedReference = reference
                                        Dim capturedPageUrl = pageUrl
                                        Dim capturedLinkText = displayLinkText
                                        Dim capturedMixedContent = isMixedContentCandidate
                                        ' Passing the token to Task.Run means a task not yet
                                        ' started when cancellation arrives is cancelled without
                                        ' running.
                                        Dim resourceTask = Task.Run(
                                            Async Function() As Task
                                                Try
                                                    Dim cachedCheck = Await GetOrCheckUrlCachedAsync(capturedReference.NormalizedUrlWithoutFragment,
                                                                                                     options,
                                                                                                     httpClient,
                                                                                                     globalHttpSemaphore,
                                                                                                     rateLimiter,
                                                                                                     cancellationToken).ConfigureAwait(False)
                                                    Dim targetDisplayUrl = UrlNormalizer.BuildDisplayUrl(capturedReference.NormalizedUrlWithoutFragment, capturedReference.Fragment, False)
                                                    EmitResultFromHttpCheck(cachedCheck.Item1, capturedReference.Category, targetDisplayUrl,
                                                                            capturedPageUrl, capturedLinkText, cachedCheck.Item2, capturedMixedContent)
                                                Catch ex As OperationCanceledException
                                                End Try
                                            End Function,
                                            cancellationToken)
                                        ' Added right after starting, so RunAsync's wait covers
                                        ' it; cancellation inside a check is swallowed, while any
                                        ' other exception leaves the task faulted.
                                        resourceTasks.Add(resourceTask)
                                    End If
                                End If
                            End If
                        Next
                    End If
                End If
            End If
        End Function

        ''' <summary>
        ''' Returns the check result for a URL plus whether it came from an existing cache entry, so
        ''' at most one request per URL is started while the entry stays cached. The new Lazy is
        ''' only a candidate: GetOrAdd keeps whichever Lazy was stored first, and because the
        ''' request starts only when Value is read, a losing candidate never sends anything. An
        ''' entry placed for a queued page makes the caller wait for that page fetch, which counts
        ''' as a cache hit.
        ''' </summary>
        Private Async Function GetOrCheckUrlCachedAsync(normalizedUrl As String,
                                                        options As CrawlOptions,
                                                        httpClient As HttpCheckClient,
                                                        globalHttpSemaphore As SemaphoreSlim,
                                                        rateLimiter As HostRateLimiter,
                                                        cancellationToken As CancellationToken) As Task(Of Tuple(Of CachedUrlCheckResult, Boolean))
            Dim newLazy As New Lazy(Of Task(Of CachedUrlCheckResult))(
                Function() httpClient.CheckResourceAsync(
                     normalizedUrl,
                     options,
                     globalHttpSemaphore,
                     rateLimiter,
                     cancellationToken),
                LazyThreadSafetyMode.ExecutionAndPublication)
            Dim lazyTask = _urlCheckCache.GetOrAdd(normalizedUrl, newLazy)
            ' Reference comparison tells which Lazy won: if GetOrAdd returned another one, the
            ' result is shared and counted as a hit even if that request is still running.
            Dim usedCache As Boolean = Not Object.ReferenceEquals(lazyTask, newLazy)

            If usedCache Then
                Interlocked.Increment(_cacheHitCount)
            End If

            Try
                Dim checkResult = Await lazyTask.Value.ConfigureAwait(False)

                Return Tuple.Create(checkResult, usedCache)
            Catch ex As OperationCanceledException
                ' 中断された検査結果はキャッシュに残さない
                Dim removedEntry As Lazy(Of Task(Of CachedUrlCheckResult)) = Nothing
                ' Removing the entry on cancellation lets a later request for the URL start fresh.
                _urlCheckCache.TryRemove(normalizedUrl, removedEntry)
                Throw
            End Try
        End Function

        ''' <summary>
        ''' ページ間アンカー（#id）を持つリンクについて、遷移先ページが表示可能であっても
        ''' 該当アンカーがページ内に存在するかを巡回完了後に検証する。
        ''' 対象ページのHTML取得はURL単位で1回だけ行われ、ページアンカーキャッシュに反映されるため、
        ''' 同一ページへの複数アンカーリンクでも追加取得は発生しない。
        ''' </summary>
        Private Async Function VerifyCrossPageAnchorsAsync(options As CrawlOptions,
                                                         httpClient As HttpCheckClient,
                                                         globalHttpSemaphore As SemaphoreSlim,
                                                         rateLimiter As HostRateLimiter,
                                                         cancellationToken As CancellationToken) As Task

            ' The snapshot is taken after the crawl has stopped adding entries; each pending link
            ' is then checked on its own task, and all are awaited together.
            Dim pendingArray = _pendingCrossPageAnchors.ToArray()

            Dim verifyTasks As New List(Of Task)(pendingArray.Length)
            For Each pending In pendingArray
                verifyTasks.Add(Task.Run(
                    Async Function()
                        ' A task started after cancellation throws here; the exception reaches
                        ' RunAsync through Task.WhenAll and is treated as a stop.
                        cancellationToken.ThrowIfCancellationRequested()

                        ' ページ先頭アンカー・スクリプト経由ルートは検証対象外
                        If String.Equals(pending.Fragment, "top", StringComparison.OrdinalIgnoreCase) OrElse
                           IsScriptRouteFragment(pending.Fragment) Then
                            Return
                        End If

                        ' 遷移先ページの検査結果が既にあれば、取得失敗・非HTMLの場合は検証しない
                        Dim existingResult As Lazy(Of Task(Of CachedUrlCheckResult)) = Nothing
                        Dim finalPageUrl = pending.TargetNormalizedUrl
                        ' If the target was checked during the crawl, that result decides the
                        ' case: failed targets are reported by their own link check, and content
                        ' that is not HTML cannot hold anchors. An empty ContentType is treated as
                        ' possibly HTML.
                        If _urlCheckCache.TryGetValue(pending.TargetNormalizedUrl, existingResult) Then

                            Dim targetCheck = Await existingResult.Value.ConfigureAwait(False)
                            If Not targetCheck.IsFinalSuccess Then
                                Return
                            End If

                            If Not String.IsNullOrEmpty(targetCheck.FinalUrl) Then
                                ' Lookups and the fetch below use the redirect target, where the
                                ' anchors actually are.
                                finalPageUrl = targetCheck.FinalUrl
                            End If
                            If Not String.IsNullOrEmpty(targetCheck.ContentType) AndAlso
                               Not targetCheck.ContentType.StartsWith("text/html", StringComparison.OrdinalIgnoreCase) AndAlso
                               Not targetCheck.ContentType.StartsWith("application/xhtml+xml", StringComparison.OrdinalIgnoreCase) Then
                                Return
                            End If
                        End If

                        Dim pageAnchorIds As HashSet(Of String) = Nothing
                        ' Tries the final URL first and then the link's own URL, since
                        ' ProcessHtmlPageAsync stored anchors under both; a stored Nothing from a
                        ' parse failure still counts as a hit.
                        Dim cacheHit = _pageAnchorsCache.TryGetValue(finalPageUrl, pageAnchorIds) OrElse
                                       _pageAnchorsCache.TryGetValue(pending.TargetNormalizedUrl, pageAnchorIds)

                        If Not cacheHit Then
                            ' Targets not crawled, such as pages beyond MaxPages, are fetched once
                            ' per final URL even when many links point at them: GetOrAdd may build
                            ' extra Lazy objects under contention, but only the stored one is ever
                            ' evaluated, and ExecutionAndPublication lets one thread run it while
                            ' the others await the same task.
                            Dim anchorFetchLazy = _anchorFetchCache.GetOrAdd(
                                                      finalPageUrl,
                                                      Function(urlKey As String) New Lazy(Of Task(Of HashSet(Of String)))(
                                                          Async Function() As Task(Of HashSet(Of String))
                                                              Dim fetchResult = Await httpClient.FetchHtmlPageAsync(
                                                                  urlKey,
                                                                  options,
                                                                  globalHttpSemaphore,
                                                                  rateLimiter,
                                                                  cancellationToken).ConfigureAwait(False)

                                                              If fetchResult.IsHtmlContent AndAlso
                                                                  Not String.IsNullOrEmpty(fetchResult.HtmlText) Then
                                                                  Dim extractedAnchorIds = HtmlResourceExtractor.ExtractAnchorIdsOnly(fetchResult.HtmlText)
                                                                  ' The fetched set also goes into the page cache, so
                                                                  ' any later lookup for this URL hits directly.
                                                                  _pageAnchorsCache(urlKey) = extractedAnchorIds
                                                                  Return extractedAnchorIds
                                                              End If

                                                              ' A non-HTML or empty response yields Nothing, which
                                                              ' the caller treats as unknown rather than broken.
                                                              Return Nothing
                                                          End Function,
                                                          LazyThreadSafetyMode.ExecutionAndPublication))

                            pageAnchorIds = Await anchorFetchLazy.Value.ConfigureAwait(False)
                        End If

                        If pageAnchorIds Is Nothing Then
                            ' 対象ページHTMLを取得できなかった場合は追加アンカー不在エラーは立てない
                            Return
                        End If

                        Dim pageDisplayUrl = UrlNormalizer.BuildDisplayUrl(pending.TargetNormalizedUrl, pending.Fragment, False)
                        If Not AnchorExists(pageAnchorIds, pending.Fragment) Then
                            ' The status is fixed at 200 because reaching this point means the
                            ' target page loaded; UsedCache shows whether the anchors came from a
                            ' crawled page rather than the extra fetch.
                            EmitRecord(New CheckResultItem() With {
                                .Severity = CheckSeverity.Error,
                                .StatusLabel = "アンカー不在",
                                .HttpStatusCode = 200,
                                .HttpStatusDisplay = "ANCHOR",
                                .Category = ResourceCategory.Anchor,
                                .CategoryLabel = CheckResultItem.GetCategoryLabel(ResourceCategory.Anchor),
                                .TargetUrl = pageDisplayUrl,
                                .FinalUrl = UrlNormalizer.BuildDisplayUrl(finalPageUrl, pending.Fragment, False),
                                .SourcePageUrl = pending.SourcePageUrl,
                                .LinkText = pending.LinkText,
                                .DetailReason = "遷移先ページ（" & finalPageUrl & "）は表示可能ですが、アンカー '#" & pending.Fragment & "'（id属性またはa[name]属性）が存在しません。",
                                .ResponseTimeMs = 0,
                                .UsedCache = cacheHit,
                                .IsBrokenLink = True
                            })
                        End If
                    End Function,
                    cancellationToken))
            Next

            If verifyTasks.Count > 0 Then
                Await Task.WhenAll(verifyTasks).ConfigureAwait(False)
            End If
        End Function

        ''' <summary>
        ''' Re-checks one earlier result outside any crawl, with its own client, rate limiter and a
        ''' one-slot semaphore, so it sends its requests one at a time and never reads or changes a
        ''' run's caches or counters. The returned item keeps the source item's SequenceNo, while
        ''' its other fields come from the new response; missing options fall back to a default
        ''' CrawlOptions.
        ''' </summary>
        Public Shared Async Function RecheckSingleItemAsync(sourceItem As CheckResultItem,
                                                              rawOptions As CrawlOptions,
                                                              cancellationToken As CancellationToken) As Task(Of CheckResultItem)
            If sourceItem Is Nothing Then
                Throw New ArgumentNullException(NameOf(sourceItem))
            End If

            Dim options = If(rawOptions IsNot Nothing, rawOptions.Normalize(), New CrawlOptions())

            Dim parsedUri As Uri = Nothing
            ' A target that does not parse as an absolute URI is reported as an error without any
            ' request, marked as a broken image for images and as a broken link otherwise.
            If Not Uri.TryCreate(sourceItem.TargetUrl, UriKind.Absolute, parsedUri) Then
                Return New CheckResultItem() With {
                    .SequenceNo = sourceItem.SequenceNo,
                    .Severity = CheckSeverity.Error,
                    .StatusLabel = "不正なURL",
                    .HttpStatusCode = Nothing,
                    .HttpStatusDisplay = "ERR",
                    .Category = sourceItem.Category,
                    .CategoryLabel = sourceItem.CategoryLabel,
                    .TargetUrl = sourceItem.TargetUrl,
                    .FinalUrl = sourceItem.TargetUrl,
                    .SourcePageUrl = sourceItem.SourcePageUrl,
                    .LinkText = sourceItem.LinkText,
                    .DetailReason = "URL形式が不正なため再チェックできませんでした。",
                    .ResponseTimeMs = 0,
                    .UsedCache = False,
                    .IsImageBroken = (sourceItem.Category = ResourceCategory.Image),
                    .IsBrokenLink = (sourceItem.Category <> ResourceCategory.Image),
                    .CheckedAt = DateTime.Now
                }
            End If

            Dim requestUrl = UrlNormalizer.NormalizeWithoutFragment(parsedUri)
            ' The fragment is kept apart for anchor checks and dropped from the request URL; an
            ' absent fragment becomes an empty string.
            Dim targetFragment = If(parsedUri.Fragment, String.Empty).TrimStart("#"c)

            Using httpClient As New HttpCheckClient()
            Using rateLimiter As New HostRateLimiter()
            Using semaphore As New SemaphoreSlim(1, 1)

                ' Anchor rows fetch the page as HTML and judge only whether the fragment exists; a
                ' failed page fetch is reported like any other failed check instead.
                If sourceItem.Category = ResourceCategory.Anchor Then
                    ' アンカーは、対象ページHTML上のアンカー存在のみを検証する
                    Dim pageResult = Await httpClient.FetchHtmlPageAsync(requestUrl, options, semaphore, rateLimiter, cancellationToken).ConfigureAwait(False)
                    Dim check = pageResult.CheckResult

                    If Not check.IsFinalSuccess Then
                        Dim broken = BuildResultItemFromHttpCheck(check, sourceItem.Category, sourceItem.TargetUrl,
                                                                 sourceItem.SourcePageUrl, sourceItem.LinkText, False, False)
                        broken.SequenceNo = sourceItem.SequenceNo
                        broken.CheckedAt = DateTime.Now
                        Return broken
                    End If

                    Dim pageUrl = If(String.IsNullOrEmpty(check.FinalUrl), requestUrl, check.FinalUrl)

                    Dim exists = False
                    Dim statusLabel = "アンカー不在"
                    Dim reason As String
                    ' The cases follow the crawl: empty or 'top' passes, script routes pass
                    ' without parsing, otherwise the anchor set is parsed from the fetched HTML.
                    ' Unlike the crawl, a page that cannot be parsed or returned no HTML gives an
                    ' error with its own reason.
                    If String.IsNullOrEmpty(targetFragment) OrElse
                       String.Equals(targetFragment, "top", StringComparison.OrdinalIgnoreCase) Then
                        exists = True
                        reason = "ページ先頭アンカーとして正常です（再チェック済）。"
                    ElseIf IsScriptRouteFragment(targetFragment) Then
                        exists = True
                        reason = ScriptRouteReason
                    ElseIf pageResult.IsHtmlContent AndAlso Not String.IsNullOrEmpty(pageResult.HtmlText) Then
                        Dim anchorIds = HtmlResourceExtractor.ExtractAnchorIdsOnly(pageResult.HtmlText)
                        ' ExtractAnchorIdsOnly can return Nothing; that is labelled as a parse
                        ' failure rather than a missing anchor, though the row still counts as a
                        ' broken link.
                        If anchorIds Is Nothing Then
                            statusLabel = "ページ解析不可"
                            reason = "対象ページ（" & pageUrl & "）のHTMLの入れ子が深すぎるなどの理由で解析できなかったため、アンカー '#" & targetFragment & "' を確認できませんでした。"
                        Else
                            exists = AnchorExists(anchorIds, targetFragment)
                            reason = If(exists,
                                        "対象ページ内にアンカー '#" & targetFragment & "' が存在します（再チェック済）。",
                                        "対象ページ（" & pageUrl & "）は表示可能ですが、アンカー '#" & targetFragment & "'（id属性またはa[name]属性）が見つかりません。")
                        End If
                    Else
                        reason = "対象ページのHTMLを取得できなかったためアンカー '#" & targetFragment & "' を確認できませんでした。"
                    End If

                    ' A found anchor shows the page's HTTP status and a missing one shows
                    ' 'ANCHOR'; the final URL joins the page's final address with the fragment.
                    Return New CheckResultItem() With {
                        .SequenceNo = sourceItem.SequenceNo,
                        .Severity = If(exists, CheckSeverity.Ok, CheckSeverity.Error),
                        .StatusLabel = If(exists, "正常", statusLabel),
                        .HttpStatusCode = check.FinalStatusCode,
                        .HttpStatusDisplay = If(exists, If(check.FinalStatusCode.HasValue, check.FinalStatusCode.Value.ToString(), "---"), "ANCHOR"),
                        .Category = ResourceCategory.Anchor,
                        .CategoryLabel = CheckResultItem.GetCategoryLabel(ResourceCategory.Anchor),
                        .TargetUrl = sourceItem.TargetUrl,
                        .FinalUrl = UrlNormalizer.BuildDisplayUrl(pageUrl, targetFragment, False),
                        .SourcePageUrl = sourceItem.SourcePageUrl,
                        .LinkText = sourceItem.LinkText,
                        .DetailReason = reason,
                        .ResponseTimeMs = check.ResponseTimeMs,
                        .UsedCache = False,
                        .IsBrokenLink = Not exists,
                        .IsImageBroken = False,
                        .IsRedirect = False,
                        .IsMixedContent = False,
                        .CheckedAt = DateTime.Now
                    }
                End If

                Dim cacheResult As CachedUrlCheckResult
                ' Page rows are fetched again the same way the crawl fetched them, and every other
                ' category goes through the plain resource check.
                If sourceItem.Category = ResourceCategory.InternalPage Then
                    Dim pageResult = Await httpClient.FetchHtmlPageAsync(requestUrl, options, semaphore, rateLimiter, cancellationToken).ConfigureAwait(False)
                    cacheResult = pageResult.CheckResult
                Else
                    cacheResult = Await httpClient.CheckResourceAsync(requestUrl, options, semaphore, rateLimiter, cancellationToken).ConfigureAwait(False)
                End If

                Dim isImageCategory = (sourceItem.Category = ResourceCategory.Image OrElse
                                       sourceItem.Category = ResourceCategory.Stylesheet OrElse
                                       sourceItem.Category = ResourceCategory.Script)
                Dim isSourceHttps = sourceItem.SourcePageUrl.StartsWith("https://", StringComparison.OrdinalIgnoreCase)
                Dim isTargetHttp = (String.Equals(parsedUri.Scheme, Uri.UriSchemeHttp, StringComparison.OrdinalIgnoreCase))
                Dim currentMixedContent = (options.CheckMixedContent AndAlso isImageCategory AndAlso isSourceHttps AndAlso isTargetHttp)

                ' Passing usedCache False reports the fresh response time; SequenceNo and
                ' CheckedAt are set afterwards because the builder leaves them unset.
                Dim item = BuildResultItemFromHttpCheck(cacheResult, sourceItem.Category, sourceItem.TargetUrl,
                                                       sourceItem.SourcePageUrl, sourceItem.LinkText, False, currentMixedContent)
                item.SequenceNo = sourceItem.SequenceNo
                item.CheckedAt = DateTime.Now
                Return item
            End Using
            End Using
            End Using
        End Function

        ''' <summary>
        ''' Reports a snapshot at once and then about every 150 ms until the linked token is
        ''' cancelled; cancellation during the delay ends the loop quietly. These snapshots always
        ''' have IsCompleted and WasCanceled False; only RunAsync's final snapshot sets them.
        ''' </summary>
        Private Async Function RunProgressPumpAsync(pageQueue As ConcurrentQueue(Of PageQueueEntry),
                                                    cancellationToken As CancellationToken) As Task

            Do While Not cancellationToken.IsCancellationRequested

                _onProgress?.Invoke(BuildProgressSnapshot(pageQueue, False, False))

                Try
                    Await Task.Delay(150, cancellationToken).ConfigureAwait(False)
                Catch ex As OperationCanceledException
                    Exit Do
                End Try

            Loop

        End Function

    End Class

End Namespace
