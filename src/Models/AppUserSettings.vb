Namespace Models
''' <summary>
''' user_settings.xml に保存するユーザー設定（既定値は CrawlOptions と同じ推奨値）
''' </summary>
Public Class AppUserSettings
    ''' <summary>
    ''' None of these four limits is range-checked in this class, so a stored zero or negative value
    ''' reaches whatever reads it unchanged.
    ''' </summary>
    Public Property MaxPages As Integer = 500
    Public Property MaxConcurrency As Integer = 4
    Public Property RequestIntervalMs As Integer = 150
    Public Property TimeoutSeconds As Integer = 10

    ''' <summary>
    ''' Every Check flag defaults to True, so a freshly created settings object has all check
    ''' categories switched on.
    ''' </summary>
    Public Property CheckInternalLinksAndAnchors As Boolean = True
    Public Property CheckImages As Boolean = True
    Public Property CheckCssAndJs As Boolean = True
    Public Property CheckExternalLinks As Boolean = True
    Public Property CheckMixedContent As Boolean = True

    ''' <summary>
    ''' The exclude patterns are stored as one raw text block, not a list.
    ''' </summary>
    Public Property ExcludePatternsText As String = String.Empty
    Public Property LastExportFolder As String = String.Empty
    Public Property LastStartUrl As String = String.Empty

    ''' <summary>メインウィンドウの位置とサイズ（論理ピクセル）</summary>
    Public Property HasWindowBounds As Boolean
    Public Property IsMaximized As Boolean
    ''' <summary>
    ''' These four stay 0 until assigned, so only HasWindowBounds distinguishes a saved position
    ''' from none.
    ''' </summary>
    Public Property WindowLeft As Integer
    Public Property WindowTop As Integer
    Public Property WindowWidth As Integer
    Public Property WindowHeight As Integer
End Class
End Namespace
