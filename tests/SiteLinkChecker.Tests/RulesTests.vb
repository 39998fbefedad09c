Imports System.Text

''' <summary>The rules the jobs rest on: URLs, extraction, labels, exports and charsets.</summary>
Public Class RulesTests

    <Fact>
    Public Sub StartUrl_IsValidatedAndCompleted()
        Dim uri As Uri = Nothing
        Dim message As String = Nothing
        ' Surrounding spaces are trimmed, and an address with no scheme is completed with https.
        Assert.True(UrlNormalizer.TryCreateStartUri(" example.com/a ", uri, message))
        Assert.Equal("https://example.com/a", uri.AbsoluteUri)
        Assert.False(UrlNormalizer.TryCreateStartUri("", uri, message))
        Assert.False(UrlNormalizer.TryCreateStartUri("ftp://example.com/", uri, message))
        Assert.Contains("http://", message)
        Assert.Null(uri)
    End Sub

    <Fact>
    Public Sub ExcludePatterns_SubstringWildcardAndRegex()
        ' The text mixes CRLF, LF and CR line breaks; out of its six lines, four must become
        ' patterns.
        Dim patterns = CrawlOptions.ParseExcludePatterns("/wp-admin/" & vbCrLf & "# comment" & vbLf & "  " & vbCr & "*.PDF" & vbLf & "regex:/item/\d+$" & vbLf & "regex:(")
        Assert.Equal(4, patterns.Count)
        ' Substring matching ignores case: "/wp-admin/" matches "/WP-Admin/".
        Assert.True(UrlNormalizer.IsExcluded("https://a.example/WP-Admin/x", patterns))
        ' The wildcard "*.PDF" matches a lowercase ".pdf" ending.
        Assert.True(UrlNormalizer.IsExcluded("https://a.example/doc/file.pdf", patterns))
        Assert.True(UrlNormalizer.IsExcluded("https://a.example/item/42", patterns))
        ' The "$" anchor stops "/item/42/edit" from matching the regex.
        Assert.False(UrlNormalizer.IsExcluded("https://a.example/item/42/edit", patterns))
        ' A URL is not excluded because its fragment reads "comment".
        Assert.False(UrlNormalizer.IsExcluded("https://a.example/#comment", patterns))
    End Sub

    <Fact>
    Public Sub Extraction_ResolvesBaseSrcsetAndAnchors()
        ' Width and density descriptors are dropped, and a comma with no following space still
        ' separates entries.
        Assert.Equal({"a.png", "b.png", "c.png"}, HtmlResourceExtractor.ParseSrcSetUrls("a.png 1x, b.png 2x,c.png 640w").ToArray())
        ' The relative base "/sub/" resolves against the page URL, and later relative references
        ' resolve against that base; the second Uri is the site root, compared with which the
        ' other host counts as external.
        Dim page = HtmlResourceExtractor.Extract(
            "<html><head><base href=""/sub/""></head><body><a id=""top1"" href=""p.html#sec"">p</a><a name=""old""></a>" &
            "<img srcset=""i1.png 1x, /i2.png 2x""><a href=""#top1"">self</a><a href=""https://other.example/"">o</a>" &
            "<a href=""mailto:x@example.com"">m</a></body></html>",
            New Uri("https://site.example/dir/page.html"), New Uri("https://site.example/"))
        Assert.Equal("https://site.example/sub/", page.EffectiveBaseUri.AbsoluteUri)
        Assert.Contains("top1", page.AnchorIds)
        ' A name attribute counts as an anchor as well as an id.
        Assert.Contains("old", page.AnchorIds)
        Dim urls = page.References.Select(Function(r) r.NormalizedUrlWithoutFragment).ToList()
        Assert.Contains("https://site.example/sub/p.html", urls)
        Assert.Contains("https://site.example/sub/i1.png", urls)
        Assert.Contains("https://site.example/i2.png", urls)
        Assert.Equal(ResourceCategory.ExternalLink, page.References.Single(Function(r) r.NormalizedUrlWithoutFragment.StartsWith("https://other.", StringComparison.Ordinal)).Category)
        Assert.True(page.References.Single(Function(r) r.Fragment = "top1").IsFragmentOnly)
        ' mailto: links produce no reference at all.
        Assert.DoesNotContain(page.References, Function(r) r.RawAttributeValue.StartsWith("mailto:", StringComparison.Ordinal))
    End Sub

    <Fact>
    Public Sub StatusLabels_AndMixedContent_FromHttpResults()
        Using site As New LocalSite()
            site.Pages("/boom") = New LocalSite.Page() With {.Status = 500}
            site.Add("/pic.png", "png", "image/png")
            Dim options = CrawlTests.QuickOptions(site.BaseUrl & "/")
            ' The minimal row sets SourcePageUrl because the mixed-content check depends on the
            ' page that refers to the URL.
            Dim Recheck = Function(url As String, category As ResourceCategory, source As String) LinkCheckerService.RecheckSingleItemAsync(
                New CheckResultItem() With {.TargetUrl = url, .Category = category, .SourcePageUrl = source}, options, CancellationToken.None).Result

            Dim serverError = Recheck(site.BaseUrl & "/boom", ResourceCategory.InternalLink, site.BaseUrl & "/")
            ' A 500 on a link is a broken link whose label starts with the status; the same URL as
            ' an image gets the image label with the status and reason phrase.
            Assert.StartsWith("500", serverError.StatusLabel)
            Assert.True(serverError.IsBrokenLink)
            Assert.Equal("画像切れ (500 Internal Server Error)", Recheck(site.BaseUrl & "/boom", ResourceCategory.Image, site.BaseUrl & "/").StatusLabel)

            ' An http image referred to from an https page is labelled Mixed Content and counts as
            ' an error.
            Dim mixed = Recheck(site.BaseUrl & "/pic.png", ResourceCategory.Image, "https://secure.example/")
            Assert.Equal("Mixed Content", mixed.StatusLabel)
            Assert.True(mixed.IsMixedContent AndAlso mixed.IsError)
            ' The same http URL used as a link from the https page stays "正常", so only images are
            ' checked for mixed content.
            Assert.Equal("正常", Recheck(site.BaseUrl & "/pic.png", ResourceCategory.InternalLink, "https://secure.example/").StatusLabel)
            ' A missing http image on an https page joins both labels.
            Assert.Equal("画像切れ + Mixed Content", Recheck(site.BaseUrl & "/gone.png", ResourceCategory.Image, "https://secure.example/").StatusLabel)
        End Using
    End Sub

    <Fact>
    Public Sub Settings_AreSavedReloadedAndClamped()
        ' The file lies in a new folder that does not exist yet, so TrySave must create it.
        Dim file = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"), "user_settings.xml")
        Dim errorMessage As String = Nothing
        ' Out-of-range values are clamped on reload: MaxPages 0 becomes 1, TimeoutSeconds 999
        ' becomes 60, and a Nothing LastStartUrl comes back as an empty string.
        Assert.True(UserSettingsService.TrySave(New AppUserSettings() With {.MaxPages = 0, .TimeoutSeconds = 999, .CheckImages = False,
                                                                           .ExcludePatternsText = "/a" & vbCrLf & "/b", .LastStartUrl = Nothing}, errorMessage, file))
        Dim loaded = UserSettingsService.Load(file)
        Assert.Equal(1, loaded.MaxPages)
        Assert.Equal(60, loaded.TimeoutSeconds)
        Assert.False(loaded.CheckImages)
        ' CheckExternalLinks was not set, so its default true is expected after the round trip.
        Assert.True(loaded.CheckExternalLinks)
        Assert.Equal(2, CrawlOptions.ParseExcludePatterns(loaded.ExcludePatternsText).Count)
        Assert.Equal(String.Empty, loaded.LastStartUrl)
        ' An unreadable file makes Load fall back to defaults, with 500 pages, instead of
        ' throwing.
        IO.File.WriteAllText(file, "<broken")
        Assert.Equal(500, UserSettingsService.Load(file).MaxPages)
    End Sub

    <Fact>
    Public Sub CopyRowDetail_ListsTheFinalUrlOnlyWhenItDiffers()
        ' A whitespace-only LinkText is shown with the none placeholder, and UsedCache adds a
        ' cache note on the last line.
        Dim item As New CheckResultItem() With {.StatusLabel = "リダイレクト (301)", .HttpStatusDisplay = "301", .CategoryLabel = "内部リンク",
                                               .TargetUrl = "http://a.example/old", .FinalUrl = "http://a.example/new", .LinkText = " ", .UsedCache = True}
        Dim lines = item.ToDetailClipboardText().Split({Environment.NewLine}, StringSplitOptions.None)
        Assert.Equal("【状態】リダイレクト (301) (HTTP: 301)", lines(0))
        Assert.Equal("【最終到達URL】http://a.example/new", lines(3))
        Assert.Contains("【リンクテキスト / 属性】(なし)", lines)
        Assert.EndsWith("（キャッシュ利用）", lines.Last())
        ' A final URL that differs only in case counts as the target URL, so its line is left out.
        item.FinalUrl = "HTTP://A.EXAMPLE/OLD"
        Assert.DoesNotContain(item.ToDetailClipboardText(), "最終到達URL")
    End Sub

    <Fact>
    Public Sub Csv_EscapesFormulasQuotesAndLineBreaks()
        Dim file = Path.GetTempFileName()
        ReportExporter.ExportCsv(file, {New CheckResultItem() With {.SequenceNo = 7, .StatusLabel = "=label", .TargetUrl = "=HYPERLINK(""x"")",
                                                                      .LinkText = "a" & vbCrLf & "b" & vbLf & "c", .DetailReason = "-1", .SourcePageUrl = "@x"}})
        Dim bytes = IO.File.ReadAllBytes(file)
        ' The file starts with the UTF-8 byte order mark.
        Assert.Equal({&HEF, &HBB, &HBF}, bytes.Take(3).ToArray())
        Dim lines = IO.File.ReadAllLines(file, Encoding.UTF8)
        ' A header and one row: the line breaks in LinkText become spaces, so the row stays on one
        ' line.
        Assert.Equal(2, lines.Length)
        Assert.Equal(13, lines(0).Split(","c).Length)
        ' The number is written unquoted; StatusLabel keeps its leading "=" inside quotes.
        Assert.StartsWith("7,""=label"",", lines(1))
        ' TargetUrl, DetailReason and SourcePageUrl values beginning with "=", "-" or "@" gain a
        ' leading apostrophe, and inner quotes are doubled.
        Assert.Contains("""'=HYPERLINK(""""x"""")""", lines(1))
        Assert.Contains("""a b c""", lines(1))
        Assert.Contains("""'-1""", lines(1))
        Assert.Contains("""'@x""", lines(1))
    End Sub

    <Fact>
    Public Sub HtmlReport_EscapesPageTextAndCountsErrors()
        Dim file = Path.GetTempFileName()
        ' The progress argument is Nothing, and the report is expected to be written without it.
        ReportExporter.ExportHtmlReport(file, New CrawlOptions() With {.StartUrl = "https://site.example/"}, Nothing,
            New List(Of CheckResultItem) From {
                New CheckResultItem() With {.Severity = CheckSeverity.Error, .IsBrokenLink = True, .TargetUrl = "javascript:alert(1)", .LinkText = "<script>alert('x')</script>"},
                New CheckResultItem() With {.TargetUrl = "https://site.example/ok"}})
        Dim html = IO.File.ReadAllText(file)
        Assert.DoesNotContain("<script>alert('x')</script>", html)
        Assert.Contains("&lt;script&gt;", html)
        ' The javascript: target must not become a link, while the https target does.
        Assert.DoesNotContain("href=""javascript:", html)
        Assert.Contains("href=""https://site.example/ok""", html)
    End Sub

    <Fact>
    Public Sub Charset_FromBomHeaderOrMeta()
        Dim sjis = Encoding.GetEncoding("shift_jis")
        Dim body = "<html><head><meta charset=""Shift_JIS""></head><body>日本語</body></html>"
        ' With no charset in the Content-Type, the meta tag picks Shift_JIS.
        Assert.Contains("日本語", HtmlResourceExtractor.DecodeHtmlBytes(sjis.GetBytes(body), "text/html"))
        Assert.Contains("日本語", HtmlResourceExtractor.DecodeHtmlBytes(sjis.GetBytes("<p>日本語</p>"), "text/html; charset=shift_jis"))
        Dim withBom = New Byte() {&HEF, &HBB, &HBF}.Concat(Encoding.UTF8.GetBytes("<p>日本語</p>")).ToArray()
        ' A BOM wins over the header's charset and is removed from the decoded text.
        Assert.Equal("<p>日本語</p>", HtmlResourceExtractor.DecodeHtmlBytes(withBom, "text/html; charset=shift_jis"))
        ' Null bytes and a null content type give an empty string.
        Assert.Equal(String.Empty, HtmlResourceExtractor.DecodeHtmlBytes(Nothing, Nothing))
    End Sub

End Class
