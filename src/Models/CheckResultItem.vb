' Describes one checked link as a row of the results list: its severity, HTTP status, resource
' category, source page, and redirect, mixed-content and cache flags. Read-only properties derive
' display values from the stored fields, and ToDetailClipboardText puts them together as the
' multi-line text for the detail view.
Namespace Models
''' <summary>
''' チェック実行で検出された 1 件のリンク結果を表すモデル
''' </summary>
Public Class CheckResultItem

    ''' <summary>一覧の採番用</summary>
    Public Property SequenceNo As Integer
    Public Property Severity As CheckSeverity = CheckSeverity.Ok
    Public Property StatusLabel As String = String.Empty
    Public Property HttpStatusCode As Integer?
    Public Property HttpStatusDisplay As String = String.Empty
    Public Property Category As ResourceCategory = ResourceCategory.InternalLink
    Public Property CategoryLabel As String = String.Empty
    Public Property TargetUrl As String = String.Empty
    Public Property FinalUrl As String = String.Empty
    Public Property SourcePageUrl As String = String.Empty
    Public Property LinkText As String = String.Empty
    Public Property DetailReason As String = String.Empty
    Public Property ResponseTimeMs As Long
    Public Property UsedCache As Boolean
    Public Property IsImageBroken As Boolean
    Public Property IsRedirect As Boolean
    Public Property IsMixedContent As Boolean
    Public Property IsBrokenLink As Boolean
    ''' <summary>
    ''' Set to local time when the instance is created, not when the request finished.
    ''' </summary>
    Public Property CheckedAt As DateTime = DateTime.Now

    ''' <summary>
    ''' True only for Error severity; no other severity level counts as an error here.
    ''' </summary>
    Public ReadOnly Property IsError As Boolean
        Get
            Return Severity = CheckSeverity.Error
        End Get
    End Property

    Public ReadOnly Property CacheDisplay As String
        Get
            ' Shows a done mark for results served from the cache and a hyphen for a live check.
            If UsedCache Then
                Return "済"
            End If
            Return "-"
        End Get
    End Property

    ''' <summary>リソース種別の表示名を解決する</summary>
    Public Shared Function GetCategoryLabel(category As ResourceCategory) As String
        Select Case category
            Case ResourceCategory.InternalPage
                Return "内部ページ"
            Case ResourceCategory.InternalLink
                Return "内部リンク"
            Case ResourceCategory.Anchor
                Return "アンカー(#id)"
            Case ResourceCategory.Image
                Return "画像"
            Case ResourceCategory.Stylesheet
                Return "CSS"
            Case ResourceCategory.Script
                Return "JS"
            Case ResourceCategory.ExternalLink
                Return "外部リンク"
            ' Any enum value not listed above gets the generic label instead of throwing.
            Case Else
                Return "その他"
        End Select
    End Function

    ''' <summary>詳細ダイアログ用の全文テキストを生成する</summary>
    Public Function ToDetailClipboardText() As String
        Dim lines As New List(Of String) From {
            $"【状態】{StatusLabel} (HTTP: {HttpStatusDisplay})",
            $"【種別】{CategoryLabel}",
            $"【リンク先URL】{TargetUrl}"
        }

        ' The final URL line appears only when it differs from the target by more than letter
        ' case, so a target ending in /Page and a final URL ending in /page count as the same and
        ' the line is left out.
        If Not String.IsNullOrWhiteSpace(FinalUrl) AndAlso Not String.Equals(FinalUrl, TargetUrl, StringComparison.OrdinalIgnoreCase) Then
            lines.Add($"【最終到達URL】{FinalUrl}")
        End If

        lines.Add($"【発生元ページURL】{SourcePageUrl}")
        ' Empty or whitespace-only link text prints as a placeholder, so this line never ends
        ' blank.
        lines.Add($"【リンクテキスト / 属性】{If(String.IsNullOrWhiteSpace(LinkText), "(なし)", LinkText)}")
        lines.Add($"【詳細原因】{DetailReason}")
        ' A cached 120 ms result prints "120 ms" followed by the cache note; a live one prints
        ' only "120 ms".
        lines.Add($"【応答時間】{ResponseTimeMs} ms{If(UsedCache, "（キャッシュ利用）", String.Empty)}")

        ' Lines are joined with the platform newline, with no trailing newline after the last one.
        Return String.Join(Environment.NewLine, lines)
    End Function
End Class
End Namespace
