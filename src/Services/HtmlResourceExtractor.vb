' Turns fetched page bytes into text and pulls out every link, image, stylesheet and script
' reference to crawl or check. DecodeHtmlBytes picks an encoding from a UTF-8 BOM, then the
' Content-Type charset, then a meta charset in the first 4 KB, and falls back to UTF-8. Extract
' parses the text with HtmlAgilityPack, applies the first http(s) base href and collects id/name
' anchors. It then passes each attribute value to AddResolvedReference, which resolves it through
' UrlNormalizer, classifies links and merges duplicates by counting occurrences.
' ExtractAnchorIdsOnly runs only the anchor collection.
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions
Imports HtmlAgilityPack
Imports SiteLinkChecker.Models

Namespace Services

''' <summary>
''' HTML から自動巡回とリンク検査の対象になるリソースを抽出する
''' </summary>
Public NotInheritable Class HtmlResourceExtractor

    ''' <summary>
    ''' HtmlAgilityPack がネストし得るタグの深さの上限（これを超えるとパース例外になる）
    ''' </summary>
    Private Const MaxNestedTags As Integer = 1000

    ''' <summary>
    ''' Catches both meta charset="x" and meta content="text/html; charset=x". The lazy [^&gt;]*?
    ''' cannot cross a &gt;, so the match stays inside one tag. The name is captured as letters,
    ''' digits, underscore and hyphen.
    ''' </summary>
    Private Shared ReadOnly MetaCharsetRegex As New Regex("<meta\b[^>]*?\bcharset\s*=\s*[""']?\s*([a-zA-Z0-9_\-]+)",
                                                          RegexOptions.IgnoreCase Or RegexOptions.Compiled)

    ''' <summary>
    ''' Applied to the Content-Type header value, so text/html; charset="Shift_JIS" captures
    ''' Shift_JIS.
    ''' </summary>
    Private Shared ReadOnly HeaderCharsetRegex As New Regex("charset\s*=\s*[""']?([a-zA-Z0-9_\-]+)",
                                                            RegexOptions.IgnoreCase Or RegexOptions.Compiled)

    ''' <summary>
    ''' Used by CleanDisplayText to collapse every whitespace run, including line breaks, into one
    ''' space.
    ''' </summary>
    Private Shared ReadOnly WhitespaceRegex As New Regex("\s+", RegexOptions.Compiled)

    ''' <summary>
    ''' Only shared members exist, so no instance is ever created.
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>
    ''' 取得したバイト列から文字コードを推定して HTML 文字列へデコードする
    ''' </summary>
    Public Shared Function DecodeHtmlBytes(rawBytes As Byte(), contentTypeHeader As String) As String

        ' Nothing and zero-length input both give an empty string before any encoding check.
        If rawBytes Is Nothing OrElse rawBytes.Length = 0 Then
            Return String.Empty
        End If

        '=== BOM 付き UTF-8 ===
        If rawBytes.Length >= 3 AndAlso rawBytes(0) = &HEF AndAlso rawBytes(1) = &HBB AndAlso rawBytes(2) = &HBF Then
            ' The BOM outranks any declared charset. The three BOM bytes are skipped, so the text
            ' does not begin with U+FEFF.
            Return Encoding.UTF8.GetString(rawBytes, 3, rawBytes.Length - 3)
        End If

        '=== HTTP ヘッダーの charset ===
        Dim detectedEncoding = TryExtractEncoding(contentTypeHeader, HeaderCharsetRegex)
        ' A header charset beats the meta tag. An unknown or missing name yields Nothing, and the
        ' meta tag is tried instead.
        If detectedEncoding IsNot Nothing Then
            Return detectedEncoding.GetString(rawBytes)
        End If

        '=== 本文（先頭 4KB）の meta charset タグ ===
        Dim sniffLength = Math.Min(rawBytes.Length, 4096)
        ' ASCII decoding is enough for the sniff because tag syntax and charset names are ASCII.
        ' Other bytes turn into '?' and cannot form a false match.
        Dim headHtml = Encoding.ASCII.GetString(rawBytes, 0, sniffLength)
        detectedEncoding = TryExtractEncoding(headHtml, MetaCharsetRegex)
        If detectedEncoding IsNot Nothing Then
            Return detectedEncoding.GetString(rawBytes)
        End If

        ' No charset was found, so UTF-8 is assumed, and invalid byte sequences come out as
        ' replacement characters.
        Return Encoding.UTF8.GetString(rawBytes)

    End Function

    Private Shared Function TryExtractEncoding(source As String, pattern As Regex) As Encoding

        If String.IsNullOrWhiteSpace(source) Then
            Return Nothing
        End If

        Dim charsetMatch = pattern.Match(source)
        ' Both regexes define one capture group, so a successful match has two groups; the count
        ' check only guards against a pattern without one.
        If Not charsetMatch.Success OrElse charsetMatch.Groups.Count < 2 Then
            Return Nothing
        End If

        ' Common aliases utf8, sjis and x-sjis are mapped to utf-8 and shift_jis before the
        ' lookup.
        Dim name = charsetMatch.Groups(1).Value.Trim()

        If String.Equals(name, "utf8", StringComparison.OrdinalIgnoreCase) Then
            name = "utf-8"
        ElseIf String.Equals(name, "sjis", StringComparison.OrdinalIgnoreCase) _
            OrElse String.Equals(name, "x-sjis", StringComparison.OrdinalIgnoreCase) Then
            name = "shift_jis"
        End If

        ' GetEncoding throws for a name the runtime does not know. The catch turns that into
        ' Nothing, so the caller moves on to the next source.
        Try
            Return Encoding.GetEncoding(name)
        Catch
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' HTML 文字列から検査対象のリソースを抽出する
    ''' </summary>
    Public Shared Function Extract(html As String, pageUri As Uri, siteStartUri As Uri) As ExtractedPageData

        ' The page URI is the base from the start, so even the early returns below give a usable
        ' EffectiveBaseUri.
        Dim page As New ExtractedPageData With {.EffectiveBaseUri = pageUri}

        ' Blank HTML or a missing page URI yields no references, no anchors and no
        ' ParseErrorMessage.
        If String.IsNullOrWhiteSpace(html) OrElse pageUri Is Nothing Then
            Return page
        End If

        Dim doc As New HtmlDocument With {
            .OptionFixNestedTags = True,
            .OptionMaxNestedChildNodes = MaxNestedTags
        }
        ' A parse failure is reported through ParseErrorMessage instead of being thrown.
        Try
            doc.LoadHtml(html)
        Catch ex As Exception
            page.ParseErrorMessage = "HTMLの入れ子が深すぎる（" & MaxNestedTags.ToString("N0") &
                "段を超える）などの理由でページを解析できなかったため、このページ内のリンク・画像は検査していません。" &
                "閉じタグの書き忘れがないかご確認ください。（詳細：" & ex.Message & "）"
            ' References and AnchorIds stay empty for this page, and EffectiveBaseUri remains the
            ' page URI.
            Return page
        End Try

        '=== <base href> は最初の 1 つだけ適用 ===
        Dim baseNode = doc.DocumentNode.SelectSingleNode("//base[@href]")
        ' The base href is resolved against the page URI, so on a page at /a/b.html a base of
        ' /docs/ gives /docs/ on the same host. Results with non-http(s) schemes are ignored, and
        ' the page URI stays the base.
        If baseNode IsNot Nothing Then
            Dim baseHrefRaw = baseNode.GetAttributeValue("href", String.Empty).Trim()
            Dim candidateBase As Uri = Nothing
            If Not String.IsNullOrEmpty(baseHrefRaw) AndAlso Uri.TryCreate(pageUri, baseHrefRaw, candidateBase) Then
                If String.Equals(candidateBase.Scheme, Uri.UriSchemeHttp, StringComparison.OrdinalIgnoreCase) _
                    OrElse String.Equals(candidateBase.Scheme, Uri.UriSchemeHttps, StringComparison.OrdinalIgnoreCase) Then
                    page.EffectiveBaseUri = candidateBase
                End If
            End If
        End If

        '=== id / name 属性の収集（内部アンカーのリンク切れ検査用）===
        CollectAnchorIds(doc, page.AnchorIds)

        '=== 参照の抽出（重複は統合する）===
        Dim dedup As New Dictionary(Of String, ExtractedResourceReference)(StringComparer.Ordinal)

        '-- <a href> ---------------------------------------------
        Dim anchorNodes = doc.DocumentNode.SelectNodes("//a[@href]")
        ' HtmlAgilityPack's SelectNodes returns Nothing rather than an empty collection when
        ' nothing matches, hence the check before each loop.
        If anchorNodes IsNot Nothing Then
            For Each node In anchorNodes
                ' Every href is passed as InternalLink and narrowed to Anchor or ExternalLink in
                ' AddResolvedReference. Anchors are the only references not flagged as embedded
                ' subresources.
                Dim rawHref = node.GetAttributeValue("href", String.Empty)
                Dim linkText = ExtractAnchorDisplayText(node)
                AddResolvedReference(page.EffectiveBaseUri, siteStartUri, rawHref, ResourceCategory.InternalLink,
                                     linkText, "<a href>", False, dedup, page.References)
            Next
        End If

        '-- <img src>, <img srcset> など --------------------------
        Dim imgNodes = doc.DocumentNode.SelectNodes("//img")
        If imgNodes IsNot Nothing Then
            For Each node In imgNodes
                Dim altText = CleanDisplayText(node.GetAttributeValue("alt", String.Empty))
                ' The alt text, or a placeholder when alt is blank, labels every URL from this
                ' img. The attribute name is appended so the report shows which attribute held the
                ' URL.
                Dim imageLabel = If(String.IsNullOrEmpty(altText), "(altなし)", "alt: " & altText)

                ' The plain src and each lazy-loading attribute are read independently. When they
                ' name the same URL, the dedup key merges them into one reference with a higher
                ' count.
                For Each attributeName In {"src", "data-src", "data-lazy-src", "data-original"}
                    Dim attrValue = node.GetAttributeValue(attributeName, String.Empty)
                    If Not String.IsNullOrWhiteSpace(attrValue) Then
                        AddResolvedReference(page.EffectiveBaseUri, siteStartUri, attrValue, ResourceCategory.Image,
                                             imageLabel & " [" & attributeName & "]",
                                             "<img " & attributeName & ">", True, dedup, page.References)
                    End If
                Next

                ' Each candidate URL in srcset and data-srcset becomes its own reference, with
                ' descriptors dropped by ParseSrcSetUrls.
                For Each attributeName In {"srcset", "data-srcset"}
                    Dim srcSetValue = node.GetAttributeValue(attributeName, String.Empty)
                    If Not String.IsNullOrWhiteSpace(srcSetValue) Then
                        For Each srcSetUrl In ParseSrcSetUrls(srcSetValue)
                            AddResolvedReference(page.EffectiveBaseUri, siteStartUri, srcSetUrl, ResourceCategory.Image,
                                                 imageLabel & " [" & attributeName & "]",
                                                 "<img " & attributeName & ">", True, dedup, page.References)
                        Next
                    End If
                Next
            Next
        End If

        '-- <picture> / <source> ------------------------------------
        Dim sourceNodes = doc.DocumentNode.SelectNodes("//picture//source")
        ' The XPath reads only source elements nested in picture, so source under video or audio
        ' is not collected.
        If sourceNodes IsNot Nothing Then
            For Each node In sourceNodes
                Dim srcSet = node.GetAttributeValue("srcset", String.Empty)
                If Not String.IsNullOrWhiteSpace(srcSet) Then
                    For Each srcSetUrl In ParseSrcSetUrls(srcSet)
                        AddResolvedReference(page.EffectiveBaseUri, siteStartUri, srcSetUrl, ResourceCategory.Image,
                                             "<picture><source srcset>", "<source srcset>", True, dedup, page.References)
                    Next
                End If

                Dim srcValue = node.GetAttributeValue("src", String.Empty)
                If Not String.IsNullOrWhiteSpace(srcValue) Then
                    AddResolvedReference(page.EffectiveBaseUri, siteStartUri, srcValue, ResourceCategory.Image,
                                         "<picture><source src>", "<source src>", True, dedup, page.References)
                End If
            Next
        End If

        '-- <link> --------------------------------
        Dim linkNodes = doc.DocumentNode.SelectNodes("//link[@href]")
        If linkNodes IsNot Nothing Then
            For Each node In linkNodes
                ' rel and as are trimmed and lowercased, so the tests below are case-insensitive.
                Dim rel = node.GetAttributeValue("rel", String.Empty).Trim().ToLowerInvariant()
                Dim asAttr = node.GetAttributeValue("as", String.Empty).Trim().ToLowerInvariant()
                Dim href = node.GetAttributeValue("href", String.Empty)

                ' The tests are substring checks tried in order. So "alternate stylesheet" counts
                ' as a stylesheet, and "apple-touch-icon" or "shortcut icon" count as icons.
                ' Preload with any other as value, and rel values such as canonical, add nothing.
                If rel.Contains("stylesheet") Then
                    AddResolvedReference(page.EffectiveBaseUri, siteStartUri, href, ResourceCategory.Stylesheet,
                                         "<link rel=""stylesheet"">", "<link rel=stylesheet>", True, dedup, page.References)

                ElseIf rel.Contains("preload") Then
                    If asAttr = "style" Then
                        AddResolvedReference(page.EffectiveBaseUri, siteStartUri, href, ResourceCategory.Stylesheet,
                                             "<link rel=""preload"" as=""style"">", "<link preload style>", True, dedup, page.References)
                    ElseIf asAttr = "script" Then
                        AddResolvedReference(page.EffectiveBaseUri, siteStartUri, href, ResourceCategory.Script,
                                             "<link rel=""preload"" as=""script"">", "<link preload script>", True, dedup, page.References)
                    ElseIf asAttr = "image" Then
                        AddResolvedReference(page.EffectiveBaseUri, siteStartUri, href, ResourceCategory.Image,
                                             "<link rel=""preload"" as=""image"">", "<link preload image>", True, dedup, page.References)
                    End If

                ElseIf rel.Contains("icon") Then
                    ' The actual rel value goes into the link text, telling icon variants apart in
                    ' the report.
                    AddResolvedReference(page.EffectiveBaseUri, siteStartUri, href, ResourceCategory.Image,
                                         "<link rel=""" & rel & """>", "<link icon>", True, dedup, page.References)
                End If
            Next
        End If

        '-- <script src> -------------------------------------------
        Dim scriptNodes = doc.DocumentNode.SelectNodes("//script[@src]")
        ' Only external scripts are collected; inline script bodies have no src and are not
        ' matched.
        If scriptNodes IsNot Nothing Then
            For Each node In scriptNodes
                Dim src = node.GetAttributeValue("src", String.Empty)
                AddResolvedReference(page.EffectiveBaseUri, siteStartUri, src, ResourceCategory.Script,
                                      "<script src>", "<script src>", True, dedup, page.References)
            Next
        End If

        ' References are in first-seen order: anchors, images, picture sources, link tags, then
        ' scripts.
        Return page

    End Function

    ''' <summary>
    ''' HTML 文字列から、アンカー検査用の識別子（id / name）のみを抽出する
    ''' </summary>
    Public Shared Function ExtractAnchorIdsOnly(html As String) As HashSet(Of String)

        ' Ordinal comparison matches CollectAnchorIds, where fragments are case-sensitive.
        Dim result As New HashSet(Of String)(StringComparer.Ordinal)
        If String.IsNullOrWhiteSpace(html) Then
            Return result
        End If

        ' Unlike Extract, OptionFixNestedTags is not set here, but the nesting limit still
        ' applies.
        Dim doc As New HtmlDocument With {
            .OptionMaxNestedChildNodes = MaxNestedTags
        }
        Try
            doc.LoadHtml(html)
        Catch
            ' A parse failure returns Nothing, while blank input returns an empty set, so the two
            ' outcomes stay distinguishable.
            Return Nothing
        End Try

        CollectAnchorIds(doc, result)
        Return result

    End Function

    Private Shared Sub CollectAnchorIds(doc As HtmlDocument, targetSet As HashSet(Of String))

        ' Ids come from any element, names only from a elements. Values are HTML-decoded and
        ' trimmed, so id="a&amp;b" matches the fragment a&b; comparison is ordinal and
        ' case-sensitive.
        Dim idNodes = doc.DocumentNode.SelectNodes("//*[@id]")
        If idNodes IsNot Nothing Then
            For Each node In idNodes
                Dim idValue = WebUtility.HtmlDecode(node.GetAttributeValue("id", String.Empty)).Trim()
                If idValue.Length > 0 Then
                    ' HashSet.Add ignores repeats, so duplicate ids on a page add nothing.
                    targetSet.Add(idValue)
                End If
            Next
        End If

        Dim nameNodes = doc.DocumentNode.SelectNodes("//a[@name]")
        If nameNodes IsNot Nothing Then
            For Each node In nameNodes
                Dim nameValue = WebUtility.HtmlDecode(node.GetAttributeValue("name", String.Empty)).Trim()
                If nameValue.Length > 0 Then
                    targetSet.Add(nameValue)
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' 生の属性値を絶対 URL に解決し、重複排除しつつ参照一覧へ追加する
    ''' </summary>
    Private Shared Sub AddResolvedReference(baseUri As Uri,
                                            siteStartUri As Uri,
                                            rawReference As String,
                                            baseCategory As ResourceCategory,
                                            linkText As String,
                                            tagDescription As String,
                                            isEmbeddedSubResource As Boolean,
                                            dedupMap As Dictionary(Of String, ExtractedResourceReference),
                                            references As List(Of ExtractedResourceReference))

        Dim normalizedUrl As String = String.Empty
        Dim resolvedUri As Uri = Nothing
        Dim fragment As String = String.Empty
        Dim isFragmentOnly As Boolean = False

        ' When resolution fails, the reference is dropped and leaves no record at all.
        If Not UrlNormalizer.TryResolveReference(baseUri, rawReference,
                                                  normalizedUrl, resolvedUri,
                                                  fragment, isFragmentOnly) Then
            Return
        End If

        '=== <a href> の区分（内部リンク・外部リンク・アンカー）を判定 ===
        Dim category = baseCategory
        ' Only link references are reclassified. A fragment-only href such as #top is always an
        ' Anchor. Otherwise the resolved host is compared with the site's start URI, not the
        ' current page, to decide between external and internal.
        If baseCategory = ResourceCategory.InternalLink Then
            If isFragmentOnly Then
                category = ResourceCategory.Anchor
            ElseIf Not UrlNormalizer.IsSameDomain(siteStartUri, resolvedUri) Then
                category = ResourceCategory.ExternalLink
            Else
                category = ResourceCategory.InternalLink
            End If
        End If

        '=== 重複統合は区分・正規化 URL・フラグメントをキーにする ===
        Dim dedupKey = CInt(category).ToString() & "|" & normalizedUrl & "#" & fragment
        Dim existing As ExtractedResourceReference = Nothing
        If dedupMap.TryGetValue(dedupKey, existing) Then
            ' The first occurrence keeps its link text and tag description; later ones only raise
            ' the count.
            existing.OccurrenceCount += 1
            Return
        End If

        Dim reference As New ExtractedResourceReference With {
            .Category = category,
            .RawAttributeValue = rawReference.Trim(),
            .NormalizedUrlWithoutFragment = normalizedUrl,
            .ResolvedUri = resolvedUri,
            .Fragment = fragment,
            .IsFragmentOnly = isFragmentOnly,
            .LinkText = linkText,
            .TagDescription = tagDescription,
            .IsEmbeddedSubResource = isEmbeddedSubResource,
            .OccurrenceCount = 1
        }
        ' The map and the list share the same object, so count increments through the map show in
        ' the returned list.
        dedupMap(dedupKey) = reference
        references.Add(reference)

    End Sub

    ''' <summary>
    ''' srcset 属性値（W ディスクリプタ形式）から URL 部分のみを抽出する
    ''' </summary>
    Public Shared Function ParseSrcSetUrls(srcset As String) As List(Of String)

        Dim result As New List(Of String)
        If String.IsNullOrWhiteSpace(srcset) Then
            Return result
        End If

        '=== 属性値の HTML 実体参照を解決してから URL 候補を読み取る
        Dim source = WebUtility.HtmlDecode(srcset).Trim()
        Dim index = 0
        Dim length = source.Length

        ' Each pass skips separators, reads one URL up to whitespace, then skips its descriptor up
        ' to the next comma. For example, "a.jpg 480w, b.jpg 800w" gives a.jpg and b.jpg.
        Do While index < length
            '=== 空白とコンマを読み飛ばして URL 候補を読み取る ===
            Do While index < length AndAlso (Char.IsWhiteSpace(source(index)) OrElse source(index) = ","c)
                index += 1
            Loop
            If index >= length Then Exit Do

            Dim urlStart = index
            Do While index < length AndAlso Not Char.IsWhiteSpace(source(index))
                index += 1
            Loop
            Dim urlText = source.Substring(urlStart, index - urlStart)

            '=== W ディスクリプタなしでコンマで連結されている形式に対応 ===
            Dim endsWithComma = False
            ' In "a.jpg, b.jpg" the first token is "a.jpg,", so the comma is trimmed and marks the
            ' candidate as already closed.
            If urlText.EndsWith(",", StringComparison.Ordinal) Then
                urlText = urlText.TrimEnd(","c)
                endsWithComma = True
            End If
            If Not String.IsNullOrWhiteSpace(urlText) Then
                result.Add(urlText)
            End If
            ' Without this flag, the descriptor skip would run past b.jpg to the next comma and
            ' lose it.
            If Not endsWithComma Then
                Do While index < length AndAlso source(index) <> ","c
                    index += 1
                Loop
                If index < length AndAlso source(index) = ","c Then
                    index += 1
                End If
            End If
        Loop

        Return result

    End Function

    ''' <summary>
    ''' リンクのテキストとして表示する内容を返す（アイコンリンク・画像リンク等に配慮）
    ''' </summary>
    Private Shared Function ExtractAnchorDisplayText(anchorNode As HtmlNode) As String

        '=== リンク内のテキスト ===
        Dim innerText = CleanDisplayText(anchorNode.InnerText)
        ' Fallback order is inner text, the alt of the first img with an alt, aria-label, title,
        ' then a placeholder. Each is truncated to 120 characters.
        If Not String.IsNullOrEmpty(innerText) Then
            Return TruncateText(innerText, 120)
        End If

        '=== 子孫要素の画像代替テキスト ===
        Dim imageNode = anchorNode.SelectSingleNode(".//img[@alt]")
        ' Only the first img carrying alt is looked at. If its alt is blank after cleaning,
        ' aria-label is tried next.
        If imageNode IsNot Nothing Then
            Dim alt = CleanDisplayText(imageNode.GetAttributeValue("alt", String.Empty))
            If Not String.IsNullOrEmpty(alt) Then
                Return TruncateText("[画像リンク] " & alt, 120)
            End If
        End If

        Dim ariaLabel = CleanDisplayText(anchorNode.GetAttributeValue("aria-label", String.Empty))
        If Not String.IsNullOrEmpty(ariaLabel) Then
            Return TruncateText("[aria-label] " & ariaLabel, 120)
        End If

        Dim titleAttr = CleanDisplayText(anchorNode.GetAttributeValue("title", String.Empty))
        If Not String.IsNullOrEmpty(titleAttr) Then
            Return TruncateText("[title] " & titleAttr, 120)
        End If

        Return "(テキストなし)"

    End Function

    Private Shared Function CleanDisplayText(raw As String) As String

        If String.IsNullOrWhiteSpace(raw) Then
            Return String.Empty
        End If

        ' Entities are decoded before whitespace is collapsed, so "Read\n   more&nbsp;»" becomes
        ' "Read more »" because .NET \s also matches the no-break space.
        Dim decoded = WebUtility.HtmlDecode(raw)
        Return WhitespaceRegex.Replace(decoded, " ").Trim()

    End Function

    ''' <summary>
    ''' Length counts UTF-16 units, so a 121-character text becomes its first 120 characters plus
    ''' "…", 121 in total, while text of 120 or fewer is returned unchanged.
    ''' </summary>
    Private Shared Function TruncateText(text As String, maxLength As Integer) As String

        If String.IsNullOrEmpty(text) OrElse text.Length <= maxLength Then
            Return text
        End If
        Return text.Substring(0, maxLength) & "…"

    End Function

End Class

End Namespace
