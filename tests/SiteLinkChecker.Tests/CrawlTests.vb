Imports System.Collections.Concurrent

''' <summary>The check job: a crawl of a small local site, stop, and the one-row recheck.</summary>
Public Class CrawlTests

    ''' <summary>A site with a broken link, a broken image, a missing anchor, a redirect and an external link.</summary>
    Public Shared Function BuildSampleSite() As LocalSite
        Dim site As New LocalSite()
        site.Add("/", "<html><head><link rel=""stylesheet"" href=""/style.css""><script src=""/app.js""></script></head><body>" &
                      "<a href=""/ok.html"">ok</a> <a href=""/missing.html"">missing</a>" &
                      "<img src=""/img/ok.png"" alt=""ok""> <img src=""/img/missing.png"" alt=""gone"">" &
                      "<a href=""/ok.html#present"">present</a> <a href=""/ok.html#absent"">absent</a>" &
                      "<a href=""#!/route"">route</a> <a href=""#top"">top</a> <a href=""#nowhere"">nowhere</a> <a href=""/ok.html#/app"">app</a>" &
                      "<a href=""/old"">moved</a> <a href=""http://localhost:" & site.Port & "/ext.html"">external</a>" &
                      "</body></html>")
        ' Only this element id exists, so "#present" has a target and "#absent" does not.
        site.Add("/ok.html", "<html><body><h1 id=""present"">ok</h1></body></html>")
        site.Add("/ext.html", "<html><body>external</body></html>")
        site.Add("/style.css", "body{}", "text/css")
        site.Add("/app.js", "var x;", "application/javascript")
        site.Add("/img/ok.png", "png", "image/png")
        ' Set through Pages because Add cannot give a status or a Location; the answer is a 301
        ' with an empty body pointing at /ok.html.
        site.Pages("/old") = New LocalSite.Page() With {.Status = 301, .Location = "/ok.html"}
        Return site
    End Function

    Public Shared Function QuickOptions(startUrl As String) As CrawlOptions
        ' No pause between requests and a short timeout keep the runs quick; a stalled request is
        ' cut off after five seconds.
        Return New CrawlOptions() With {.StartUrl = startUrl, .RequestIntervalMs = 0, .MaxConcurrency = 2, .TimeoutSeconds = 5}
    End Function

    Public Shared Function RunCrawl(options As CrawlOptions, ByRef progress As CrawlProgressInfo) As List(Of CheckResultItem)
        ' The service gets Enqueue as its item callback, and a ConcurrentQueue accepts enqueues
        ' from several threads at once.
        Dim items As New ConcurrentQueue(Of CheckResultItem)()
        ' The second callback receives progress, which these tests do not need.
        Dim service As New LinkCheckerService(AddressOf items.Enqueue, Sub(p)
                                                                         End Sub)
        ' Result blocks until the run ends, and the final progress goes back to the caller through
        ' the ByRef argument.
        progress = service.RunAsync(options, CancellationToken.None).Result
        ' Sorting by SequenceNo gives one fixed order whatever order the callbacks arrived in.
        Return items.OrderBy(Function(i) i.SequenceNo).ToList()
    End Function

    Private Shared Function Row(items As List(Of CheckResultItem), urlEnd As String, category As ResourceCategory) As CheckResultItem
        ' Single throws on zero or several matches, so each lookup also asserts that exactly one
        ' row has this URL ending and category; "/ok.html" does not match a row ending in
        ' "/ok.html#present".
        Return items.Single(Function(i) i.TargetUrl.EndsWith(urlEnd, StringComparison.Ordinal) AndAlso i.Category = category)
    End Function

    <Fact>
    Public Sub Check_ReportsEachKindOfProblemOnALocalSite()
        Using site = BuildSampleSite()
            Dim progress As CrawlProgressInfo = Nothing
            Dim items = RunCrawl(QuickOptions(site.BaseUrl & "/"), progress)

            Assert.True(progress.IsCompleted)
            Assert.False(progress.WasCanceled)
            Assert.Equal("正常", Row(items, "/ok.html", ResourceCategory.InternalLink).StatusLabel)
            Assert.Equal("正常", Row(items, "/style.css", ResourceCategory.Stylesheet).StatusLabel)
            Assert.Equal("正常", Row(items, "/app.js", ResourceCategory.Script).StatusLabel)

            Dim missing = Row(items, "/missing.html", ResourceCategory.InternalLink)
            Assert.True(missing.IsBrokenLink)
            Assert.Equal("404", missing.HttpStatusDisplay)
            Assert.Contains("404", missing.StatusLabel)

            Dim brokenImage = Row(items, "/img/missing.png", ResourceCategory.Image)
            Assert.True(brokenImage.IsImageBroken)
            Assert.StartsWith("画像切れ (404", brokenImage.StatusLabel)
            Assert.False(Row(items, "/img/ok.png", ResourceCategory.Image).IsError)

            Assert.Equal("アンカー不在", Row(items, "/ok.html#absent", ResourceCategory.Anchor).StatusLabel)
            ' The fragment-only "#nowhere" is resolved against the root page, so its row ends with
            ' "/#nowhere".
            Assert.Equal("アンカー不在", Row(items, "/#nowhere", ResourceCategory.Anchor).StatusLabel)
            ' The root page has no element ids, yet none of these four fragments may produce an
            ' error row.
            For Each fine In {"#present", "#!/route", "#top", "#/app"}
                Assert.DoesNotContain(items, Function(i) i.TargetUrl.EndsWith(fine, StringComparison.Ordinal) AndAlso i.IsError)
            Next

            ' The redirect row keeps the URL as written, and the absolute target appears in
            ' FinalUrl.
            Dim moved = Row(items, "/old", ResourceCategory.InternalLink)
            Assert.True(moved.IsRedirect)
            Assert.Equal(301, moved.HttpStatusCode)
            Assert.Equal(site.BaseUrl & "/ok.html", moved.FinalUrl)

            Dim external = Row(items, "/ext.html", ResourceCategory.ExternalLink)
            Assert.Equal(CheckSeverity.Ok, external.Severity)

            Assert.Equal(3, progress.BrokenLinkCount)
            Assert.Equal(1, progress.BrokenImageCount)
            Assert.Equal(1, progress.RedirectCount)
        End Using
    End Sub

    <Fact>
    Public Sub Stop_ACanceledRunReturnsWasCanceled()
        Using site = BuildSampleSite()
            Dim cts As New CancellationTokenSource()
            ' The item callback cancels as soon as the first row is reported, so the run is
            ' stopped shortly after it begins.
            Dim service As New LinkCheckerService(Sub(item) cts.Cancel(), Sub(p)
                                                                          End Sub)
            ' A canceled task would make Result throw, so this line also requires RunAsync to
            ' finish normally and report the stop through WasCanceled.
            Dim progress = service.RunAsync(QuickOptions(site.BaseUrl & "/"), cts.Token).Result
            Assert.True(progress.WasCanceled)
            Assert.True(progress.IsCompleted)
        End Using
    End Sub

    <Fact>
    Public Sub Recheck_GivesTheSameResultAgain()
        Using site = BuildSampleSite()
            Dim progress As CrawlProgressInfo = Nothing
            Dim items = RunCrawl(QuickOptions(site.BaseUrl & "/"), progress)
            For Each original In {Row(items, "/missing.html", ResourceCategory.InternalLink),
                                  Row(items, "/img/missing.png", ResourceCategory.Image),
                                  Row(items, "/old", ResourceCategory.InternalLink),
                                  Row(items, "/ok.html#absent", ResourceCategory.Anchor)}
                ' The static recheck is given the earlier row and fresh options and does not need
                ' a service instance.
                Dim again = LinkCheckerService.RecheckSingleItemAsync(original, QuickOptions(site.BaseUrl & "/"), CancellationToken.None).Result
                ' The rechecked row keeps its SequenceNo, so it can take the place of the
                ' original.
                Assert.Equal(original.SequenceNo, again.SequenceNo)
                Assert.Equal(original.StatusLabel, again.StatusLabel)
                Assert.Equal(original.HttpStatusDisplay, again.HttpStatusDisplay)
                Assert.Equal(original.Severity, again.Severity)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub Recheck_ClosedPortAndSilentServerGetTheirOwnErrors()
        Using site As New LocalSite()
            ' With NeverAnswer the server holds the request without ever replying, so only the
            ' client timeout ends it.
            site.Pages("/hang") = New LocalSite.Page() With {.NeverAnswer = True}
            Dim options = QuickOptions(site.BaseUrl & "/")
            ' A shorter timeout keeps the wait for the silent page down to a few seconds.
            options.TimeoutSeconds = 3

            ' FreePort gives a port with no listener, so the connection is refused instead of
            ' timing out.
            Dim closed = LinkCheckerService.RecheckSingleItemAsync(
                New CheckResultItem() With {.TargetUrl = $"http://127.0.0.1:{LocalSite.FreePort()}/", .Category = ResourceCategory.InternalLink},
                options, CancellationToken.None).Result
            Assert.Equal("リンク切れ", closed.StatusLabel)
            Assert.Equal("ERR", closed.HttpStatusDisplay)
            Assert.Contains("接続できません", closed.DetailReason)

            ' A row with the Image category gets the broken-image label even when the cause is a
            ' timeout.
            Dim silent = LinkCheckerService.RecheckSingleItemAsync(
                New CheckResultItem() With {.TargetUrl = site.BaseUrl & "/hang", .Category = ResourceCategory.Image},
                options, CancellationToken.None).Result
            Assert.Equal("画像切れ", silent.StatusLabel)
            Assert.Contains("タイムアウト", silent.DetailReason)
        End Using
    End Sub

End Class
