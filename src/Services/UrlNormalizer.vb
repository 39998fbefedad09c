' Turns user input and HTML attribute values into absolute http/https URIs plus a canonical
' fragment-free string used to compare them, and answers filtering questions about URLs.
' TryCreateStartUri validates the start URL typed by the user. TryResolveReference resolves each
' reference against a base URI and splits off the fragment through StripFragment and
' NormalizeWithoutFragment; BuildDisplayUrl joins the two parts again. The remaining predicates
' are independent and share only the two read-only tables.
Imports System.Text.RegularExpressions
Imports System.Net

Namespace Services
    ''' <summary>
    ''' URL検査仕様に従って正規化を行うユーティリティクラス
    ''' </summary>
    Public NotInheritable Class UrlNormalizer
        Private Sub New()
        End Sub

        ''' <summary>
        ''' Each entry includes its colon and is matched case-insensitively as a prefix, after
        ''' fragment-only references have already been handled.
        ''' </summary>
        Private Shared ReadOnly IgnoredSchemes As String() = {"mailto:", "tel:", "javascript:", "data:", "blob:", "about:", "sms:", "fax:", "skype:", "callto:", "vbscript:"}
        ''' <summary>
        ''' Entries include the leading dot and are compared case-insensitively against the final
        ''' extension of the last path segment.
        ''' </summary>
        Private Shared ReadOnly NonHtmlExtensions As HashSet(Of String) = New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
        ".jpg", ".jpeg", ".png", ".gif", ".webp", ".avif", ".bmp", ".svg", ".ico", ".tif", ".tiff",
        ".css", ".js", ".mjs", ".map", ".json", ".xml", ".rss", ".atom", ".txt", ".csv", ".pdf",
        ".zip", ".gz", ".tar", ".rar", ".7z", ".lzh", ".mp4", ".webm", ".mov", ".avi", ".wmv", ".m4v",
        ".mp3", ".wav", ".ogg", ".m4a", ".flac", ".woff", ".woff2", ".ttf", ".otf", ".eot",
        ".doc", ".docx", ".xls", ".xlsx", ".ppt", ".pptx", ".exe", ".msi", ".dmg", ".apk"
    }

        ''' <summary>
        ''' The outputs are reset first; on failure resultUri stays Nothing and errorMessage holds a
        ''' user-facing message.
        ''' </summary>
        Public Shared Function TryCreateStartUri(rawInput As String, ByRef resultUri As Uri, ByRef errorMessage As String) As Boolean
            resultUri = Nothing
            errorMessage = String.Empty

            If String.IsNullOrWhiteSpace(rawInput) Then
                errorMessage = "検査を開始する起点URLを入力してください。"
                Return False
            End If

            Dim trimmed = rawInput.Trim()
            If Not trimmed.StartsWith("http://", StringComparison.OrdinalIgnoreCase) AndAlso Not trimmed.StartsWith("https://", StringComparison.OrdinalIgnoreCase) Then
                If trimmed.Contains("://") Then
                    errorMessage = "起点URLは http:// または https:// で始まるURLを指定してください。"
                    Return False
                Else
                    trimmed = "https://" & trimmed
                End If
            End If

            Dim parsed As Uri = Nothing
            If Not Uri.TryCreate(trimmed, UriKind.Absolute, parsed) Then
                errorMessage = "URLの形式が正しくありません。例：https://example.com/"
                Return False
            End If

            If Not String.Equals(parsed.Scheme, Uri.UriSchemeHttp, StringComparison.OrdinalIgnoreCase) AndAlso
               Not String.Equals(parsed.Scheme, Uri.UriSchemeHttps, StringComparison.OrdinalIgnoreCase) Then
                errorMessage = "起点URLは http:// または https:// のみ対応しています。"
                Return False
            End If

            If String.IsNullOrWhiteSpace(parsed.Host) Then
                errorMessage = "ホスト名が含まれていません。正しいURLを入力してください。"
                Return False
            End If

            resultUri = parsed
            Return True
        End Function

        ''' <summary>
        ''' The outputs are reset first. The method returns False for a missing base, a blank or
        ''' whitespace-only reference, an ignored scheme, an unparsable value or a non-http(s)
        ''' result.
        ''' </summary>
        Public Shared Function TryResolveReference(baseUri As Uri,
                                                   rawReference As String,
                                                   ByRef normalizedUrlWithoutFragment As String,
                                                   ByRef resolvedUri As Uri,
                                                   ByRef fragment As String,
                                                   ByRef isFragmentOnly As Boolean) As Boolean
            normalizedUrlWithoutFragment = String.Empty
            resolvedUri = Nothing
            fragment = String.Empty
            isFragmentOnly = False

            If baseUri Is Nothing OrElse String.IsNullOrWhiteSpace(rawReference) Then
                Return False
            End If

            ' Decoding first turns attribute entities such as "&amp;" into the real characters
            ' before resolving.
            Dim cleaned = WebUtility.HtmlDecode(rawReference).Trim()
            If cleaned.Length = 0 Then
                Return False
            End If

            ' CR, LF and tab are removed anywhere in the value, not only at the ends, so "/a\n/b"
            ' becomes "/a/b".
            cleaned = cleaned.Replace(ControlChars.Cr, String.Empty).Replace(ControlChars.Lf, String.Empty).Replace(ControlChars.Tab, String.Empty).Trim()

            If cleaned.Length = 0 Then
                Return False
            End If

            ' A bare "#" yields an empty fragment. The fragment text is kept exactly as written
            ' after the '#'.
            If cleaned.StartsWith("#", StringComparison.Ordinal) Then
                isFragmentOnly = True
                fragment = cleaned.Substring(1)
                resolvedUri = StripFragment(baseUri)
                normalizedUrlWithoutFragment = NormalizeWithoutFragment(resolvedUri)
                Return True
            End If

            For Each scheme In IgnoredSchemes
                If cleaned.StartsWith(scheme, StringComparison.OrdinalIgnoreCase) Then
                    Return False
                End If
            Next

            Dim candidate As Uri = Nothing
            If Not Uri.TryCreate(baseUri, cleaned, candidate) Then
                Return False
            End If

            If Not candidate.IsAbsoluteUri Then
                Return False
            End If

            If Not String.Equals(candidate.Scheme, Uri.UriSchemeHttp, StringComparison.OrdinalIgnoreCase) AndAlso
           Not String.Equals(candidate.Scheme, Uri.UriSchemeHttps, StringComparison.OrdinalIgnoreCase) Then
                Return False
            End If

            ' Uri.Fragment includes the leading '#', which TrimStart removes.
            If Not String.IsNullOrEmpty(candidate.Fragment) Then
                fragment = candidate.Fragment.TrimStart("#"c)
            End If

            resolvedUri = StripFragment(candidate)
            normalizedUrlWithoutFragment = NormalizeWithoutFragment(resolvedUri)
            Return True
        End Function

        ''' <summary>
        ''' Returns the same instance when there is no fragment; otherwise a new Uri is rebuilt from
        ''' the AbsoluteUri text before the first '#'.
        ''' </summary>
        Public Shared Function StripFragment(uri As Uri) As Uri
            If uri Is Nothing Then
                Return Nothing
            End If

            If String.IsNullOrEmpty(uri.Fragment) Then
                Return uri
            End If

            Dim absolute = uri.AbsoluteUri
            Dim hashIndex = absolute.IndexOf("#"c)
            If hashIndex >= 0 Then
                absolute = absolute.Substring(0, hashIndex)
            End If

            Return New Uri(absolute, UriKind.Absolute)
        End Function

        Public Shared Function NormalizeWithoutFragment(uri As Uri) As String
            If uri Is Nothing Then
                Return String.Empty
            End If

            Dim scheme = uri.Scheme.ToLowerInvariant()
            Dim host = uri.IdnHost.ToLowerInvariant()

            ' IPv6 hosts need brackets so that the port separator stays unambiguous.
            If uri.HostNameType = UriHostNameType.IPv6 AndAlso Not host.StartsWith("[", StringComparison.Ordinal) Then
                host = "[" & host & "]"
            End If

            Dim port = String.Empty
            If Not uri.IsDefaultPort Then
                port = ":" & uri.Port.ToString(Globalization.CultureInfo.InvariantCulture)
            End If

            Dim pathAndQuery = uri.PathAndQuery
            If String.IsNullOrEmpty(pathAndQuery) Then
                pathAndQuery = "/"
            End If

            Return scheme & "://" & host & port & pathAndQuery
        End Function

        ''' <summary>
        ''' includeEmptyHash keeps a trailing "#" when the fragment is empty, so a bare "#"
        ''' reference can still be shown as one.
        ''' </summary>
        Public Shared Function BuildDisplayUrl(normalizedWithoutFragment As String, fragment As String, Optional includeEmptyHash As Boolean = False) As String
            If String.IsNullOrEmpty(fragment) Then
                Return If(includeEmptyHash, normalizedWithoutFragment & "#", normalizedWithoutFragment)
            End If

            Return normalizedWithoutFragment & "#" & fragment
        End Function

        Public Shared Function IsSameDomain(startUri As Uri, targetUri As Uri) As Boolean
            If startUri Is Nothing OrElse targetUri Is Nothing Then
                Return False
            End If

            If Not String.Equals(startUri.IdnHost, targetUri.IdnHost, StringComparison.OrdinalIgnoreCase) Then
                Return False
            End If

            If startUri.IsDefaultPort AndAlso targetUri.IsDefaultPort Then
                Return True
            End If

            Return startUri.Port = targetUri.Port
        End Function

        Public Shared Function IsWwwVariantHost(hostA As String, hostB As String) As Boolean
            If String.IsNullOrWhiteSpace(hostA) OrElse String.IsNullOrWhiteSpace(hostB) Then
                Return False
            End If

            Dim normalizedA = hostA.Trim().TrimEnd("."c).ToLowerInvariant()
            Dim normalizedB = hostB.Trim().TrimEnd("."c).ToLowerInvariant()

            If String.Equals(normalizedA, normalizedB, StringComparison.Ordinal) Then
                Return False
            End If

            Return String.Equals("www." & normalizedA, normalizedB, StringComparison.Ordinal) OrElse
               String.Equals(normalizedA, "www." & normalizedB, StringComparison.Ordinal)
        End Function

        Public Shared Function IsLikelyNonHtmlResource(uri As Uri) As Boolean
            ' A missing URI counts as non-HTML.
            If uri Is Nothing Then
                Return True
            End If

            Dim path = uri.AbsolutePath
            If String.IsNullOrEmpty(path) OrElse path.EndsWith("/", StringComparison.Ordinal) Then
                Return False
            End If

            Dim lastSlashIndex = path.LastIndexOf("/"c)
            Dim lastSegment = If(lastSlashIndex >= 0, path.Substring(lastSlashIndex + 1), path)

            Dim dotIndex = lastSegment.LastIndexOf("."c)
            ' No dot, or a dot only at the start such as ".htaccess", means no extension and so
            ' False.
            If dotIndex <= 0 Then
                Return False
            End If

            ' For example, "/img/photo.JPG" gives ".JPG", which matches; "/a.tar.gz" gives only
            ' ".gz".
            Dim extension = lastSegment.Substring(dotIndex)
            Return NonHtmlExtensions.Contains(extension)
        End Function

        ''' <summary>
        ''' Patterns are tried in order and the first match returns True; blank patterns are
        ''' skipped.
        ''' </summary>
        Public Shared Function IsExcluded(url As String, excludePatterns As IEnumerable(Of String)) As Boolean
            If String.IsNullOrEmpty(url) OrElse excludePatterns Is Nothing Then
                Return False
            End If

            For Each pattern In excludePatterns
                If String.IsNullOrWhiteSpace(pattern) Then Continue For

                Dim p = pattern.Trim()

                ' The text after "regex:" is matched case-insensitively with a 200 ms timeout; an
                ' invalid pattern or a timeout is swallowed and counts as no match.
                If p.StartsWith("regex:", StringComparison.OrdinalIgnoreCase) Then
                    Dim r = p.Substring(6).Trim()
                    If r.Length = 0 Then Continue For
                    Try
                        If Regex.IsMatch(url, r, RegexOptions.IgnoreCase, TimeSpan.FromMilliseconds(200)) Then Return True
                    Catch
                    End Try
                    Continue For
                End If

                If p.Contains("*") Then
                    Dim escaped = Regex.Escape(p)
                    Dim rexp = escaped.Replace("\*", ".*")
                    Try
                        If Regex.IsMatch(url, rexp, RegexOptions.IgnoreCase, TimeSpan.FromMilliseconds(200)) Then Return True
                    Catch
                    End Try
                    Continue For
                End If


                ' Any other pattern is a case-insensitive substring test.
                If url.IndexOf(p, StringComparison.OrdinalIgnoreCase) >= 0 Then
                    Return True
                End If
            Next

            Return False
        End Function

    End Class
End Namespace
