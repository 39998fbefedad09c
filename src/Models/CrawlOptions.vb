' Carries the settings for one check run: the start URL, limits on pages, concurrency, request
' spacing, timeout and redirects, the exclusion patterns, and which resource types to check.
' ParseExcludePatterns turns free text into the pattern list, and Normalize returns a clamped copy
' for the run to use.
Namespace Models
''' <summary>
''' URL チェック実行時のオプション設定を保持するクラス
''' </summary>
Public Class CrawlOptions
    Public Property StartUrl As String = String.Empty
    Public Property MaxPages As Integer = 500
    Public Property MaxConcurrency As Integer = 4
    Public Property RequestIntervalMs As Integer = 150
    Public Property TimeoutSeconds As Integer = 10
    Public Property MaxRedirects As Integer = 5
    Public Property ExcludePatterns As New List(Of String)()

    Public Property CheckInternalLinksAndAnchors As Boolean = True
    Public Property CheckImages As Boolean = True
    Public Property CheckCssAndJs As Boolean = True
    Public Property CheckExternalLinks As Boolean = True
    Public Property CheckMixedContent As Boolean = True

    ''' <summary>複数行のテキストから除外パターン一覧を生成する</summary>
    Public Shared Function ParseExcludePatterns(rawText As String) As List(Of String)
        Dim result As New List(Of String)()
        If String.IsNullOrWhiteSpace(rawText) Then Return result

        ' CRLF is listed first, so a Windows line ending splits once rather than leaving an empty
        ' piece; any empty pieces are dropped anyway.
        Dim lines = rawText.Split(New String() {vbCrLf, vbLf, vbCr}, StringSplitOptions.RemoveEmptyEntries)
        For Each line In lines
            Dim trimmed = line.Trim()
            ' Skips whitespace-only lines and lines starting with #: "  #old  " is dropped, while
            ' "  /tmp/ " is kept as "/tmp/".
            If trimmed.Length > 0 AndAlso Not trimmed.StartsWith("#", StringComparison.Ordinal) Then
                result.Add(trimmed)
            End If
        Next
        Return result
    End Function

    ''' <summary>入力値を正規化した新しいインスタンスを返す</summary>
    Public Function Normalize() As CrawlOptions
        ' Each number is clamped into a fixed range: pages 1–10000, concurrency 1–8, interval
        ' 0–10000 ms, timeout 3–120 s and redirects 1–10. For example, MaxConcurrency 20 becomes 8
        ' and TimeoutSeconds 0 becomes 3. A null StartUrl becomes an empty string.
        Return New CrawlOptions() With {
            .StartUrl = If(StartUrl, String.Empty).Trim(),
            .MaxPages = Math.Max(1, Math.Min(10000, MaxPages)),
            .MaxConcurrency = Math.Max(1, Math.Min(8, MaxConcurrency)),
            .RequestIntervalMs = Math.Max(0, Math.Min(10000, RequestIntervalMs)),
            .TimeoutSeconds = Math.Max(3, Math.Min(120, TimeoutSeconds)),
            .MaxRedirects = Math.Max(1, Math.Min(10, MaxRedirects)),
            .ExcludePatterns = If(ExcludePatterns IsNot Nothing, New List(Of String)(ExcludePatterns), New List(Of String)()),
            .CheckInternalLinksAndAnchors = CheckInternalLinksAndAnchors,
            .CheckImages = CheckImages,
            .CheckCssAndJs = CheckCssAndJs,
            .CheckExternalLinks = CheckExternalLinks,
            .CheckMixedContent = CheckMixedContent
        }
    End Function
End Class
End Namespace
