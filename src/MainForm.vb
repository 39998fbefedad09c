' Main window of a link-checking tool. The constructor binds the result grid to an in-memory list,
' assigns SVG icons, wires hover and tooltip behaviour, applies the tab filter and saved settings,
' then sets which actions are enabled. OnLoad and OnDpiChanged both route through
' AdjustLayoutForDpi, which resizes the address bar, summary bar, tab strip and window minimum
' from measured font heights and the DPI scale. Fields near the top hold the crawl state: results
' shown in the grid, a thread-safe queue for incoming results, the latest progress and options,
' and cancellation and running flags.
Imports System.Collections.Concurrent
Imports System.ComponentModel
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraTab

<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class MainForm
    Inherits DevExpress.XtraEditors.XtraForm

    Private Const DalrilinUrl As String = "https://www.vendor.example/"
    Private Const LatestVersionUrl As String = "https://www.vendor.example/freesoft/"
    Private Const OnlineManualUrl As String = "https://www.vendor.example/help/site-link-checker.html"

    ''' <summary>
    ''' Paired background and foreground colours, one pair per result kind (error, redirect, OK),
    ''' plus an accent blue. Because they are Shared ReadOnly, they are created once per process and
    ''' cannot be reassigned.
    ''' </summary>
    Private Shared ReadOnly ColorErrorRowBg As Color = Color.FromArgb(254, 242, 242)
    Private Shared ReadOnly ColorErrorRowFg As Color = Color.FromArgb(185, 28, 28)
    Private Shared ReadOnly ColorRedirectRowBg As Color = Color.FromArgb(255, 251, 235)
    Private Shared ReadOnly ColorRedirectRowFg As Color = Color.FromArgb(180, 83, 9)
    Private Shared ReadOnly ColorOkRowBg As Color = Color.FromArgb(240, 253, 250)
    Private Shared ReadOnly ColorOkRowFg As Color = Color.FromArgb(15, 118, 110)
    Private Shared ReadOnly ColorPrimaryBlue As Color = Color.FromArgb(59, 110, 165)

    ''' <summary>
    ''' The constructor binds this list to gridResults. BindingList raises ListChanged on Add and
    ''' Remove, so the grid refreshes without a manual rebind. As a bound WinForms source, it should
    ''' only be changed on the UI thread.
    ''' </summary>
    Private ReadOnly _results As New BindingList(Of Models.CheckResultItem)
    ''' <summary>
    ''' ConcurrentQueue lets several threads enqueue and dequeue without an explicit lock. This is
    ''' why it is a separate holder from the grid-bound _results list.
    ''' </summary>
    Private ReadOnly _pendingResults As New ConcurrentQueue(Of Models.CheckResultItem)
    Private _latestProgress As Models.CrawlProgressInfo
    Private _lastRunOptions As Models.CrawlOptions
    ''' <summary>
    ''' This field has no initializer, so it is Nothing until a crawl assigns a token source. Any
    ''' code that cancels through it has to allow for that.
    ''' </summary>
    Private _cts As Threading.CancellationTokenSource
    Private _isRunning As Boolean
    Private _isRechecking As Boolean
    Private _runGeneration As Integer
    ''' <summary>
    ''' It starts as a default instance rather than Nothing. Anything that reads it before
    ''' LoadAndApplyUserSettings runs therefore sees default values.
    ''' </summary>
    Private _userSettings As New Models.AppUserSettings()
    Private _lastExportFolder As String = String.Empty

    'Windows フォーム デザイナーで必要です。
    Private components As IContainer

    ''' <summary>
    ''' WithEvents on these designer-created controls is what lets methods attach to their events
    ''' with a Handles clause, as barDockControlBottom_MouseLeave does below.
    ''' </summary>
    Friend WithEvents barManagerMain As DevExpress.XtraBars.BarManager
    Friend WithEvents barMainMenu As DevExpress.XtraBars.Bar
    Friend WithEvents barToolbar As DevExpress.XtraBars.Bar
    Friend WithEvents barStatus As DevExpress.XtraBars.Bar
    Friend WithEvents barDockControlTop As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlBottom As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlLeft As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlRight As DevExpress.XtraBars.BarDockControl
    Friend WithEvents bsiFileMenu As DevExpress.XtraBars.BarSubItem
    Friend WithEvents bsiCheckMenu As DevExpress.XtraBars.BarSubItem
    Friend WithEvents bsiHelpMenu As DevExpress.XtraBars.BarSubItem
    Friend WithEvents bsiToolbarHelp As DevExpress.XtraBars.BarSubItem
    Friend WithEvents bbiMenuStartCrawl As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiMenuStopCrawl As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiRecheckRow As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiExportCsv As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiExportHtml As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiClearResults As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiSettings As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiExit As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiOpenManual As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiCheckLatest As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiOpenSiriusSite As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiAbout As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiShowDetail As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiOpenTargetUrl As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiOpenSourcePage As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiCopyTargetUrl As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiCopySourceUrl As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiCopyRowDetail As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents beiProgress As DevExpress.XtraBars.BarEditItem
    Friend WithEvents repoProgressCrawl As DevExpress.XtraEditors.Repository.RepositoryItemProgressBar
    Friend WithEvents bsiStatusMessage As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents bbiSiriusCredit As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents popupGridMenu As DevExpress.XtraBars.PopupMenu
    Friend WithEvents toolTipControllerMain As DevExpress.Utils.ToolTipController
    Friend WithEvents pnlAddressHero As DevExpress.XtraEditors.PanelControl
    Friend WithEvents tblAddressHero As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblUrlCaption As DevExpress.XtraEditors.LabelControl
    Friend WithEvents txtStartUrl As DevExpress.XtraEditors.TextEdit
    Friend WithEvents btnStart As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnStop As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents pnlSummaryBar As DevExpress.XtraEditors.PanelControl
    Friend WithEvents tblSummaryBar As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents flpSummaryCounts As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents lblSumPages As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblSumSep1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblSumBrokenLinks As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblSumSep2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblSumBrokenImages As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblSumSep3 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblSumRedirects As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblSumSep4 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblSumMixed As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblSumMeta As DevExpress.XtraEditors.LabelControl
    Friend WithEvents pnlMainContent As DevExpress.XtraEditors.PanelControl
    Friend WithEvents tabResultFilter As DevExpress.XtraTab.XtraTabControl
    Friend WithEvents tpErrorsOnly As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents tpBrokenImages As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents tpRedirects As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents tpAllResults As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents gridResults As DevExpress.XtraGrid.GridControl
    Friend WithEvents gvResults As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents colStatusLabel As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colHttpStatus As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colCategory As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colTargetUrl As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colSourcePageUrl As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colLinkText As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colDetailReason As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colResponseTimeMs As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colCacheDisplay As DevExpress.XtraGrid.Columns.GridColumn
    ''' <summary>
    ''' A System.Windows.Forms.Timer raises Tick on the UI thread, so its handler can touch controls
    ''' and bound lists directly.
    ''' </summary>
    Friend WithEvents tmrUiFlush As System.Windows.Forms.Timer

    ''' <summary>
    ''' The order matters here. InitializeComponent must run first because every later call uses the
    ''' controls it creates. The data source is set before ApplyActiveTabFilter, so the filter acts
    ''' on the bound view. UpdateActionStates comes last, so enabled states reflect the loaded
    ''' settings.
    ''' </summary>
    Public Sub New()
        InitializeComponent()

        ' If no icon is returned, the form keeps whatever icon it already had instead of being
        ' given Nothing.
        Dim appIcon = Services.AppIconProvider.LoadApplicationIcon()
        If appIcon IsNot Nothing Then
            Me.Icon = appIcon
        End If

        gridResults.DataSource = _results

        ApplySvgIcons()
        ConfigureTooltips()
        AttachCreditHoverHandler()
        ApplyActiveTabFilter()
        LoadAndApplyUserSettings()
        UpdateActionStates()
    End Sub

    ''' <summary>
    ''' MyBase.OnLoad runs first so Load handlers see the form as before. The DPI layout then sets
    ''' MinimumSize before the saved bounds are restored, and WinForms will not size the form below
    ''' that minimum.
    ''' </summary>
    Protected Overrides Sub OnLoad(e As EventArgs)
        MyBase.OnLoad(e)
        AdjustLayoutForDpi(GetCurrentDpiScale())
        RestoreWindowBoundsSafely()
    End Sub

    Protected Overrides Sub OnDpiChanged(e As DpiChangedEventArgs)
        MyBase.OnDpiChanged(e)
        ' 96 DPI is the scale-1.0 baseline. For example, moving to a 144 DPI monitor gives 144 /
        ' 96 = 1.5.
        Dim newScale As Single = e.DeviceDpiNew / 96.0F
        AdjustLayoutForDpi(newScale)
    End Sub

    ''' <summary>
    ''' The handler is attached in code rather than with a Handles clause. It watches which bar link
    ''' is under the pointer across the whole bar manager.
    ''' </summary>
    Private Sub AttachCreditHoverHandler()
        AddHandler barManagerMain.HighlightedLinkChanged, AddressOf BarManagerMain_HighlightedLinkChanged
    End Sub

    Private Sub BarManagerMain_HighlightedLinkChanged(sender As Object, e As DevExpress.XtraBars.HighlightedLinkChangedEventArgs)
        ' e.Link is Nothing when no link is highlighted, and the short-circuit AndAlso avoids
        ' reading .Item in that case. Only the bbiSiriusCredit item gets the hand cursor over the
        ' bottom dock.
        Dim isCredit As Boolean = e.Link IsNot Nothing AndAlso e.Link.Item Is bbiSiriusCredit
        barDockControlBottom.Cursor = If(isCredit, Cursors.Hand, Cursors.Default)
    End Sub

    ''' <summary>
    ''' Resets the cursor when the pointer leaves the bottom dock, so a hand cursor set by the
    ''' highlight handler does not stay in place.
    ''' </summary>
    Private Sub barDockControlBottom_MouseLeave(sender As Object, e As EventArgs) Handles barDockControlBottom.MouseLeave
        barDockControlBottom.Cursor = Cursors.Default
    End Sub

    Private Sub ApplySvgIcons()
        ' The same getter supplies icons for matching controls, such as the start button and the
        ' start menu item. This keeps the toolbar, menus and popup items visually consistent.
        txtStartUrl.Properties.ContextImageOptions.SvgImage = Services.AppIconProvider.GetDalrilinWebIcon()

        btnStart.ImageOptions.SvgImage = Services.AppIconProvider.GetPlayIcon()
        btnStop.ImageOptions.SvgImage = Services.AppIconProvider.GetStopIcon()

        bbiMenuStartCrawl.ImageOptions.SvgImage = Services.AppIconProvider.GetPlayIcon()
        bbiMenuStopCrawl.ImageOptions.SvgImage = Services.AppIconProvider.GetStopIcon()
        bbiRecheckRow.ImageOptions.SvgImage = Services.AppIconProvider.GetRecheckIcon()
        bbiExportCsv.ImageOptions.SvgImage = Services.AppIconProvider.GetExportCsvIcon()
        bbiExportHtml.ImageOptions.SvgImage = Services.AppIconProvider.GetExportHtmlIcon()
        bbiClearResults.ImageOptions.SvgImage = Services.AppIconProvider.GetClearIcon()
        bbiSettings.ImageOptions.SvgImage = Services.AppIconProvider.GetSettingsIcon()
        bbiExit.ImageOptions.SvgImage = Services.AppIconProvider.GetExitIcon()
        bsiToolbarHelp.ImageOptions.SvgImage = Services.AppIconProvider.GetOnlineManualIcon()
        bbiOpenManual.ImageOptions.SvgImage = Services.AppIconProvider.GetOnlineManualIcon()
        bbiCheckLatest.ImageOptions.SvgImage = Services.AppIconProvider.GetCheckLatestIcon()
        bbiOpenSiriusSite.ImageOptions.SvgImage = Services.AppIconProvider.GetDalrilinWebIcon()
        bbiAbout.ImageOptions.SvgImage = Services.AppIconProvider.GetInfoIcon()
        bbiSiriusCredit.ImageOptions.SvgImage = Services.AppIconProvider.GetDalrilinWebIcon()

        bbiShowDetail.ImageOptions.SvgImage = Services.AppIconProvider.GetDetailIcon()
        bbiOpenTargetUrl.ImageOptions.SvgImage = Services.AppIconProvider.GetOpenTargetUrlIcon()
        bbiOpenSourcePage.ImageOptions.SvgImage = Services.AppIconProvider.GetOpenSourcePageIcon()
        bbiCopyTargetUrl.ImageOptions.SvgImage = Services.AppIconProvider.GetCopyUrlIcon()
        bbiCopySourceUrl.ImageOptions.SvgImage = Services.AppIconProvider.GetCopyUrlIcon()
        bbiCopyRowDetail.ImageOptions.SvgImage = Services.AppIconProvider.GetCopyRowDetailIcon()

        tpErrorsOnly.ImageOptions.SvgImage = Services.AppIconProvider.GetTabErrorIcon()
        tpBrokenImages.ImageOptions.SvgImage = Services.AppIconProvider.GetTabImageIcon()
        tpRedirects.ImageOptions.SvgImage = Services.AppIconProvider.GetTabRedirectIcon()
        tpAllResults.ImageOptions.SvgImage = Services.AppIconProvider.GetTabAllIcon()
    End Sub

    Public Sub AdjustLayoutForDpi(dpiScale As Single)
        ' The scale is clamped to at least 1.0, so layout never shrinks below the 96-DPI sizes
        ' even if a smaller scale is passed in.
        Dim scale As Single = Math.Max(1.0F, dpiScale)
        ' SuspendLayout is paired with ResumeLayout(True) in Finally. Layout is therefore resumed
        ' and performed once even if a measurement throws partway through.
        SuspendLayout()
        Try
            AdjustButtonForFont(btnStart, scale, 142, True)
            AdjustButtonForFont(btnStop, scale, 92, True)

            Dim buttonRowH As Integer = Math.Max(btnStart.Height, btnStop.Height)
            ' The sample URL is measured only for the line height of the textbox font, plus
            ' 12×scale padding. The current control height is used if it is already taller.
            Dim textBoxH As Integer = Math.Max(txtStartUrl.Height, TextRenderer.MeasureText("https://example.com/", txtStartUrl.Properties.Appearance.Font).Height + CInt(Math.Ceiling(12 * scale)))
            ' Hero height is the larger of 56×scale and the tallest child plus 20×scale. At scale
            ' 1.25, with 43-pixel buttons and a 30-pixel textbox, that gives max(70, 43 + 25) =
            ' 70.
            pnlAddressHero.Height = Math.Max(CInt(Math.Ceiling(56 * scale)), Math.Max(buttonRowH, textBoxH) + CInt(Math.Ceiling(20 * scale)))

            ' The sample strings stand for the largest expected counts. Only their measured height
            ' is used, so the panel follows the label font size.
            Dim summaryTextH As Integer = TextRenderer.MeasureText("検査済ページ：99,999", lblSumPages.Appearance.Font).Height
            pnlSummaryBar.Height = Math.Max(CInt(Math.Ceiling(32 * scale)), summaryTextH + CInt(Math.Ceiling(12 * scale)))

            Dim tabTextH As Integer = TextRenderer.MeasureText("リダイレクト(3xx) (999)", tabResultFilter.Font).Height
            tabResultFilter.Height = Math.Max(CInt(Math.Ceiling(34 * scale)), tabTextH + CInt(Math.Ceiling(16 * scale)))

            ' The progress editor width stays at 140 regardless of scale.
            beiProgress.EditWidth = 140

            Dim workingArea = Screen.FromControl(Me).WorkingArea
            ' The minimum-size scale is capped at 1.35. At scale 2.0 the minimum becomes 1188 ×
            ' 864 rather than 1760 × 1280, and it is then clipped to the screen's working area so
            ' the window can still fit.
            Dim minWidth As Integer = CInt(Math.Ceiling(880 * Math.Min(scale, 1.35F)))
            Dim minHeight As Integer = CInt(Math.Ceiling(640 * Math.Min(scale, 1.35F)))
            Me.MinimumSize = New Size(Math.Min(minWidth, workingArea.Width), Math.Min(minHeight, workingArea.Height))
        Finally
            ResumeLayout(True)
        End Try
    End Sub

    ''' <summary>
    ''' Width is the larger of baseMinWidth×scale and text width + 32×scale + icon allowance
    ''' (24×scale when hasIcon). For example, at scale 1.0 with text 60 pixels wide, 60 + 32 + 24 =
    ''' 116 loses to 142, so the button is 142 wide. Height is the larger of 34×scale and text
    ''' height + 14×scale.
    ''' </summary>
    Private Shared Sub AdjustButtonForFont(button As SimpleButton, dpiScale As Single, baseMinWidth As Integer, hasIcon As Boolean)
        Dim textSize As Size = TextRenderer.MeasureText(button.Text, button.Appearance.Font)
        Dim iconWidth As Integer = If(hasIcon, CInt(Math.Ceiling(24 * dpiScale)), 0)
        Dim paddingH As Integer = CInt(Math.Ceiling(32 * dpiScale)) + iconWidth
        Dim paddingV As Integer = CInt(Math.Ceiling(14 * dpiScale))
        Dim newMinWidth As Integer = Math.Max(CInt(Math.Ceiling(baseMinWidth * dpiScale)), textSize.Width + paddingH)
        Dim newMinHeight As Integer = Math.Max(CInt(Math.Ceiling(34 * dpiScale)), textSize.Height + paddingV)

        button.MinimumSize = New Size(newMinWidth, newMinHeight)
        ' Size is set to the same value as MinimumSize, so the button takes exactly the computed
        ' size instead of keeping a larger designer size.
        button.Size = New Size(newMinWidth, newMinHeight)
    End Sub

    Private Function GetCurrentDpiScale() As Single
        ' The scale comes from the shared helper rather than DeviceDpi. OnDpiChanged instead
        ' computes it directly from the new DPI value.
        Return Services.FormLocationHelper.GetDpiScale(Me)
    End Function
End Class
