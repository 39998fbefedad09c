Partial Class MainForm
    Inherits DevExpress.XtraEditors.XtraForm

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        components = New ComponentModel.Container()
        barManagerMain = New DevExpress.XtraBars.BarManager(components)
        barMainMenu = New DevExpress.XtraBars.Bar()
        barToolbar = New DevExpress.XtraBars.Bar()
        barStatus = New DevExpress.XtraBars.Bar()
        barDockControlTop = New DevExpress.XtraBars.BarDockControl()
        barDockControlBottom = New DevExpress.XtraBars.BarDockControl()
        barDockControlLeft = New DevExpress.XtraBars.BarDockControl()
        barDockControlRight = New DevExpress.XtraBars.BarDockControl()
        bsiFileMenu = New DevExpress.XtraBars.BarSubItem()
        bsiCheckMenu = New DevExpress.XtraBars.BarSubItem()
        bsiHelpMenu = New DevExpress.XtraBars.BarSubItem()
        bsiToolbarHelp = New DevExpress.XtraBars.BarSubItem()
        bbiMenuStartCrawl = New DevExpress.XtraBars.BarButtonItem()
        bbiMenuStopCrawl = New DevExpress.XtraBars.BarButtonItem()
        bbiRecheckRow = New DevExpress.XtraBars.BarButtonItem()
        bbiExportCsv = New DevExpress.XtraBars.BarButtonItem()
        bbiExportHtml = New DevExpress.XtraBars.BarButtonItem()
        bbiClearResults = New DevExpress.XtraBars.BarButtonItem()
        bbiSettings = New DevExpress.XtraBars.BarButtonItem()
        bbiExit = New DevExpress.XtraBars.BarButtonItem()
        bbiOpenManual = New DevExpress.XtraBars.BarButtonItem()
        bbiCheckLatest = New DevExpress.XtraBars.BarButtonItem()
        bbiOpenSiriusSite = New DevExpress.XtraBars.BarButtonItem()
        bbiAbout = New DevExpress.XtraBars.BarButtonItem()
        bbiShowDetail = New DevExpress.XtraBars.BarButtonItem()
        bbiOpenTargetUrl = New DevExpress.XtraBars.BarButtonItem()
        bbiOpenSourcePage = New DevExpress.XtraBars.BarButtonItem()
        bbiCopyTargetUrl = New DevExpress.XtraBars.BarButtonItem()
        bbiCopySourceUrl = New DevExpress.XtraBars.BarButtonItem()
        bbiCopyRowDetail = New DevExpress.XtraBars.BarButtonItem()
        beiProgress = New DevExpress.XtraBars.BarEditItem()
        repoProgressCrawl = New DevExpress.XtraEditors.Repository.RepositoryItemProgressBar()
        bsiStatusMessage = New DevExpress.XtraBars.BarStaticItem()
        bbiSiriusCredit = New DevExpress.XtraBars.BarButtonItem()
        popupGridMenu = New DevExpress.XtraBars.PopupMenu(components)
        toolTipControllerMain = New DevExpress.Utils.ToolTipController(components)
        pnlAddressHero = New DevExpress.XtraEditors.PanelControl()
        tblAddressHero = New Windows.Forms.TableLayoutPanel()
        lblUrlCaption = New DevExpress.XtraEditors.LabelControl()
        txtStartUrl = New DevExpress.XtraEditors.TextEdit()
        btnStart = New DevExpress.XtraEditors.SimpleButton()
        btnStop = New DevExpress.XtraEditors.SimpleButton()
        pnlSummaryBar = New DevExpress.XtraEditors.PanelControl()
        tblSummaryBar = New Windows.Forms.TableLayoutPanel()
        flpSummaryCounts = New Windows.Forms.FlowLayoutPanel()
        lblSumPages = New DevExpress.XtraEditors.LabelControl()
        lblSumSep1 = New DevExpress.XtraEditors.LabelControl()
        lblSumBrokenLinks = New DevExpress.XtraEditors.LabelControl()
        lblSumSep2 = New DevExpress.XtraEditors.LabelControl()
        lblSumBrokenImages = New DevExpress.XtraEditors.LabelControl()
        lblSumSep3 = New DevExpress.XtraEditors.LabelControl()
        lblSumRedirects = New DevExpress.XtraEditors.LabelControl()
        lblSumSep4 = New DevExpress.XtraEditors.LabelControl()
        lblSumMixed = New DevExpress.XtraEditors.LabelControl()
        lblSumMeta = New DevExpress.XtraEditors.LabelControl()
        pnlMainContent = New DevExpress.XtraEditors.PanelControl()
        tabResultFilter = New DevExpress.XtraTab.XtraTabControl()
        tpErrorsOnly = New DevExpress.XtraTab.XtraTabPage()
        tpBrokenImages = New DevExpress.XtraTab.XtraTabPage()
        tpRedirects = New DevExpress.XtraTab.XtraTabPage()
        tpAllResults = New DevExpress.XtraTab.XtraTabPage()
        gridResults = New DevExpress.XtraGrid.GridControl()
        gvResults = New DevExpress.XtraGrid.Views.Grid.GridView()
        colStatusLabel = New DevExpress.XtraGrid.Columns.GridColumn()
        colHttpStatus = New DevExpress.XtraGrid.Columns.GridColumn()
        colCategory = New DevExpress.XtraGrid.Columns.GridColumn()
        colTargetUrl = New DevExpress.XtraGrid.Columns.GridColumn()
        colSourcePageUrl = New DevExpress.XtraGrid.Columns.GridColumn()
        colLinkText = New DevExpress.XtraGrid.Columns.GridColumn()
        colDetailReason = New DevExpress.XtraGrid.Columns.GridColumn()
        colResponseTimeMs = New DevExpress.XtraGrid.Columns.GridColumn()
        colCacheDisplay = New DevExpress.XtraGrid.Columns.GridColumn()
        tmrUiFlush = New Windows.Forms.Timer(components)
        CType(barManagerMain, ComponentModel.ISupportInitialize).BeginInit()
        CType(repoProgressCrawl, ComponentModel.ISupportInitialize).BeginInit()
        CType(popupGridMenu, ComponentModel.ISupportInitialize).BeginInit()
        CType(pnlAddressHero, ComponentModel.ISupportInitialize).BeginInit()
        pnlAddressHero.SuspendLayout()
        tblAddressHero.SuspendLayout()
        CType(txtStartUrl.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(pnlSummaryBar, ComponentModel.ISupportInitialize).BeginInit()
        pnlSummaryBar.SuspendLayout()
        tblSummaryBar.SuspendLayout()
        flpSummaryCounts.SuspendLayout()
        CType(pnlMainContent, ComponentModel.ISupportInitialize).BeginInit()
        pnlMainContent.SuspendLayout()
        CType(tabResultFilter, ComponentModel.ISupportInitialize).BeginInit()
        tabResultFilter.SuspendLayout()
        CType(gridResults, ComponentModel.ISupportInitialize).BeginInit()
        CType(gvResults, ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        '
        ' toolTipControllerMain
        '
        toolTipControllerMain.AutoPopDelay = 12000
        toolTipControllerMain.InitialDelay = 350
        toolTipControllerMain.ReshowDelay = 150
        toolTipControllerMain.Rounded = True
        toolTipControllerMain.ToolTipType = DevExpress.Utils.ToolTipType.SuperTip
        '
        ' barManagerMain
        '
        barManagerMain.AllowCustomization = False
        barManagerMain.AllowMoveBarOnToolbar = False
        barManagerMain.AllowQuickCustomization = False
        barManagerMain.AllowShowToolbarsPopup = False
        barManagerMain.Bars.AddRange(New DevExpress.XtraBars.Bar() {barMainMenu, barToolbar, barStatus})
        barManagerMain.DockControls.Add(barDockControlTop)
        barManagerMain.DockControls.Add(barDockControlBottom)
        barManagerMain.DockControls.Add(barDockControlLeft)
        barManagerMain.DockControls.Add(barDockControlRight)
        barManagerMain.Form = Me
        barManagerMain.Items.AddRange(New DevExpress.XtraBars.BarItem() {bsiFileMenu, bsiCheckMenu, bsiHelpMenu, bsiToolbarHelp, bbiMenuStartCrawl, bbiMenuStopCrawl, bbiRecheckRow, bbiExportCsv, bbiExportHtml, bbiClearResults, bbiSettings, bbiExit, bbiOpenManual, bbiCheckLatest, bbiOpenSiriusSite, bbiAbout, bbiShowDetail, bbiOpenTargetUrl, bbiOpenSourcePage, bbiCopyTargetUrl, bbiCopySourceUrl, bbiCopyRowDetail, beiProgress, bsiStatusMessage, bbiSiriusCredit})
        barManagerMain.MainMenu = barMainMenu
        barManagerMain.MaxItemId = 30
        barManagerMain.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {repoProgressCrawl})
        barManagerMain.StatusBar = barStatus
        barManagerMain.ToolTipController = toolTipControllerMain
        '
        ' barMainMenu
        '
        barMainMenu.BarName = "MainMenu"
        barMainMenu.DockCol = 0
        barMainMenu.DockRow = 0
        barMainMenu.DockStyle = DevExpress.XtraBars.BarDockStyle.Top
        barMainMenu.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(bsiFileMenu), New DevExpress.XtraBars.LinkPersistInfo(bsiCheckMenu), New DevExpress.XtraBars.LinkPersistInfo(bsiHelpMenu)})
        barMainMenu.OptionsBar.AllowQuickCustomization = False
        barMainMenu.OptionsBar.DisableClose = True
        barMainMenu.OptionsBar.DisableCustomization = True
        barMainMenu.OptionsBar.DrawDragBorder = False
        barMainMenu.OptionsBar.MultiLine = True
        barMainMenu.OptionsBar.UseWholeRow = True
        barMainMenu.Text = "メインメニュー"
        '
        ' barToolbar
        '
        barToolbar.BarName = "Toolbar"
        barToolbar.DockCol = 0
        barToolbar.DockRow = 1
        barToolbar.DockStyle = DevExpress.XtraBars.BarDockStyle.Top
        barToolbar.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(bbiRecheckRow), New DevExpress.XtraBars.LinkPersistInfo(bbiExportCsv, True), New DevExpress.XtraBars.LinkPersistInfo(bbiExportHtml), New DevExpress.XtraBars.LinkPersistInfo(bbiClearResults, True), New DevExpress.XtraBars.LinkPersistInfo(bbiSettings), New DevExpress.XtraBars.LinkPersistInfo(bsiToolbarHelp)})
        barToolbar.OptionsBar.AllowQuickCustomization = False
        barToolbar.OptionsBar.DisableClose = True
        barToolbar.OptionsBar.DisableCustomization = True
        barToolbar.OptionsBar.DrawDragBorder = False
        barToolbar.OptionsBar.UseWholeRow = True
        barToolbar.Text = "ツールバー"
        '
        ' barStatus
        '
        barStatus.BarName = "StatusBar"
        barStatus.CanDockStyle = DevExpress.XtraBars.BarCanDockStyle.Bottom
        barStatus.DockCol = 0
        barStatus.DockRow = 0
        barStatus.DockStyle = DevExpress.XtraBars.BarDockStyle.Bottom
        barStatus.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(beiProgress), New DevExpress.XtraBars.LinkPersistInfo(bsiStatusMessage), New DevExpress.XtraBars.LinkPersistInfo(bbiSiriusCredit)})
        barStatus.OptionsBar.AllowQuickCustomization = False
        barStatus.OptionsBar.DisableClose = True
        barStatus.OptionsBar.DisableCustomization = True
        barStatus.OptionsBar.DrawDragBorder = False
        barStatus.OptionsBar.UseWholeRow = True
        barStatus.Text = "ステータスバー"
        '
        ' barDockControlTop
        '
        barDockControlTop.CausesValidation = False
        barDockControlTop.Dock = Windows.Forms.DockStyle.Top
        barDockControlTop.Location = New Drawing.Point(0, 0)
        barDockControlTop.Manager = barManagerMain
        barDockControlTop.Size = New Drawing.Size(1000, 56)
        '
        ' barDockControlBottom
        '
        barDockControlBottom.CausesValidation = False
        barDockControlBottom.Dock = Windows.Forms.DockStyle.Bottom
        barDockControlBottom.Location = New Drawing.Point(0, 732)
        barDockControlBottom.Manager = barManagerMain
        barDockControlBottom.Size = New Drawing.Size(1000, 28)
        '
        ' barDockControlLeft
        '
        barDockControlLeft.CausesValidation = False
        barDockControlLeft.Dock = Windows.Forms.DockStyle.Left
        barDockControlLeft.Location = New Drawing.Point(0, 56)
        barDockControlLeft.Manager = barManagerMain
        barDockControlLeft.Size = New Drawing.Size(0, 676)
        '
        ' barDockControlRight
        '
        barDockControlRight.CausesValidation = False
        barDockControlRight.Dock = Windows.Forms.DockStyle.Right
        barDockControlRight.Location = New Drawing.Point(1000, 56)
        barDockControlRight.Manager = barManagerMain
        barDockControlRight.Size = New Drawing.Size(0, 676)
        '
        ' bsiFileMenu
        '
        bsiFileMenu.Caption = "ファイル(&F)"
        bsiFileMenu.Id = 1
        bsiFileMenu.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(bbiExportCsv), New DevExpress.XtraBars.LinkPersistInfo(bbiExportHtml), New DevExpress.XtraBars.LinkPersistInfo(bbiExit, True)})
        bsiFileMenu.Name = "bsiFileMenu"
        '
        ' bsiCheckMenu
        '
        bsiCheckMenu.Caption = "検査(&C)"
        bsiCheckMenu.Id = 2
        bsiCheckMenu.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(bbiMenuStartCrawl), New DevExpress.XtraBars.LinkPersistInfo(bbiMenuStopCrawl), New DevExpress.XtraBars.LinkPersistInfo(bbiRecheckRow, True), New DevExpress.XtraBars.LinkPersistInfo(bbiClearResults), New DevExpress.XtraBars.LinkPersistInfo(bbiSettings, True)})
        bsiCheckMenu.Name = "bsiCheckMenu"
        '
        ' bsiHelpMenu
        '
        bsiHelpMenu.Caption = "ヘルプ(&H)"
        bsiHelpMenu.Id = 3
        bsiHelpMenu.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(bbiOpenManual), New DevExpress.XtraBars.LinkPersistInfo(bbiCheckLatest), New DevExpress.XtraBars.LinkPersistInfo(bbiOpenSiriusSite), New DevExpress.XtraBars.LinkPersistInfo(bbiAbout, True)})
        bsiHelpMenu.Name = "bsiHelpMenu"
        '
        ' bsiToolbarHelp
        '
        bsiToolbarHelp.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Right
        bsiToolbarHelp.Caption = "ヘルプ"
        bsiToolbarHelp.Id = 4
        bsiToolbarHelp.ImageOptions.SvgImageColorizationMode = DevExpress.Utils.SvgImageColorizationMode.Default
        bsiToolbarHelp.ImageOptions.SvgImageSize = New Drawing.Size(16, 16)
        bsiToolbarHelp.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(bbiOpenManual), New DevExpress.XtraBars.LinkPersistInfo(bbiCheckLatest), New DevExpress.XtraBars.LinkPersistInfo(bbiOpenSiriusSite), New DevExpress.XtraBars.LinkPersistInfo(bbiAbout, True)})
        bsiToolbarHelp.Name = "bsiToolbarHelp"
        bsiToolbarHelp.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph
        '
        ' bbiMenuStartCrawl
        '
        bbiMenuStartCrawl.Caption = "チェック開始"
        bbiMenuStartCrawl.Enabled = False
        bbiMenuStartCrawl.Id = 5
        bbiMenuStartCrawl.ImageOptions.SvgImageColorizationMode = DevExpress.Utils.SvgImageColorizationMode.Default
        bbiMenuStartCrawl.ImageOptions.SvgImageSize = New Drawing.Size(16, 16)
        bbiMenuStartCrawl.ItemShortcut = New DevExpress.XtraBars.BarShortcut(Windows.Forms.Keys.F5)
        bbiMenuStartCrawl.Name = "bbiMenuStartCrawl"
        '
        ' bbiMenuStopCrawl
        '
        bbiMenuStopCrawl.Caption = "停止"
        bbiMenuStopCrawl.Enabled = False
        bbiMenuStopCrawl.Id = 6
        bbiMenuStopCrawl.ImageOptions.SvgImageColorizationMode = DevExpress.Utils.SvgImageColorizationMode.Default
        bbiMenuStopCrawl.ImageOptions.SvgImageSize = New Drawing.Size(16, 16)
        bbiMenuStopCrawl.Name = "bbiMenuStopCrawl"
        '
        ' bbiRecheckRow
        '
        bbiRecheckRow.Caption = "選択行を再チェック"
        bbiRecheckRow.Enabled = False
        bbiRecheckRow.Id = 7
        bbiRecheckRow.ImageOptions.SvgImageColorizationMode = DevExpress.Utils.SvgImageColorizationMode.Default
        bbiRecheckRow.ImageOptions.SvgImageSize = New Drawing.Size(16, 16)
        bbiRecheckRow.Name = "bbiRecheckRow"
        bbiRecheckRow.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph
        '
        ' bbiExportCsv
        '
        bbiExportCsv.Caption = "CSV出力"
        bbiExportCsv.Enabled = False
        bbiExportCsv.Id = 8
        bbiExportCsv.ImageOptions.SvgImageColorizationMode = DevExpress.Utils.SvgImageColorizationMode.Default
        bbiExportCsv.ImageOptions.SvgImageSize = New Drawing.Size(16, 16)
        bbiExportCsv.Name = "bbiExportCsv"
        bbiExportCsv.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph
        '
        ' bbiExportHtml
        '
        bbiExportHtml.Caption = "HTMLレポート"
        bbiExportHtml.Enabled = False
        bbiExportHtml.Id = 9
        bbiExportHtml.ImageOptions.SvgImageColorizationMode = DevExpress.Utils.SvgImageColorizationMode.Default
        bbiExportHtml.ImageOptions.SvgImageSize = New Drawing.Size(16, 16)
        bbiExportHtml.Name = "bbiExportHtml"
        bbiExportHtml.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph
        '
        ' bbiClearResults
        '
        bbiClearResults.Caption = "結果クリア"
        bbiClearResults.Enabled = False
        bbiClearResults.Id = 10
        bbiClearResults.ImageOptions.SvgImageColorizationMode = DevExpress.Utils.SvgImageColorizationMode.Default
        bbiClearResults.ImageOptions.SvgImageSize = New Drawing.Size(16, 16)
        bbiClearResults.Name = "bbiClearResults"
        bbiClearResults.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph
        '
        ' bbiSettings
        '
        bbiSettings.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Right
        bbiSettings.Caption = "詳細設定"
        bbiSettings.Id = 11
        bbiSettings.ImageOptions.SvgImageColorizationMode = DevExpress.Utils.SvgImageColorizationMode.Default
        bbiSettings.ImageOptions.SvgImageSize = New Drawing.Size(16, 16)
        bbiSettings.Name = "bbiSettings"
        bbiSettings.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph
        '
        ' bbiExit
        '
        bbiExit.Caption = "終了(&X)"
        bbiExit.Id = 12
        bbiExit.ImageOptions.SvgImageColorizationMode = DevExpress.Utils.SvgImageColorizationMode.Default
        bbiExit.ImageOptions.SvgImageSize = New Drawing.Size(16, 16)
        bbiExit.Name = "bbiExit"
        '
        ' bbiOpenManual
        '
        bbiOpenManual.Caption = "オンラインマニュアル"
        bbiOpenManual.Id = 13
        bbiOpenManual.ImageOptions.SvgImageColorizationMode = DevExpress.Utils.SvgImageColorizationMode.Default
        bbiOpenManual.ImageOptions.SvgImageSize = New Drawing.Size(16, 16)
        bbiOpenManual.Name = "bbiOpenManual"
        '
        ' bbiCheckLatest
        '
        bbiCheckLatest.Caption = "最新版を確認"
        bbiCheckLatest.Id = 14
        bbiCheckLatest.ImageOptions.SvgImageColorizationMode = DevExpress.Utils.SvgImageColorizationMode.Default
        bbiCheckLatest.ImageOptions.SvgImageSize = New Drawing.Size(16, 16)
        bbiCheckLatest.Name = "bbiCheckLatest"
        '
        ' bbiOpenSiriusSite
        '
        bbiOpenSiriusSite.Caption = "WELDALIA公式サイトを開く"
        bbiOpenSiriusSite.Id = 15
        bbiOpenSiriusSite.ImageOptions.SvgImageColorizationMode = DevExpress.Utils.SvgImageColorizationMode.Default
        bbiOpenSiriusSite.ImageOptions.SvgImageSize = New Drawing.Size(16, 16)
        bbiOpenSiriusSite.Name = "bbiOpenSiriusSite"
        '
        ' bbiAbout
        '
        bbiAbout.Caption = "バージョン情報"
        bbiAbout.Id = 16
        bbiAbout.ImageOptions.SvgImageColorizationMode = DevExpress.Utils.SvgImageColorizationMode.Default
        bbiAbout.ImageOptions.SvgImageSize = New Drawing.Size(16, 16)
        bbiAbout.Name = "bbiAbout"
        '
        ' bbiShowDetail
        '
        bbiShowDetail.Caption = "詳細原因を表示..."
        bbiShowDetail.Enabled = False
        bbiShowDetail.Id = 17
        bbiShowDetail.ImageOptions.SvgImageColorizationMode = DevExpress.Utils.SvgImageColorizationMode.Default
        bbiShowDetail.ImageOptions.SvgImageSize = New Drawing.Size(16, 16)
        bbiShowDetail.ItemAppearance.Normal.Font = New Drawing.Font("Yu Gothic UI", 9.5F, Drawing.FontStyle.Bold)
        bbiShowDetail.ItemAppearance.Normal.Options.UseFont = True
        bbiShowDetail.Name = "bbiShowDetail"
        '
        ' bbiOpenTargetUrl
        '
        bbiOpenTargetUrl.Caption = "リンク先URLをブラウザで開く"
        bbiOpenTargetUrl.Enabled = False
        bbiOpenTargetUrl.Id = 18
        bbiOpenTargetUrl.ImageOptions.SvgImageColorizationMode = DevExpress.Utils.SvgImageColorizationMode.Default
        bbiOpenTargetUrl.ImageOptions.SvgImageSize = New Drawing.Size(16, 16)
        bbiOpenTargetUrl.Name = "bbiOpenTargetUrl"
        '
        ' bbiOpenSourcePage
        '
        bbiOpenSourcePage.Caption = "発生元ページをブラウザで開く"
        bbiOpenSourcePage.Enabled = False
        bbiOpenSourcePage.Id = 19
        bbiOpenSourcePage.ImageOptions.SvgImageColorizationMode = DevExpress.Utils.SvgImageColorizationMode.Default
        bbiOpenSourcePage.ImageOptions.SvgImageSize = New Drawing.Size(16, 16)
        bbiOpenSourcePage.Name = "bbiOpenSourcePage"
        '
        ' bbiCopyTargetUrl
        '
        bbiCopyTargetUrl.Caption = "リンク先URLをコピー"
        bbiCopyTargetUrl.Enabled = False
        bbiCopyTargetUrl.Id = 20
        bbiCopyTargetUrl.ImageOptions.SvgImageColorizationMode = DevExpress.Utils.SvgImageColorizationMode.Default
        bbiCopyTargetUrl.ImageOptions.SvgImageSize = New Drawing.Size(16, 16)
        bbiCopyTargetUrl.Name = "bbiCopyTargetUrl"
        '
        ' bbiCopySourceUrl
        '
        bbiCopySourceUrl.Caption = "発生元ページURLをコピー"
        bbiCopySourceUrl.Enabled = False
        bbiCopySourceUrl.Id = 21
        bbiCopySourceUrl.ImageOptions.SvgImageColorizationMode = DevExpress.Utils.SvgImageColorizationMode.Default
        bbiCopySourceUrl.ImageOptions.SvgImageSize = New Drawing.Size(16, 16)
        bbiCopySourceUrl.Name = "bbiCopySourceUrl"
        '
        ' bbiCopyRowDetail
        '
        bbiCopyRowDetail.Caption = "この行の詳細をコピー"
        bbiCopyRowDetail.Enabled = False
        bbiCopyRowDetail.Id = 22
        bbiCopyRowDetail.ImageOptions.SvgImageColorizationMode = DevExpress.Utils.SvgImageColorizationMode.Default
        bbiCopyRowDetail.ImageOptions.SvgImageSize = New Drawing.Size(16, 16)
        bbiCopyRowDetail.Name = "bbiCopyRowDetail"
        '
        ' beiProgress
        '
        beiProgress.Caption = ""
        beiProgress.Edit = repoProgressCrawl
        beiProgress.EditHeight = 16
        beiProgress.EditValue = 0
        beiProgress.EditWidth = 140
        beiProgress.Id = 23
        beiProgress.Name = "beiProgress"
        '
        ' repoProgressCrawl
        '
        repoProgressCrawl.Name = "repoProgressCrawl"
        repoProgressCrawl.PercentView = True
        repoProgressCrawl.ShowTitle = True
        '
        ' bsiStatusMessage
        '
        bsiStatusMessage.AutoSize = DevExpress.XtraBars.BarStaticItemSize.Spring
        bsiStatusMessage.Border = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        bsiStatusMessage.Caption = "上のURL欄にサイトURLを入力して［チェック開始］を押してください。"
        bsiStatusMessage.Id = 24
        bsiStatusMessage.Name = "bsiStatusMessage"
        bsiStatusMessage.TextAlignment = Drawing.StringAlignment.Near
        '
        ' bbiSiriusCredit
        '
        bbiSiriusCredit.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Right
        bbiSiriusCredit.Caption = "提供：HP作成ソフト WELDALIA（https://hp-builder.example/）"
        bbiSiriusCredit.Hint = "クリックしてWELDALIA公式サイトを開く"
        bbiSiriusCredit.Id = 25
        bbiSiriusCredit.ImageOptions.SvgImageColorizationMode = DevExpress.Utils.SvgImageColorizationMode.Default
        bbiSiriusCredit.ImageOptions.SvgImageSize = New Drawing.Size(14, 14)
        bbiSiriusCredit.ItemAppearance.Hovered.Font = New Drawing.Font("Yu Gothic UI", 9F, Drawing.FontStyle.Underline)
        bbiSiriusCredit.ItemAppearance.Hovered.ForeColor = Drawing.Color.FromArgb(CByte(30), CByte(58), CByte(138))
        bbiSiriusCredit.ItemAppearance.Hovered.Options.UseFont = True
        bbiSiriusCredit.ItemAppearance.Hovered.Options.UseForeColor = True
        bbiSiriusCredit.ItemAppearance.Normal.Font = New Drawing.Font("Yu Gothic UI", 9F, Drawing.FontStyle.Underline)
        bbiSiriusCredit.ItemAppearance.Normal.ForeColor = Drawing.Color.FromArgb(CByte(30), CByte(64), CByte(175))
        bbiSiriusCredit.ItemAppearance.Normal.Options.UseFont = True
        bbiSiriusCredit.ItemAppearance.Normal.Options.UseForeColor = True
        bbiSiriusCredit.Name = "bbiSiriusCredit"
        bbiSiriusCredit.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph
        '
        ' popupGridMenu
        '
        popupGridMenu.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(bbiShowDetail), New DevExpress.XtraBars.LinkPersistInfo(bbiOpenTargetUrl, True), New DevExpress.XtraBars.LinkPersistInfo(bbiOpenSourcePage), New DevExpress.XtraBars.LinkPersistInfo(bbiCopyTargetUrl, True), New DevExpress.XtraBars.LinkPersistInfo(bbiCopySourceUrl), New DevExpress.XtraBars.LinkPersistInfo(bbiCopyRowDetail), New DevExpress.XtraBars.LinkPersistInfo(bbiRecheckRow, True)})
        popupGridMenu.Manager = barManagerMain
        popupGridMenu.Name = "popupGridMenu"
        '
        ' pnlAddressHero
        '
        pnlAddressHero.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        pnlAddressHero.Controls.Add(tblAddressHero)
        pnlAddressHero.Dock = Windows.Forms.DockStyle.Top
        pnlAddressHero.Location = New Drawing.Point(0, 56)
        pnlAddressHero.Name = "pnlAddressHero"
        pnlAddressHero.Padding = New Windows.Forms.Padding(12, 10, 12, 8)
        pnlAddressHero.Size = New Drawing.Size(1000, 56)
        pnlAddressHero.TabIndex = 0
        '
        ' tblAddressHero
        '
        tblAddressHero.BackColor = Drawing.Color.Transparent
        tblAddressHero.ColumnCount = 4
        tblAddressHero.ColumnStyles.Add(New Windows.Forms.ColumnStyle(Windows.Forms.SizeType.AutoSize))
        tblAddressHero.ColumnStyles.Add(New Windows.Forms.ColumnStyle(Windows.Forms.SizeType.Percent, 100F))
        tblAddressHero.ColumnStyles.Add(New Windows.Forms.ColumnStyle(Windows.Forms.SizeType.AutoSize))
        tblAddressHero.ColumnStyles.Add(New Windows.Forms.ColumnStyle(Windows.Forms.SizeType.AutoSize))
        tblAddressHero.Controls.Add(lblUrlCaption, 0, 0)
        tblAddressHero.Controls.Add(txtStartUrl, 1, 0)
        tblAddressHero.Controls.Add(btnStart, 2, 0)
        tblAddressHero.Controls.Add(btnStop, 3, 0)
        tblAddressHero.Dock = Windows.Forms.DockStyle.Fill
        tblAddressHero.Margin = New Windows.Forms.Padding(0)
        tblAddressHero.Name = "tblAddressHero"
        tblAddressHero.RowCount = 1
        tblAddressHero.RowStyles.Add(New Windows.Forms.RowStyle(Windows.Forms.SizeType.Percent, 100F))
        '
        ' lblUrlCaption
        '
        lblUrlCaption.Anchor = Windows.Forms.AnchorStyles.Left
        lblUrlCaption.Appearance.Font = New Drawing.Font("Yu Gothic UI", 9.5F, Drawing.FontStyle.Bold)
        lblUrlCaption.Appearance.Options.UseFont = True
        lblUrlCaption.Margin = New Windows.Forms.Padding(0, 0, 8, 0)
        lblUrlCaption.Name = "lblUrlCaption"
        lblUrlCaption.Text = "起点URL："
        '
        ' txtStartUrl
        '
        txtStartUrl.Anchor = Windows.Forms.AnchorStyles.Left Or Windows.Forms.AnchorStyles.Right
        txtStartUrl.Margin = New Windows.Forms.Padding(0, 1, 10, 1)
        txtStartUrl.Name = "txtStartUrl"
        txtStartUrl.Properties.Appearance.Font = New Drawing.Font("Yu Gothic UI", 10.5F)
        txtStartUrl.Properties.Appearance.Options.UseFont = True
        txtStartUrl.Properties.ContextImageOptions.SvgImageColorizationMode = DevExpress.Utils.SvgImageColorizationMode.Default
        txtStartUrl.Properties.ContextImageOptions.SvgImageSize = New Drawing.Size(16, 16)
        txtStartUrl.Properties.NullValuePrompt = "https://example.com/ （検査したいサイトのトップURLを入力して Enter で開始）"
        txtStartUrl.Properties.NullValuePromptShowForEmptyValue = True
        txtStartUrl.Size = New Drawing.Size(660, 32)
        txtStartUrl.TabIndex = 0
        txtStartUrl.ToolTipController = toolTipControllerMain
        '
        ' btnStart
        '
        btnStart.Anchor = Windows.Forms.AnchorStyles.None
        btnStart.Appearance.Font = New Drawing.Font("Yu Gothic UI", 9.5F, Drawing.FontStyle.Bold)
        btnStart.Appearance.Options.UseFont = True
        btnStart.Enabled = False
        btnStart.ImageOptions.ImageToTextAlignment = DevExpress.XtraEditors.ImageAlignToText.LeftCenter
        btnStart.ImageOptions.ImageToTextIndent = 6
        btnStart.ImageOptions.SvgImageColorizationMode = DevExpress.Utils.SvgImageColorizationMode.Default
        btnStart.ImageOptions.SvgImageSize = New Drawing.Size(15, 15)
        btnStart.Margin = New Windows.Forms.Padding(0, 1, 6, 1)
        btnStart.Name = "btnStart"
        btnStart.Size = New Drawing.Size(136, 34)
        btnStart.TabIndex = 1
        btnStart.Text = "チェック開始"
        btnStart.ToolTipController = toolTipControllerMain
        '
        ' btnStop
        '
        btnStop.Anchor = Windows.Forms.AnchorStyles.None
        btnStop.Appearance.Font = New Drawing.Font("Yu Gothic UI", 9.5F, Drawing.FontStyle.Bold)
        btnStop.Appearance.Options.UseFont = True
        btnStop.Enabled = False
        btnStop.ImageOptions.ImageToTextAlignment = DevExpress.XtraEditors.ImageAlignToText.LeftCenter
        btnStop.ImageOptions.ImageToTextIndent = 6
        btnStop.ImageOptions.SvgImageColorizationMode = DevExpress.Utils.SvgImageColorizationMode.Default
        btnStop.ImageOptions.SvgImageSize = New Drawing.Size(14, 14)
        btnStop.Margin = New Windows.Forms.Padding(0, 1, 0, 1)
        btnStop.Name = "btnStop"
        btnStop.Size = New Drawing.Size(86, 34)
        btnStop.TabIndex = 2
        btnStop.Text = "停止"
        btnStop.ToolTipController = toolTipControllerMain
        '
        ' pnlSummaryBar
        '
        pnlSummaryBar.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        pnlSummaryBar.Controls.Add(tblSummaryBar)
        pnlSummaryBar.Dock = Windows.Forms.DockStyle.Top
        pnlSummaryBar.Location = New Drawing.Point(0, 112)
        pnlSummaryBar.Name = "pnlSummaryBar"
        pnlSummaryBar.Padding = New Windows.Forms.Padding(12, 2, 12, 4)
        pnlSummaryBar.Size = New Drawing.Size(1000, 32)
        pnlSummaryBar.TabIndex = 1
        '
        ' tblSummaryBar
        '
        tblSummaryBar.BackColor = Drawing.Color.Transparent
        tblSummaryBar.ColumnCount = 2
        tblSummaryBar.ColumnStyles.Add(New Windows.Forms.ColumnStyle(Windows.Forms.SizeType.AutoSize))
        tblSummaryBar.ColumnStyles.Add(New Windows.Forms.ColumnStyle(Windows.Forms.SizeType.Percent, 100F))
        tblSummaryBar.Controls.Add(flpSummaryCounts, 0, 0)
        tblSummaryBar.Controls.Add(lblSumMeta, 1, 0)
        tblSummaryBar.Dock = Windows.Forms.DockStyle.Fill
        tblSummaryBar.Margin = New Windows.Forms.Padding(0)
        tblSummaryBar.Name = "tblSummaryBar"
        tblSummaryBar.RowCount = 1
        tblSummaryBar.RowStyles.Add(New Windows.Forms.RowStyle(Windows.Forms.SizeType.Percent, 100F))
        '
        ' flpSummaryCounts
        '
        flpSummaryCounts.Anchor = Windows.Forms.AnchorStyles.Left
        flpSummaryCounts.AutoSize = True
        flpSummaryCounts.BackColor = Drawing.Color.Transparent
        flpSummaryCounts.Controls.Add(lblSumPages)
        flpSummaryCounts.Controls.Add(lblSumSep1)
        flpSummaryCounts.Controls.Add(lblSumBrokenLinks)
        flpSummaryCounts.Controls.Add(lblSumSep2)
        flpSummaryCounts.Controls.Add(lblSumBrokenImages)
        flpSummaryCounts.Controls.Add(lblSumSep3)
        flpSummaryCounts.Controls.Add(lblSumRedirects)
        flpSummaryCounts.Controls.Add(lblSumSep4)
        flpSummaryCounts.Controls.Add(lblSumMixed)
        flpSummaryCounts.Margin = New Windows.Forms.Padding(0)
        flpSummaryCounts.Name = "flpSummaryCounts"
        flpSummaryCounts.WrapContents = False
        '
        ' lblSumPages
        '
        lblSumPages.Appearance.Font = New Drawing.Font("Yu Gothic UI", 9F, Drawing.FontStyle.Bold)
        lblSumPages.Appearance.Options.UseFont = True
        lblSumPages.Margin = New Windows.Forms.Padding(0, 2, 0, 2)
        lblSumPages.Name = "lblSumPages"
        lblSumPages.Text = "検査済ページ：0"
        '
        ' lblSumSep1
        '
        lblSumSep1.Appearance.ForeColor = Drawing.Color.FromArgb(CByte(180), CByte(190), CByte(204))
        lblSumSep1.Appearance.Options.UseForeColor = True
        lblSumSep1.Margin = New Windows.Forms.Padding(8, 2, 8, 2)
        lblSumSep1.Name = "lblSumSep1"
        lblSumSep1.Text = "｜"
        '
        ' lblSumBrokenLinks
        '
        lblSumBrokenLinks.Appearance.Font = New Drawing.Font("Yu Gothic UI", 9F, Drawing.FontStyle.Bold)
        lblSumBrokenLinks.Appearance.Options.UseFont = True
        lblSumBrokenLinks.Margin = New Windows.Forms.Padding(0, 2, 0, 2)
        lblSumBrokenLinks.Name = "lblSumBrokenLinks"
        lblSumBrokenLinks.Text = "リンク切れ：0"
        '
        ' lblSumSep2
        '
        lblSumSep2.Appearance.ForeColor = Drawing.Color.FromArgb(CByte(180), CByte(190), CByte(204))
        lblSumSep2.Appearance.Options.UseForeColor = True
        lblSumSep2.Margin = New Windows.Forms.Padding(8, 2, 8, 2)
        lblSumSep2.Name = "lblSumSep2"
        lblSumSep2.Text = "｜"
        '
        ' lblSumBrokenImages
        '
        lblSumBrokenImages.Appearance.Font = New Drawing.Font("Yu Gothic UI", 9F, Drawing.FontStyle.Bold)
        lblSumBrokenImages.Appearance.Options.UseFont = True
        lblSumBrokenImages.Margin = New Windows.Forms.Padding(0, 2, 0, 2)
        lblSumBrokenImages.Name = "lblSumBrokenImages"
        lblSumBrokenImages.Text = "画像切れ：0"
        '
        ' lblSumSep3
        '
        lblSumSep3.Appearance.ForeColor = Drawing.Color.FromArgb(CByte(180), CByte(190), CByte(204))
        lblSumSep3.Appearance.Options.UseForeColor = True
        lblSumSep3.Margin = New Windows.Forms.Padding(8, 2, 8, 2)
        lblSumSep3.Name = "lblSumSep3"
        lblSumSep3.Text = "｜"
        '
        ' lblSumRedirects
        '
        lblSumRedirects.Appearance.Font = New Drawing.Font("Yu Gothic UI", 9F, Drawing.FontStyle.Bold)
        lblSumRedirects.Appearance.Options.UseFont = True
        lblSumRedirects.Margin = New Windows.Forms.Padding(0, 2, 0, 2)
        lblSumRedirects.Name = "lblSumRedirects"
        lblSumRedirects.Text = "リダイレクト：0"
        '
        ' lblSumSep4
        '
        lblSumSep4.Appearance.ForeColor = Drawing.Color.FromArgb(CByte(180), CByte(190), CByte(204))
        lblSumSep4.Appearance.Options.UseForeColor = True
        lblSumSep4.Margin = New Windows.Forms.Padding(8, 2, 8, 2)
        lblSumSep4.Name = "lblSumSep4"
        lblSumSep4.Text = "｜"
        '
        ' lblSumMixed
        '
        lblSumMixed.Appearance.Font = New Drawing.Font("Yu Gothic UI", 9F, Drawing.FontStyle.Bold)
        lblSumMixed.Appearance.Options.UseFont = True
        lblSumMixed.Margin = New Windows.Forms.Padding(0, 2, 0, 2)
        lblSumMixed.Name = "lblSumMixed"
        lblSumMixed.Text = "HTTP混在：0"
        '
        ' lblSumMeta
        '
        lblSumMeta.Appearance.Font = New Drawing.Font("Yu Gothic UI", 8.5F)
        lblSumMeta.Appearance.ForeColor = Drawing.Color.FromArgb(CByte(100), CByte(116), CByte(139))
        lblSumMeta.Appearance.Options.UseFont = True
        lblSumMeta.Appearance.Options.UseForeColor = True
        lblSumMeta.Appearance.Options.UseTextOptions = True
        lblSumMeta.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        lblSumMeta.Appearance.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
        lblSumMeta.AutoEllipsis = True
        lblSumMeta.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        lblSumMeta.Dock = Windows.Forms.DockStyle.Fill
        lblSumMeta.Margin = New Windows.Forms.Padding(12, 0, 0, 0)
        lblSumMeta.Name = "lblSumMeta"
        lblSumMeta.Text = "総チェック：0 件 ｜ 経過時間：00:00"
        '
        ' pnlMainContent
        '
        pnlMainContent.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        pnlMainContent.Controls.Add(gridResults)
        pnlMainContent.Controls.Add(tabResultFilter)
        pnlMainContent.Dock = Windows.Forms.DockStyle.Fill
        pnlMainContent.Location = New Drawing.Point(0, 144)
        pnlMainContent.Name = "pnlMainContent"
        pnlMainContent.Padding = New Windows.Forms.Padding(10, 2, 10, 8)
        pnlMainContent.Size = New Drawing.Size(1000, 588)
        pnlMainContent.TabIndex = 2
        '
        ' tabResultFilter
        '
        tabResultFilter.Dock = Windows.Forms.DockStyle.Top
        tabResultFilter.Location = New Drawing.Point(10, 2)
        tabResultFilter.Name = "tabResultFilter"
        tabResultFilter.SelectedTabPage = tpErrorsOnly
        tabResultFilter.Size = New Drawing.Size(980, 34)
        tabResultFilter.TabIndex = 0
        tabResultFilter.TabPages.AddRange(New DevExpress.XtraTab.XtraTabPage() {tpErrorsOnly, tpBrokenImages, tpRedirects, tpAllResults})
        tabResultFilter.ToolTipController = toolTipControllerMain
        '
        ' tpErrorsOnly
        '
        tpErrorsOnly.ImageOptions.SvgImageColorizationMode = DevExpress.Utils.SvgImageColorizationMode.Default
        tpErrorsOnly.ImageOptions.SvgImageSize = New Drawing.Size(14, 14)
        tpErrorsOnly.Name = "tpErrorsOnly"
        tpErrorsOnly.Size = New Drawing.Size(976, 4)
        tpErrorsOnly.Text = "エラーのみ (0)"
        '
        ' tpBrokenImages
        '
        tpBrokenImages.ImageOptions.SvgImageColorizationMode = DevExpress.Utils.SvgImageColorizationMode.Default
        tpBrokenImages.ImageOptions.SvgImageSize = New Drawing.Size(14, 14)
        tpBrokenImages.Name = "tpBrokenImages"
        tpBrokenImages.Size = New Drawing.Size(976, 4)
        tpBrokenImages.Text = "画像切れ (0)"
        '
        ' tpRedirects
        '
        tpRedirects.ImageOptions.SvgImageColorizationMode = DevExpress.Utils.SvgImageColorizationMode.Default
        tpRedirects.ImageOptions.SvgImageSize = New Drawing.Size(14, 14)
        tpRedirects.Name = "tpRedirects"
        tpRedirects.Size = New Drawing.Size(976, 4)
        tpRedirects.Text = "リダイレクト(3xx) (0)"
        '
        ' tpAllResults
        '
        tpAllResults.ImageOptions.SvgImageColorizationMode = DevExpress.Utils.SvgImageColorizationMode.Default
        tpAllResults.ImageOptions.SvgImageSize = New Drawing.Size(14, 14)
        tpAllResults.Name = "tpAllResults"
        tpAllResults.Size = New Drawing.Size(976, 4)
        tpAllResults.Text = "全チェック結果 (0)"
        '
        ' gridResults
        '
        gridResults.Dock = Windows.Forms.DockStyle.Fill
        gridResults.Location = New Drawing.Point(10, 36)
        gridResults.MainView = gvResults
        gridResults.MenuManager = barManagerMain
        gridResults.Name = "gridResults"
        gridResults.Size = New Drawing.Size(980, 544)
        gridResults.TabIndex = 1
        gridResults.ToolTipController = toolTipControllerMain
        gridResults.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {gvResults})
        '
        ' gvResults
        '
        gvResults.Appearance.HeaderPanel.Font = New Drawing.Font("Yu Gothic UI", 9F, Drawing.FontStyle.Bold)
        gvResults.Appearance.HeaderPanel.Options.UseFont = True
        gvResults.Appearance.Row.Options.UseTextOptions = True
        gvResults.Appearance.Row.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
        gvResults.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {colStatusLabel, colHttpStatus, colCategory, colTargetUrl, colSourcePageUrl, colLinkText, colDetailReason, colResponseTimeMs, colCacheDisplay})
        gvResults.FocusRectStyle = DevExpress.XtraGrid.Views.Grid.DrawFocusRectStyle.RowFocus
        gvResults.GridControl = gridResults
        gvResults.Name = "gvResults"
        gvResults.OptionsBehavior.Editable = False
        gvResults.OptionsBehavior.ReadOnly = True
        gvResults.OptionsFind.AlwaysVisible = True
        gvResults.OptionsFind.FindNullPrompt = "URL・発生元ページ・詳細原因で絞り込み検索..."
        gvResults.OptionsFind.ShowClearButton = True
        gvResults.OptionsFind.ShowCloseButton = False
        gvResults.OptionsFind.ShowFindButton = True
        gvResults.OptionsSelection.EnableAppearanceFocusedCell = False
        gvResults.OptionsView.ColumnAutoWidth = False
        gvResults.OptionsView.EnableAppearanceEvenRow = True
        gvResults.OptionsView.ShowFilterPanelMode = DevExpress.XtraGrid.Views.Base.ShowFilterPanelMode.Never
        gvResults.OptionsView.ShowGroupPanel = False
        gvResults.OptionsView.ShowIndicator = False
        gvResults.RowHeight = -1
        '
        ' colStatusLabel
        '
        colStatusLabel.Caption = "状態"
        colStatusLabel.FieldName = "StatusLabel"
        colStatusLabel.Name = "colStatusLabel"
        colStatusLabel.Visible = True
        colStatusLabel.VisibleIndex = 0
        colStatusLabel.Width = 102
        '
        ' colHttpStatus
        '
        colHttpStatus.AppearanceCell.Options.UseTextOptions = True
        colHttpStatus.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        colHttpStatus.Caption = "HTTP"
        colHttpStatus.FieldName = "HttpStatusDisplay"
        colHttpStatus.Name = "colHttpStatus"
        colHttpStatus.Visible = True
        colHttpStatus.VisibleIndex = 1
        colHttpStatus.Width = 48
        '
        ' colCategory
        '
        colCategory.Caption = "種別"
        colCategory.FieldName = "CategoryLabel"
        colCategory.Name = "colCategory"
        colCategory.Visible = True
        colCategory.VisibleIndex = 2
        colCategory.Width = 72
        '
        ' colTargetUrl
        '
        colTargetUrl.Caption = "リンク先URL"
        colTargetUrl.FieldName = "TargetUrl"
        colTargetUrl.Name = "colTargetUrl"
        colTargetUrl.Visible = True
        colTargetUrl.VisibleIndex = 3
        colTargetUrl.Width = 194
        '
        ' colSourcePageUrl
        '
        colSourcePageUrl.Caption = "発生元ページURL"
        colSourcePageUrl.FieldName = "SourcePageUrl"
        colSourcePageUrl.Name = "colSourcePageUrl"
        colSourcePageUrl.Visible = True
        colSourcePageUrl.VisibleIndex = 4
        colSourcePageUrl.Width = 170
        '
        ' colLinkText
        '
        colLinkText.Caption = "リンク文字"
        colLinkText.FieldName = "LinkText"
        colLinkText.Name = "colLinkText"
        colLinkText.Visible = True
        colLinkText.VisibleIndex = 5
        colLinkText.Width = 110
        '
        ' colDetailReason
        '
        colDetailReason.Caption = "詳細原因"
        colDetailReason.FieldName = "DetailReason"
        colDetailReason.Name = "colDetailReason"
        colDetailReason.Visible = True
        colDetailReason.VisibleIndex = 6
        colDetailReason.Width = 148
        '
        ' colResponseTimeMs
        '
        colResponseTimeMs.AppearanceCell.Options.UseTextOptions = True
        colResponseTimeMs.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        colResponseTimeMs.Caption = "応答時間"
        colResponseTimeMs.DisplayFormat.FormatString = "{0:N0} ms"
        colResponseTimeMs.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        colResponseTimeMs.FieldName = "ResponseTimeMs"
        colResponseTimeMs.Name = "colResponseTimeMs"
        colResponseTimeMs.Visible = True
        colResponseTimeMs.VisibleIndex = 7
        colResponseTimeMs.Width = 64
        '
        ' colCacheDisplay
        '
        colCacheDisplay.AppearanceCell.Options.UseTextOptions = True
        colCacheDisplay.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        colCacheDisplay.Caption = "重複省略"
        colCacheDisplay.FieldName = "CacheDisplay"
        colCacheDisplay.Name = "colCacheDisplay"
        colCacheDisplay.Visible = True
        colCacheDisplay.VisibleIndex = 8
        colCacheDisplay.Width = 64
        '
        ' tmrUiFlush
        '
        tmrUiFlush.Interval = 120
        '
        ' MainForm
        '
        AutoScaleDimensions = New Drawing.SizeF(96F, 96F)
        AutoScaleMode = Windows.Forms.AutoScaleMode.Dpi
        ClientSize = New Drawing.Size(1000, 760)
        Controls.Add(pnlMainContent)
        Controls.Add(pnlSummaryBar)
        Controls.Add(pnlAddressHero)
        Controls.Add(barDockControlLeft)
        Controls.Add(barDockControlRight)
        Controls.Add(barDockControlBottom)
        Controls.Add(barDockControlTop)
        MinimumSize = New Drawing.Size(880, 640)
        Name = "MainForm"
        StartPosition = Windows.Forms.FormStartPosition.CenterScreen
        Text = "サイト丸ごとリンク切れ・画像切れチェッカー by WELDALIA"
        CType(barManagerMain, ComponentModel.ISupportInitialize).EndInit()
        CType(repoProgressCrawl, ComponentModel.ISupportInitialize).EndInit()
        CType(popupGridMenu, ComponentModel.ISupportInitialize).EndInit()
        CType(pnlAddressHero, ComponentModel.ISupportInitialize).EndInit()
        pnlAddressHero.ResumeLayout(False)
        tblAddressHero.ResumeLayout(False)
        tblAddressHero.PerformLayout()
        CType(txtStartUrl.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(pnlSummaryBar, ComponentModel.ISupportInitialize).EndInit()
        pnlSummaryBar.ResumeLayout(False)
        tblSummaryBar.ResumeLayout(False)
        tblSummaryBar.PerformLayout()
        flpSummaryCounts.ResumeLayout(False)
        flpSummaryCounts.PerformLayout()
        CType(pnlMainContent, ComponentModel.ISupportInitialize).EndInit()
        pnlMainContent.ResumeLayout(False)
        CType(tabResultFilter, ComponentModel.ISupportInitialize).EndInit()
        tabResultFilter.ResumeLayout(False)
        CType(gridResults, ComponentModel.ISupportInitialize).EndInit()
        CType(gvResults, ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)
        PerformLayout()
    End Sub

End Class
