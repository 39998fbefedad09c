' Holds a page's check result, whether the body was HTML, and its decoded text, which defaults to
' empty.
Imports SiteLinkChecker.Models

Namespace Services

''' <summary>
''' HTML ページを取得した結果（自動巡回用：本文も保持する）
''' </summary>
Public Class HtmlPageFetchResult
    Public Property CheckResult As CachedUrlCheckResult
    Public Property IsHtmlContent As Boolean
    Public Property HtmlText As String = String.Empty
End Class

End Namespace
