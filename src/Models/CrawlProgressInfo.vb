' A snapshot of a check run's progress, used both while it runs and when it ends. It holds page
' and item counts, counts for each kind of problem, the current URL and status text, elapsed time,
' and flags for completion, cancellation, start-page failure and offline detection.
Namespace Models
''' <summary>
''' チェック実行中および完了時の進捗サマリー
''' </summary>
Public Class CrawlProgressInfo
    Public Property CrawledPageCount As Integer
    Public Property DiscoveredPageCount As Integer
    Public Property QueuedPageCount As Integer
    Public Property TotalCheckedItems As Integer
    Public Property TotalErrorCount As Integer
    Public Property BrokenLinkCount As Integer
    Public Property BrokenImageCount As Integer
    Public Property RedirectCount As Integer
    Public Property MixedContentCount As Integer
    Public Property CacheHitCount As Integer
    Public Property CurrentUrl As String = String.Empty
    Public Property StatusMessage As String = String.Empty
    Public Property Elapsed As TimeSpan = TimeSpan.Zero
    ''' <summary>
    ''' A plain integer; nothing here limits it to 0–100.
    ''' </summary>
    Public Property ProgressPercent As Integer
    Public Property IsCompleted As Boolean
    Public Property WasCanceled As Boolean
    Public Property StartPageFailureMessage As String = String.Empty
    Public Property DetectedOffline As Boolean
End Class
End Namespace
