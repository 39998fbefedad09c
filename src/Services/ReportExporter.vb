' Turns a list of check results into either a CSV file or a single self-contained HTML page,
' through two public Shared entry points that share private escaping helpers. ExportCsv streams a
' header row and then one fully quoted row per item straight to disk, sending URL and free-text
' fields through CsvEscapeExternal and the rest through CsvEscape. ExportHtmlReport builds the
' whole page in memory (inline CSS, header metadata, KPI cards, filter tabs, results table and an
' inline script) and then writes it in one call. Dynamic text placed in the HTML goes through
' HtmlEsc, and URL cells go through RenderClickableUrl so that only http and https values become
' anchors.
Imports System.IO
Imports System.Text
Imports SiteLinkChecker.Models

Namespace Services

    ''' <summary>
    ''' チェック結果のレポート出力（CSV / HTML）を担うユーティリティ
    ''' </summary>
    Public NotInheritable Class ReportExporter

        Private Sub New()
            ' インスタンス生成用コンストラクタを非公開化（すべてShared関数で提供）
        End Sub

        ''' <summary>
        ''' チェック結果一覧をUTF-8(BOM付)のCSVファイルとして出力する
        ''' </summary>
        ''' <param name="filePath">出力先ファイルパス</param>
        ''' <param name="items">出力対象の一覧</param>
        Public Shared Sub ExportCsv(filePath As String, items As IEnumerable(Of CheckResultItem))
            ' Excel(日本語環境)で文字化けしないようBOM付UTF-8を使用する
            Dim encoding As New UTF8Encoding(encoderShouldEmitUTF8Identifier:=True)

            ' Append is False, so an existing file at filePath is replaced rather than extended;
            ' the Using block flushes and closes the writer even if an exception occurs partway
            ' through the rows.
            Using writer As New StreamWriter(filePath, False, encoding)
                ' ヘッダ行
                writer.WriteLine(String.Join(",",
                    "No",
                    "状態",
                    "HTTPコード",
                    "種別",
                    "リンク先URL",
                    "最終到達URL",
                    "発生元ページURL",
                    "リンクテキスト / 属性",
                    "詳細原因",
                    "混在コンテンツ",
                    "応答時間(ms)",
                    "キャッシュ利用",
                    "検査日時"))

                ' Items are enumerated once, in order, and each row is written as soon as it is
                ' built, so memory use does not grow with the number of results.
                For Each item In items
                    ' Column order must stay in step with the 13 header names above. The two
                    ' numeric columns are written unquoted, fixed labels go through CsvEscape, and
                    ' the five URL, link-text and reason fields also get the formula-prefix guard
                    ' of CsvEscapeExternal.
                    Dim line = String.Join(",",
                        item.SequenceNo.ToString(),
                        CsvEscape(item.StatusLabel),
                        CsvEscape(item.HttpStatusDisplay),
                        CsvEscape(item.CategoryLabel),
                        CsvEscapeExternal(item.TargetUrl),
                        CsvEscapeExternal(item.FinalUrl),
                        CsvEscapeExternal(item.SourcePageUrl),
                        CsvEscapeExternal(item.LinkText),
                        CsvEscapeExternal(item.DetailReason),
                        CsvEscape(If(item.IsMixedContent, "はい", "いいえ")),
                        item.ResponseTimeMs.ToString(),
                        CsvEscape(If(item.UsedCache, "済", "-")),
                        CsvEscape(item.CheckedAt.ToString("yyyy-MM-dd HH:mm:ss")))
                    ' Because CsvEscape has already turned embedded line breaks into spaces, each
                    ' item occupies exactly one physical line of the file.
                    writer.WriteLine(line)
                Next
            End Using
        End Sub

        ''' <summary>
        ''' 検査結果を1ファイルに完結する単一自己完結HTMLレポートとして出力する
        ''' </summary>
        ''' <param name="filePath">出力先ファイルパス</param>
        ''' <param name="options">検査条件（主に開始URL）</param>
        ''' <param name="summary">検査サマリー（所要時間・検査済ページ数・各種カウント）</param>
        ''' <param name="items">表示用フィルタ等を適用済みの全チェック結果一覧</param>
        Public Shared Sub ExportHtmlReport(filePath As String, options As CrawlOptions,
                                           summary As CrawlProgressInfo, items As IList(Of CheckResultItem))
            ' 65536 is only the starting capacity; the builder grows as rows are appended, so
            ' large result sets still fit.
            Dim sb As New StringBuilder(65536)
            ' This is the moment of export, not of the crawl; per-item check times appear only in
            ' the CSV.
            Dim now As String = DateTime.Now.ToString("yyyy/MM/dd HH:mm:ss")
            ' Options and summary may each be Nothing; the header then shows an empty target link,
            ' "00:00" as elapsed time and 0 crawled pages.
            Dim startUrl As String = If(options IsNot Nothing, options.StartUrl, String.Empty)
            Dim elapsed As String = If(summary IsNot Nothing, FormatElapsed(summary.Elapsed), "00:00")
            Dim crawledPages As Integer = If(summary IsNot Nothing, summary.CrawledPageCount, 0)
            ' Without a summary, the four counts are recomputed from the item flags; with one, its
            ' counters are used as they are, so KPI figures need not match the rows in items.
            ' AsEnumerable makes the call resolve to the LINQ Count extension rather than the
            ' IList Count property.
            Dim brokenLinks As Integer = If(summary Is Nothing, items.AsEnumerable().Count(Function(x) x.IsBrokenLink), summary.BrokenLinkCount)
            Dim brokenImages As Integer = If(summary Is Nothing, items.AsEnumerable().Count(Function(x) x.IsImageBroken), summary.BrokenImageCount)
            Dim redirects As Integer = If(summary Is Nothing, items.AsEnumerable().Count(Function(x) x.IsRedirect), summary.RedirectCount)
            Dim mixedContents As Integer = If(summary Is Nothing, items.AsEnumerable().Count(Function(x) x.IsMixedContent), summary.MixedContentCount)
            ' The error count always comes from items, whether or not a summary is given; it
            ' labels the error tab and decides the script's starting filter.
            Dim errorCount As Integer = items.AsEnumerable().Count(Function(x) x.IsError)

            sb.AppendLine("<!DOCTYPE html>")
            sb.AppendLine("<html lang=""ja"">")
            sb.AppendLine("<head>")
            sb.AppendLine("<meta charset=""UTF-8"">")
            sb.AppendLine("<meta name=""viewport"" content=""width=device-width, initial-scale=1.0"">")
            sb.AppendLine("<title>サイト丸ごとリンク切れ・画像切れチェッカー 検査レポート - " & HtmlEsc(startUrl) & "</title>")
            sb.AppendLine("<style>")
            ' Colours are declared once as custom properties and read through var() by the KPI,
            ' row and badge rules, so changing a value here changes every use.
            sb.AppendLine("  :root { --bg:#F8FAFC; --navy:#1B3A5C; --accent:#2563EB; --teal:#0D9488; --err-bg:#FEF2F2; --err-fg:#B91C1C; --warn-bg:#FFFBEB; --warn-fg:#B45309; --ok-bg:#F0FDFA; --ok-fg:#0F766E; --border:#E2E8F0; --text:#1E293B; --muted:#64748B; }")
            sb.AppendLine("  * { box-sizing:border-box; }")
            sb.AppendLine("  body { margin:0; padding:24px; background:var(--bg); color:var(--text); font-family:'Yu Gothic UI','Hiragino Kaku Gothic ProN','Meiryo',sans-serif; font-size:13.5px; line-height:1.5; }")
            sb.AppendLine("  .container { max-width:1400px; margin:0 auto; }")
            sb.AppendLine("  header { background:var(--navy); color:#fff; padding:20px 24px; border-radius:10px; margin-bottom:20px; }")
            sb.AppendLine("  header h1 { margin:0 0 8px 0; font-size:20px; font-weight:700; }")
            sb.AppendLine("  .meta { display:flex; flex-wrap:wrap; gap:16px; font-size:12.5px; opacity:0.9; }")
            sb.AppendLine("  .meta a { color:#BFDBFE; text-decoration:none; }")
            sb.AppendLine("  .kpi-grid { display:grid; grid-template-columns:repeat(auto-fit,minmax(180px,1fr)); gap:12px; margin-bottom:20px; }")
            sb.AppendLine("  .kpi { background:#fff; border:1px solid var(--border); border-radius:8px; padding:14px 16px; }")
            sb.AppendLine("  .kpi .label { font-size:12px; color:var(--muted); margin-bottom:4px; }")
            sb.AppendLine("  .kpi .value { font-size:26px; font-weight:700; color:var(--navy); }")
            sb.AppendLine("  .kpi.err { background:var(--err-bg); border-color:#FECACA; } .kpi.err .value { color:var(--err-fg); }")
            sb.AppendLine("  .kpi.warn { background:var(--warn-bg); border-color:#FDE68A; } .kpi.warn .value { color:var(--warn-fg); }")
            sb.AppendLine("  .toolbar { display:flex; flex-wrap:wrap; align-items:center; justify-content:space-between; gap:10px; margin-bottom:12px; }")
            sb.AppendLine("  .tabs { display:flex; flex-wrap:wrap; gap:6px; }")
            sb.AppendLine("  .tab-btn { border:1px solid var(--border); background:#fff; color:var(--text); padding:7px 14px; border-radius:6px; cursor:pointer; font-size:13px; font-weight:600; }")
            sb.AppendLine("  .tab-btn.active { background:var(--accent); border-color:var(--accent); color:#fff; }")
            sb.AppendLine("  .search-box { padding:7px 12px; border:1px solid #CBD5E1; border-radius:6px; min-width:260px; font-size:13px; }")
            sb.AppendLine("  .table-wrap { background:#fff; border:1px solid var(--border); border-radius:8px; overflow-x:auto; }")
            sb.AppendLine("  table { width:100%; border-collapse:collapse; font-size:12.5px; }")
            sb.AppendLine("  th { background:#F1F5F9; color:var(--navy); text-align:left; padding:10px 10px; border-bottom:1px solid var(--border); white-space:nowrap; position:sticky; top:0; }")
            sb.AppendLine("  td { padding:8px 10px; border-bottom:1px solid #EEF2F6; vertical-align:top; word-break:break-all; }")
            ' These three row classes are exactly the values chosen per item for rowClass in the
            ' loop below.
            sb.AppendLine("  tr.row-error { background:var(--err-bg); color:var(--err-fg); }")
            sb.AppendLine("  tr.row-redirect { background:var(--warn-bg); color:var(--warn-fg); }")
            sb.AppendLine("  tr.row-ok { background:var(--ok-bg); color:var(--ok-fg); }")
            sb.AppendLine("  .badge { display:inline-block; padding:2px 8px; border-radius:999px; font-size:11.5px; font-weight:700; white-space:nowrap; }")
            sb.AppendLine("  .badge-err { background:var(--err-bg); color:var(--err-fg); border:1px solid #FECACA; }")
            sb.AppendLine("  .badge-warn { background:var(--warn-bg); color:var(--warn-fg); border:1px solid #FDE68A; }")
            sb.AppendLine("  .badge-ok { background:var(--ok-bg); color:var(--ok-fg); border:1px solid #CCFBF1; }")
            sb.AppendLine("  td a { color:var(--accent); text-decoration:none; } td a:hover { text-decoration:underline; }")
            sb.AppendLine("  .col-url { min-width:220px; max-width:340px; } .col-reason { min-width:220px; }")
            sb.AppendLine("  footer { margin-top:24px; text-align:right; font-size:12px; color:var(--muted); }")
            sb.AppendLine("  footer a { color:var(--navy); text-decoration:none; } footer a:hover { text-decoration:underline; }")
            sb.AppendLine("</style>")
            sb.AppendLine("</head>")
            sb.AppendLine("<body>")
            sb.AppendLine("<div class=""container"">")

            sb.AppendLine("  <header>")
            sb.AppendLine("    <h1>サイト丸ごとリンク切れ・画像切れチェッカー 検査レポート</h1>")
            sb.AppendLine("    <div class=""meta"">")
            ' The same escaped start URL fills both the href attribute and the visible link text.
            sb.AppendLine("      <span>対象サイト：<a href=""" & HtmlEsc(startUrl) & """ target=""_blank"" rel=""noopener"">" & HtmlEsc(startUrl) & "</a></span>")
            sb.AppendLine("      <span>出力日時：" & HtmlEsc(now) & "</span>")
            sb.AppendLine("      <span>所要時間：" & HtmlEsc(elapsed) & "</span>")
            ' N0 adds group separators from the current culture, for example 12345 becomes
            ' "12,345" under a Japanese or English culture.
            sb.AppendLine("      <span>総チェック件数：" & items.Count.ToString("N0") & " 件</span>")
            sb.AppendLine("    </div>")
            sb.AppendLine("  </header>")

            sb.AppendLine("  <section class=""kpi-grid"">")
            sb.AppendLine("    <div class=""kpi""><div class=""label"">検査済ページ数</div><div class=""value"">" & crawledPages.ToString("N0") & "</div></div>")
            ' A card gets the err class only when its count is above zero, so zero counts stay
            ' neutral; for example brokenLinks = 3 gives class "kpi err" while 0 gives just "kpi".
            ' Redirects use warn instead of err.
            sb.AppendLine("    <div class=""kpi" & If(brokenLinks > 0, " err", String.Empty) & """><div class=""label"">リンク切れ</div><div class=""value"">" & brokenLinks.ToString("N0") & "</div></div>")
            sb.AppendLine("    <div class=""kpi" & If(brokenImages > 0, " err", String.Empty) & """><div class=""label"">画像切れ</div><div class=""value"">" & brokenImages.ToString("N0") & "</div></div>")
            sb.AppendLine("    <div class=""kpi" & If(redirects > 0, " warn", String.Empty) & """><div class=""label"">リダイレクト (3xx)</div><div class=""value"">" & redirects.ToString("N0") & "</div></div>")
            sb.AppendLine("    <div class=""kpi" & If(mixedContents > 0, " err", String.Empty) & """><div class=""label"">Mixed Content</div><div class=""value"">" & mixedContents.ToString("N0") & "</div></div>")
            sb.AppendLine("  </section>")

            sb.AppendLine("  <div class=""toolbar"">")
            sb.AppendLine("    <div class=""tabs"">")
            ' Although this button is written as active, the script recomputes the active state on
            ' load, so when errorCount is 0 the all tab is highlighted instead.
            sb.AppendLine("      <button type=""button"" class=""tab-btn active"" data-filter=""error"">エラーのみ (" & errorCount.ToString("N0") & ")</button>")
            ' Each data-filter value must equal one of the flag words added per row below, or be
            ' all. The image, redirect and mixed tab counts reuse the KPI figures, which may come
            ' from summary rather than from items.
            sb.AppendLine("      <button type=""button"" class=""tab-btn"" data-filter=""image"">画像切れ (" & brokenImages.ToString("N0") & ")</button>")
            sb.AppendLine("      <button type=""button"" class=""tab-btn"" data-filter=""redirect"">リダイレクト (" & redirects.ToString("N0") & ")</button>")
            sb.AppendLine("      <button type=""button"" class=""tab-btn"" data-filter=""mixed"">Mixed Content (" & mixedContents.ToString("N0") & ")</button>")
            sb.AppendLine("      <button type=""button"" class=""tab-btn"" data-filter=""all"">全チェック結果 (" & items.Count.ToString("N0") & ")</button>")
            sb.AppendLine("    </div>")
            ' The script matches the query against each row's whole text content, so text in any
            ' visible cell can match.
            sb.AppendLine("    <input type=""search"" id=""searchInput"" class=""search-box"" placeholder=""URL・発生元・詳細原因で絞り込み..."">")
            sb.AppendLine("  </div>")

            sb.AppendLine("  <div class=""table-wrap"">")
            sb.AppendLine("    <table id=""resultTable"">")
            sb.AppendLine("      <thead>")
            sb.AppendLine("        <tr>")
            ' Eight header cells here; each row in the loop below must append exactly eight td
            ' cells in the same order.
            sb.AppendLine("          <th>状態</th><th>HTTP</th><th>種別</th><th class=""col-url"">リンク先URL</th><th class=""col-url"">発生元ページURL</th><th>リンクテキスト / 属性</th><th class=""col-reason"">詳細原因</th><th>応答(ms)</th>")
            sb.AppendLine("        </tr>")
            sb.AppendLine("      </thead>")
            sb.AppendLine("      <tbody>")

            For Each item In items
                ' IsError takes priority over IsRedirect, so an item flagged as both is coloured
                ' and badged as an error.
                Dim rowClass As String = If(item.IsError, "row-error", If(item.IsRedirect, "row-redirect", "row-ok"))
                Dim badgeClass As String = If(item.IsError, "badge-err", If(item.IsRedirect, "badge-warn", "badge-ok"))
                ' Unlike the single row colour, an item can carry several flags; an error that is
                ' also a broken image gets "error image" and appears under both tabs, while an
                ' item with no flags shows only under all.
                Dim flags As New List(Of String)
                If item.IsError Then flags.Add("error")
                If item.IsImageBroken Then flags.Add("image")
                If item.IsRedirect Then flags.Add("redirect")
                If item.IsMixedContent Then flags.Add("mixed")
                ' The flag words are fixed literals, so the data-flags attribute needs no
                ' escaping.
                sb.Append("        <tr class=""" & rowClass & """ data-flags=""" & String.Join(" ", flags) & """>")
                sb.Append("<td><span class=""badge " & badgeClass & """>" & HtmlEsc(item.StatusLabel) & "</span></td>")
                sb.Append("<td>" & HtmlEsc(item.HttpStatusDisplay) & "</td>")
                sb.Append("<td>" & HtmlEsc(item.CategoryLabel) & "</td>")
                ' RenderClickableUrl does its own escaping, so its result is appended as is rather
                ' than passed through HtmlEsc again.
                sb.Append("<td class=""col-url"">" & RenderClickableUrl(item.TargetUrl) & "</td>")
                sb.Append("<td class=""col-url"">" & RenderClickableUrl(item.SourcePageUrl) & "</td>")
                sb.Append("<td>" & HtmlEsc(item.LinkText) & "</td>")
                sb.Append("<td class=""col-reason"">" & HtmlEsc(item.DetailReason) & "</td>")
                sb.Append("<td>" & item.ResponseTimeMs.ToString() & "</td>")
                sb.AppendLine("</tr>")
            Next

            sb.AppendLine("      </tbody>")
            sb.AppendLine("    </table>")
            sb.AppendLine("  </div>")

            sb.AppendLine("  <footer>")
            sb.AppendLine("    提供：<a href=""https://www.site-builder.example/"" target=""_blank"" rel=""noopener"">HP作成ソフト WELDALIA（https://www.site-builder.example/）</a>")
            sb.AppendLine("  </footer>")

            sb.AppendLine("</div>")
            sb.AppendLine("<script>")
            sb.AppendLine("(function(){")
            ' The starting filter is fixed at export time: 'error' when at least one item is an
            ' error, otherwise 'all', so a report without errors does not open on an empty table.
            sb.AppendLine("  var activeFilter = " & If(errorCount > 0, "'error'", "'all'") & ";")
            sb.AppendLine("  var buttons = document.querySelectorAll('.tab-btn');")
            ' Rows are collected once at load; the table never changes afterwards, so this list
            ' stays valid.
            sb.AppendLine("  var rows = document.querySelectorAll('#resultTable tbody tr');")
            sb.AppendLine("  var searchInput = document.getElementById('searchInput');")
            sb.AppendLine("  function setActiveBtn(){ buttons.forEach(function(b){ b.classList.toggle('active', b.dataset.filter === activeFilter); }); }")
            sb.AppendLine("  function applyFilter(){")
            ' The query is trimmed and lower-cased, and the row text is lower-cased too, so
            ' matching ignores case; an empty query matches every row.
            sb.AppendLine("    var q = (searchInput.value || '').trim().toLowerCase();")
            sb.AppendLine("    rows.forEach(function(r){")
            ' Splitting on single spaces mirrors the String.Join(" ", flags) used for the
            ' attribute; an empty attribute yields [''], which matches no tab except all.
            sb.AppendLine("      var flags = (r.dataset.flags || '').split(' ');")
            sb.AppendLine("      var matchTab = (activeFilter === 'all') || (flags.indexOf(activeFilter) !== -1);")
            sb.AppendLine("      var matchText = !q || (r.textContent.toLowerCase().indexOf(q) !== -1);")
            ' A row stays visible only when it passes both the tab test and the text test; the
            ' empty string hands display back to the stylesheet.
            sb.AppendLine("      r.style.display = (matchTab && matchText) ? '' : 'none';")
            sb.AppendLine("    });")
            sb.AppendLine("  }")
            ' Clicking a tab changes activeFilter, re-highlights the buttons and re-filters,
            ' keeping whatever text is in the search box.
            sb.AppendLine("  buttons.forEach(function(btn){ btn.addEventListener('click', function(){ activeFilter = btn.dataset.filter; setActiveBtn(); applyFilter(); }); });")
            sb.AppendLine("  searchInput.addEventListener('input', applyFilter);")
            ' This first call applies the starting filter, so rows outside it are hidden as soon
            ' as the page loads.
            sb.AppendLine("  setActiveBtn(); applyFilter();")
            sb.AppendLine("})();")
            sb.AppendLine("</script>")
            sb.AppendLine("</body>")
            sb.AppendLine("</html>")

            ' Unlike the CSV, the HTML is written without a BOM; the meta charset tag declares
            ' UTF-8 instead. WriteAllText replaces any existing file.
            Dim encoding As New UTF8Encoding(encoderShouldEmitUTF8Identifier:=False)
            File.WriteAllText(filePath, sb.ToString(), encoding)
        End Sub

        ''' <summary>
        ''' CSVセルのエスケープ処理（ダブルクォート囲い・内部の改行除去）
        ''' </summary>
        Private Shared Function CsvEscape(value As String) As String
            ' Nothing and the empty string both become an empty quoted cell.
            If String.IsNullOrEmpty(value) Then
                Return """"""
            End If
            ' CRLF is replaced first so that a Windows line break becomes one space rather than
            ' two; for example "a" & vbCrLf & "b" becomes "a b".
            Dim sanitized As String = value.Replace(vbCrLf, " ").Replace(vbLf, " ").Replace(vbCr, " ")
            ' Every cell is quoted and inner quotes are doubled, so He said "hi" becomes "He said
            ' ""hi""" and commas inside a value need no further handling.
            Return """" & sanitized.Replace("""", """""") & """"
        End Function

        ''' <summary>
        ''' 外部由来の値（URL・HTML属性等）のCSV出力用エスケープ処理。
        ''' 先頭が「= + - @ タブ」の値はスプレッドシートの数式として解釈されるため、
        ''' CSV出力時にのみ先頭にシングルクォートを付与する。
        ''' </summary>
        Private Shared Function CsvEscapeExternal(value As String) As String
            ' Only the first character is examined; for example "=SUM(A1)" becomes "'=SUM(A1)" and
            ' "-abc" becomes "'-abc" before the usual quoting, and the apostrophe remains in the
            ' file text.
            If Not String.IsNullOrEmpty(value) Then
                Select Case value(0)
                    Case "="c, "+"c, "-"c, "@"c, ControlChars.Tab
                        value = "'" & value
                End Select
            End If
            Return CsvEscape(value)
        End Function

        ''' <summary>
        ''' HTML特殊文字のエスケープ（XSS防御・属性値埋め込み対策）
        ''' </summary>
        Private Shared Function HtmlEsc(value As String) As String
            ' Nothing is turned into an empty string first; HtmlEncode escapes <, >, & and double
            ' quotes, which makes the result usable both as element text and inside double-quoted
            ' attributes.
            Return System.Web.HttpUtility.HtmlEncode(If(value, String.Empty))
        End Function

        ''' <summary>
        ''' http/https スキームのURLのみを安全なアンカーリンクとして出力する。
        ''' それ以外のスキーム（javascript:/data:/vbscript:/file: など属性で発生し得るもの）は
        ''' プレーンテキストとしてのみ扱い、クリック可能化しない（スクリプトインジェクション防御）。
        ''' </summary>
        Private Shared Function RenderClickableUrl(url As String) As String
            ' A blank or whitespace-only URL leaves the cell empty.
            If String.IsNullOrWhiteSpace(url) Then
                Return String.Empty
            End If
            If url.StartsWith("http://", StringComparison.OrdinalIgnoreCase) OrElse
               url.StartsWith("https://", StringComparison.OrdinalIgnoreCase) Then
                ' The value is escaped once and reused for both the href and the visible text.
                Dim escaped As String = HtmlEsc(url)
                Return "<a href=""" & escaped & """ target=""_blank"" rel=""noopener"">" & escaped & "</a>"
            End If
            Return HtmlEsc(url)
        End Function

        ''' <summary>
        ''' 所要時間を「mm:ss」または「hh:mm:ss」形式の文字列にする
        ''' </summary>
        Private Shared Function FormatElapsed(elapsed As TimeSpan) As String
            ' TotalHours is floored so durations past a day keep counting, for example 26 h 5 m 3
            ' s gives "26:05:03"; under an hour, 125 seconds gives "02:05".
            If elapsed.TotalHours >= 1 Then
                Return String.Format("{0:00}:{1:00}:{2:00}", CInt(Math.Floor(elapsed.TotalHours)), elapsed.Minutes, elapsed.Seconds)
            End If
            Return String.Format("{0:00}:{1:00}", elapsed.Minutes, elapsed.Seconds)
        End Function

    End Class

End Namespace
