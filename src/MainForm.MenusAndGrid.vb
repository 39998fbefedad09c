' Connects the main window's toolbar, menus, tooltips and results grid to the crawl state held in
' fields such as _isRunning, _isRechecking, _cts, _results and _latestProgress. Check results are
' queued in _pendingResults, and a timer moves them onto the grid in capped batches on the UI
' thread. After each batch, the summary labels, tab captions, progress bar and status bar are
' redrawn from the latest progress snapshot. UpdateActionStates recomputes which commands are
' enabled from the busy flags, the cancellation state, the result count and the focused row, and
' several handlers call it after the state changes. User settings are loaded at startup, turned
' into crawl options, and saved back together with the window bounds and the last start URL.
Imports System.Threading
Imports DevExpress.Utils
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraTab
Imports SiteLinkChecker.Models
Imports SiteLinkChecker.Services

Partial Public Class MainForm
    Inherits XtraForm

#Region "ツールチップ設定"
    ''' <summary>
    ''' SuperToolTip（タイトル＋本文）を生成するヘルパー
    ''' カーソルを載せると表示されるツールチップを細かく設定します
    ''' </summary>
    Private Shared Sub SetSuperTip(ByVal control As BaseControl, ByVal title As String, ByVal body As String)
        ' Builds a title-plus-body tooltip. HTML is switched off so characters such as < or & in
        ' the text are shown literally rather than parsed as markup.
        Dim superTip As New SuperToolTip()
        superTip.AllowHtmlText = DefaultBoolean.False
        superTip.Items.Add(New ToolTipTitleItem() With {.Text = title})
        superTip.Items.Add(New ToolTipItem() With {.Text = body})
        control.SuperTip = superTip
    End Sub

    ''' <summary>
    ''' BarItem 用のツールチップ設定ヘルパー
    ''' </summary>
    Private Shared Sub SetBarItemTip(ByVal item As BarItem, ByVal title As String, ByVal body As String)
        ' Same construction as SetSuperTip, but for bar items, which take a BarItem rather than a
        ' BaseControl.
        Dim superTip As New SuperToolTip()
        superTip.AllowHtmlText = DefaultBoolean.False
        superTip.Items.Add(New ToolTipTitleItem() With {.Text = title})
        superTip.Items.Add(New ToolTipItem() With {.Text = body})
        item.SuperTip = superTip
    End Sub

    ''' <summary>
    ''' ツールバー・ボタン類のツールチップを設定する
    ''' 操作方法・ショートカットなど初心者が迷う点を補足した説明を表示する
    ''' </summary>
    Private Sub ConfigureTooltips()

        ' 起点URL入力欄
        SetSuperTip(txtStartUrl,
                    "起点URL入力",
                    "検査を開始するWebサイトのトップURLを入力します（例：https://example.com/）。" &
                    "Enterキーを押すとそのままチェックを開始します。")

        ' チェック開始ボタン
        SetSuperTip(btnStart,
                    "チェック開始（Enter / F5）",
                    "入力した起点URLからサイト内のページを巡回し、" &
                    "リンク切れ・画像切れ・ページ内リンク・HTTP混在を一括検査します。")

        ' 停止ボタン
        SetSuperTip(btnStop,
                    "停止",
                    "実行中の検査を安全に中断します。" &
                    "停止までに取得した検査結果はそのまま一覧で確認・出力できます。")

        ' チェック メニュー：チェック開始
        SetBarItemTip(bbiMenuStartCrawl,
                      "チェック開始（F5）",
                      "入力した起点URLからサイト内のページを巡回し、リンク切れ・画像切れを一括検査します。")

        ' チェック メニュー：停止
        SetBarItemTip(bbiMenuStopCrawl,
                      "停止",
                      "実行中の検査を安全に中断します。")

        ' 選択行を再チェック
        SetBarItemTip(bbiRecheckRow,
                      "選択行を再チェック",
                      "現在選択している1件を最新状態で再検査し、一覧と集計を更新します。")

        ' エクスポート系
        SetBarItemTip(bbiExportCsv,
                      "Excel対応CSV出力",
                      "検査結果をExcelで文字化けせず開けるCSVファイルとして保存します。")

        ' The body text here describes what the export produces; it does not configure the export
        ' itself.
        SetBarItemTip(bbiExportHtml,
                      "HTMLレポート出力",
                      "ブラウザで閲覧・共有できる検索・絞り込み機能付きのHTMLレポートを出力します。")

        ' 結果クリア
        SetBarItemTip(bbiClearResults,
                      "結果をクリア",
                      "現在一覧に表示されている検査結果と集計を初期状態へ戻します。")

        ' 設定
        SetBarItemTip(bbiSettings,
                      "詳細設定",
                      "巡回ページ上限・同時接続数・アクセス間隔・タイムアウト・検査対象ON/OFF・除外URLを設定します。")

        ' 終了
        SetBarItemTip(bbiExit,
                      "終了",
                      "アプリケーションを終了します。")

        ' ヘルプ
        SetBarItemTip(bsiToolbarHelp,
                      "ヘルプ",
                      "オンラインマニュアル・最新版確認・公式サイト・バージョン情報メニューを開きます。")
        ' These help texts describe destinations in words, but the handlers further down open
        ' OnlineManualUrl, LatestVersionUrl and DalrilinUrl, so a changed destination must be
        ' updated in both places.
        SetBarItemTip(bbiOpenManual,
                      "オンラインマニュアルを開く",
                      "オンラインマニュアル（https://www.vendor-site.example/help/site-link-checker.html）を既定のブラウザで開きます。")
        SetBarItemTip(bbiCheckLatest,
                      "最新版を確認",
                      "公開ページ（https://www.vendor-site.example/freesoft/）を既定のブラウザで開き、最新バージョンを確認します。")
        SetBarItemTip(bbiOpenSiriusSite,
                      "ORBIT9公式サイトを開く",
                      "HP作成ソフト ORBIT9 公式サイト（https://www.vendor-site.example/）を既定のブラウザで開きます。")
        SetBarItemTip(bbiAbout,
                      "バージョン情報",
                      "本ソフトウェアの正式名称・バージョン情報・提供元リンクを表示します。")
        SetBarItemTip(bbiSiriusCredit,
                      "クリックしてORBIT9公式サイトを開く",
                      "HP作成ソフト ORBIT9 公式サイト（https://www.vendor-site.example/）を既定のブラウザで開きます。")

        ' 右クリックメニュー（グリッド）
        SetBarItemTip(bbiShowDetail,
                      "詳細原因を表示...",
                      "選択行の発生元ページURL・リンク先URL・リンク文字・詳細原因を専用画面で確認します（行ダブルクリックでも開けます）。")
        ' The grid context-menu items below are enabled or disabled per row by
        ' UpdateSelectionDependentStates, so a tooltip can appear on an item that is currently
        ' greyed out.
        SetBarItemTip(bbiOpenSourcePage,
                      "発生元ページを開く",
                      "このリンクや画像が記述されている発生元ページを既定のブラウザで開きます。")
        SetBarItemTip(bbiOpenTargetUrl,
                      "リンク先URLを開く",
                      "リンク先・参照先URLを既定のブラウザで開いて実際の表示を確認します。")
        SetBarItemTip(bbiCopyTargetUrl,
                      "リンク先URLをコピー",
                      "選択行のリンク先URLをクリップボードへコピーします。")
        SetBarItemTip(bbiCopySourceUrl,
                      "発生元ページURLをコピー",
                      "選択行の発生元ページURLをクリップボードへコピーします。")
        SetBarItemTip(bbiCopyRowDetail,
                      "この行の詳細をコピー",
                      "状態・HTTPコード・URL・リンク文字・詳細原因を整形してクリップボードへコピーします。")

    End Sub

#End Region

#Region "ユーザー設定（引き継ぎ）"
    ''' <summary>
    ''' 起動時に前回保存されたユーザー設定を読み込み、エクスポート先フォルダと起点URLを復元する
    ''' </summary>
    Private Sub LoadAndApplyUserSettings()
        ' _userSettings becomes the shared settings object that BuildOptionsFromSettings, the
        ' settings dialog and SaveCurrentUserSettings read or mutate. RestoreWindowBoundsSafely
        ' passes the same object on, so it sees the loaded values only if this runs first.
        _userSettings = UserSettingsService.Load(Nothing)
        ' The export code works with _lastExportFolder, and SaveCurrentUserSettings copies it back
        ' into the settings object.
        _lastExportFolder = _userSettings.LastExportFolder
        ' 前回の起点URLをテキストボックスへ復元
        txtStartUrl.Text = _userSettings.LastStartUrl
    End Sub

    ''' <summary>メインフォームのウィンドウ位置を安全に復元する</summary>
    Private Sub RestoreWindowBoundsSafely()
        FormLocationHelper.RestoreMainFormBounds(Me, _userSettings)
    End Sub

    ''' <summary>終了時にフォームの状態やユーザー設定を保存する。失敗時はエラーメッセージを返す（成功時は空文字）</summary>
    Private Function SaveCurrentUserSettings() As String
        ' Any exception becomes the returned message, so callers only have to test for an empty
        ' string (success) versus text to show.
        Try
            ' ウィンドウ位置の記録
            FormLocationHelper.SaveMainFormBounds(Me, _userSettings)
            ' エクスポート履歴
            _userSettings.LastExportFolder = If(_lastExportFolder, String.Empty)
            ' 起点URLの記録
            _userSettings.LastStartUrl = If(txtStartUrl.Text, String.Empty).Trim()
            ' 保存実行
            Dim errMsg As String = String.Empty
            ' errMsg starts empty, so a save that leaves it untouched is reported to the caller as
            ' success.
            UserSettingsService.TrySave(_userSettings, errMsg, Nothing)
            Return errMsg
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function
#End Region

#Region "ツールバー"

    ''' <summary>
    ''' CanStartCrawl depends on the URL text being non-blank, so every edit re-evaluates the Start
    ''' button and menu item.
    ''' </summary>
    Private Sub txtStartUrl_EditValueChanged(sender As Object, e As EventArgs) Handles txtStartUrl.EditValueChanged, txtStartUrl.TextChanged
        UpdateActionStates()
    End Sub

    ''' <summary>停止ボタンの押下処理</summary>
    Private Sub btnStop_Click(sender As Object, e As EventArgs) Handles btnStop.Click
        RequestStopCrawl()
    End Sub

    ''' <summary>
    ''' メインメニュー：「停止」押下時
    ''' 現在のクロール処理を停止する
    ''' </summary>
    Private Sub bbiMenuStopCrawl_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbiMenuStopCrawl.ItemClick
        RequestStopCrawl()
    End Sub

    ''' <summary>
    ''' クロールの停止要求
    ''' </summary>
    Private Sub RequestStopCrawl()
        ' Cancellation is only requested while a crawl is running with a token source that has not
        ' yet been cancelled, so repeated clicks do nothing.
        If _isRunning AndAlso _cts IsNot Nothing AndAlso Not _cts.IsCancellationRequested Then
            ' Disabled at once for immediate feedback. UpdateActionStates reaches the same result
            ' because IsCancellationRequested makes isStopping true.
            btnStop.Enabled = False
            bbiMenuStopCrawl.Enabled = False
            SetStatusMessage("停止要求を受け付けました。終了処理を行っています...")
            ' Only signals the token; the crawl ends when its own code observes it, and results
            ' gathered so far remain in _results.
            _cts.Cancel()
        End If
    End Sub

    ''' <summary>
    ''' メインメニュー：「設定」押下時
    ''' 直近の検査が終了している場合に限り、設定画面を開く
    ''' </summary>
    Private Sub bbiSettings_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbiSettings.ItemClick
        OpenSettingsDialog()
    End Sub

    ''' <summary>
    ''' 設定画面を開く
    ''' 実行中は処理を行わない
    ''' </summary>
    Private Sub OpenSettingsDialog()
        ' Checked here as well as through bbiSettings.Enabled, so no caller can change settings
        ' during a crawl or recheck.
        If _isRunning OrElse _isRechecking Then Exit Sub
        Using dlg As New SettingsDialog(_userSettings)
            ' Only OK copies the dialog values into _userSettings; cancelling leaves the settings
            ' object as it was.
            If dlg.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                dlg.ApplyToSettings(_userSettings)
                ' The full save also writes the current window bounds, export folder and start
                ' URL, not only the dialog values.
                Dim saveError As String = SaveCurrentUserSettings()
                If String.IsNullOrEmpty(saveError) Then
                    SetStatusMessage("詳細設定を保存しました。")
                Else
                    XtraMessageBox.Show(Me, saveError, "設定保存エラー", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
            End If
        End Using
    End Sub

    ''' <summary>
    ''' メインメニュー：「結果をクリア」押下時
    ''' 表示中の検査結果・集計を初期状態に戻す
    ''' </summary>
    Private Sub bbiClearResults_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbiClearResults.ItemClick
        ' Nothing to clear when there are no results, and clearing while busy would race with
        ' incoming items.
        If _isRunning OrElse _isRechecking OrElse _results.Count = 0 Then Exit Sub

        ' The queue is emptied first so the next timer tick cannot re-add items from the cleared
        ' run.
        DrainPendingQueue()
        _results.Clear()
        ' A fresh progress object replaces the old one, so the summary and tab captions are
        ' rebuilt from its initial values.
        _latestProgress = New CrawlProgressInfo()

        UpdateSummaryAndTabs(_latestProgress, updateProgressStatus:=True)
        ' Reset directly because the progress bar only reflects a percentage and would otherwise
        ' keep its last value.
        beiProgress.EditValue = 0
        ' With no results left, export and clear become disabled.
        UpdateActionStates()
        SetStatusMessage("検査結果をクリアしました。")
    End Sub

    ''' <summary>
    ''' 画面下部のステータスバーにメッセージを表示する
    ''' </summary>
    Private Sub SetStatusMessage(ByVal message As String)
        bsiStatusMessage.Caption = message
    End Sub

    ''' <summary>
    ''' CSVエクスポート
    ''' </summary>
    Private Sub bbiExportCsv_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbiExportCsv.ItemClick
        ExportCsvReport()
    End Sub

    ''' <summary>
    ''' HTMLエクスポート
    ''' </summary>
    Private Sub bbiExportHtml_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbiExportHtml.ItemClick
        ExportHtmlReport()
    End Sub

    ''' <summary>
    ''' メインメニュー：「終了」押下時
    ''' アプリケーションを閉じる
    ''' </summary>
    Private Sub bbiExit_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbiExit.ItemClick
        Me.Close()
    End Sub

    ''' <summary>
    ''' ヘルプメニュー：「オンラインマニュアルを開く」押下時
    ''' 公開マニュアル（外部サイト）を既定のブラウザで開く
    ''' </summary>
    Private Sub bbiOpenManual_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbiOpenManual.ItemClick
        OpenUrlInBrowser(OnlineManualUrl)
    End Sub

    ''' <summary>
    ''' ヘルプメニュー：「最新版を確認」押下時
    ''' 公開ページを開いて利用者が最新かを安心して確認できるようにする
    ''' </summary>
    Private Sub bbiCheckLatest_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbiCheckLatest.ItemClick
        OpenUrlInBrowser(LatestVersionUrl)
    End Sub

    ''' <summary>
    ''' ヘルプメニュー：「公式サイトを開く」押下時
    ''' 既定のブラウザで公式サイトを開く
    ''' </summary>
    Private Sub bbiOpenSiriusSite_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbiOpenSiriusSite.ItemClick
        OpenUrlInBrowser(DalrilinUrl)
    End Sub

    ''' <summary>
    ''' ヘルプメニュー：「クリックして公式サイトを開く」押下時
    ''' 既定のブラウザで公式サイトを開く
    ''' </summary>
    Private Sub bbiSiriusCredit_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbiSiriusCredit.ItemClick
        OpenUrlInBrowser(DalrilinUrl)
    End Sub

    ''' <summary>
    ''' メインメニュー：「バージョン情報」押下時
    ''' バージョン情報テキストとリンク付きのバージョン情報ダイアログを表示する
    ''' </summary>
    Private Sub bbiAbout_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbiAbout.ItemClick
        Using af As New AboutForm()
            af.ShowDialog(Me)
        End Using
    End Sub

#End Region

#Region "読込・クロール制御"
    ''' <summary>
    ''' 検査を開始できる状態かどうかを判定する
    ''' </summary>
    Private Function CanStartCrawl() As Boolean
        ' A whitespace-only URL counts as empty, and starting is blocked while a crawl or a
        ' single-row recheck is in progress.
        Return Not _isRunning AndAlso Not _isRechecking AndAlso Not String.IsNullOrWhiteSpace(txtStartUrl.Text)
    End Function

#End Region

#Region "ステータス更新"

    ''' <summary>
    ''' 結果一覧を元にサマリー表示を丸ごと再計算する
    ''' </summary>
    Private Sub RecalculateSummaryFromResults()
        ' The existing snapshot is reused when present, so fields not recounted here (page counts,
        ' elapsed time, status) keep their values. Only the count fields are overwritten. For
        ' example, 3 results with 2 flagged IsError gives TotalErrorCount 2.
        Dim info As CrawlProgressInfo = If(_latestProgress, New CrawlProgressInfo())
        info.TotalCheckedItems = _results.Count
        info.TotalErrorCount = _results.AsEnumerable().Count(Function(x) x.IsError)
        info.BrokenLinkCount = _results.AsEnumerable().Count(Function(x) x.IsBrokenLink)
        info.BrokenImageCount = _results.AsEnumerable().Count(Function(x) x.IsImageBroken)
        info.RedirectCount = _results.AsEnumerable().Count(Function(x) x.IsRedirect)
        info.MixedContentCount = _results.AsEnumerable().Count(Function(x) x.IsMixedContent)
        _latestProgress = info
        ' updateProgressStatus False leaves the progress bar and status message untouched; only
        ' the counts and captions change.
        UpdateSummaryAndTabs(info, updateProgressStatus:=False)
    End Sub

#End Region

#Region "CrawlOptions"

    Private Function BuildOptionsFromSettings(startUrl As String) As CrawlOptions
        ' Falls back to default settings when none have been loaded, so options can still be
        ' built.
        Dim s As AppUserSettings = If(_userSettings, New AppUserSettings())
        Return New CrawlOptions() With {
             .StartUrl = startUrl,
             .MaxPages = s.MaxPages,
             .MaxConcurrency = s.MaxConcurrency,
             .RequestIntervalMs = s.RequestIntervalMs,
             .TimeoutSeconds = s.TimeoutSeconds,
             .ExcludePatterns = CrawlOptions.ParseExcludePatterns(s.ExcludePatternsText),
             .CheckInternalLinksAndAnchors = s.CheckInternalLinksAndAnchors,
             .CheckImages = s.CheckImages,
             .CheckCssAndJs = s.CheckCssAndJs,
             .CheckExternalLinks = s.CheckExternalLinks,
             .CheckMixedContent = s.CheckMixedContent
        }
    End Function
#End Region

#Region "検査に関する UI補助関数群"

    ''' <summary>
    ''' 画面上部メニュー・ツールバーの有効/無効を状態に応じて一括切り替える
    ''' </summary>
    Private Sub UpdateActionStates()
        ' Example: while running with cancellation already requested, isStopping is True, so
        ' canStop is False and canStart is False because _isRunning is set.
        Dim isBusy As Boolean = _isRunning OrElse _isRechecking
        Dim canStart As Boolean = CanStartCrawl()
        Dim isStopping As Boolean = _isRunning AndAlso _cts IsNot Nothing AndAlso _cts.IsCancellationRequested
        Dim canStop As Boolean = _isRunning AndAlso Not isStopping
        Dim hasResults As Boolean = _results.Count > 0
        ' Export and clear need both an idle state and at least one result.
        Dim canManageResults As Boolean = Not isBusy AndAlso hasResults

        btnStart.Enabled = canStart
        bbiMenuStartCrawl.Enabled = canStart
        ' The Start button's colours and icon follow its enabled state, so they must be updated
        ' together.
        ApplyStartButtonVisual(canStart)
        btnStop.Enabled = canStop
        bbiMenuStopCrawl.Enabled = canStop

        ' 再チェック実行中・クロール実行中は入力欄・設定を操作させない
        txtStartUrl.Properties.ReadOnly = isBusy
        bbiSettings.Enabled = Not isBusy
        bbiExportCsv.Enabled = canManageResults
        bbiExportHtml.Enabled = canManageResults
        bbiClearResults.Enabled = canManageResults

        ' 行選択依存メニュー
        UpdateSelectionDependentStates(GetSelectedResultItem())
    End Sub

    ''' <summary>
    ''' Enabled shows a filled primary colour with a white icon. Disabled sets Color.Empty and turns
    ''' the Use flags off, so the skin's default look returns.
    ''' </summary>
    Private Sub ApplyStartButtonVisual(ByVal isEnabled As Boolean)
        If isEnabled Then
            btnStart.Appearance.BackColor = ColorPrimaryBlue
            btnStart.Appearance.ForeColor = Color.White
            btnStart.Appearance.Options.UseBackColor = True
            btnStart.Appearance.Options.UseForeColor = True
            btnStart.ImageOptions.SvgImage = AppIconProvider.GetPlayWhiteIcon()
        Else
            btnStart.Appearance.BackColor = Color.Empty
            btnStart.Appearance.ForeColor = Color.Empty
            btnStart.Appearance.Options.UseBackColor = False
            btnStart.Appearance.Options.UseForeColor = False
            btnStart.ImageOptions.SvgImage = AppIconProvider.GetPlayIcon()
        End If
    End Sub

    ''' <summary>
    ''' The null-conditional access passes Nothing to IsHttpUrl when nothing is selected, but hasSel
    ''' short-circuits first. Detail and copy stay available while busy; recheck needs an idle state
    ''' and an HTTP target.
    ''' </summary>
    Private Sub UpdateSelectionDependentStates(ByVal selected As CheckResultItem)
        Dim isBusy As Boolean = _isRunning OrElse _isRechecking
        Dim hasSel As Boolean = selected IsNot Nothing
        bbiShowDetail.Enabled = hasSel
        bbiOpenSourcePage.Enabled = hasSel AndAlso IsHttpUrl(selected?.SourcePageUrl)
        bbiOpenTargetUrl.Enabled = hasSel AndAlso IsHttpUrl(selected?.TargetUrl)
        bbiCopyTargetUrl.Enabled = hasSel AndAlso Not String.IsNullOrWhiteSpace(selected?.TargetUrl)
        bbiCopySourceUrl.Enabled = hasSel AndAlso Not String.IsNullOrWhiteSpace(selected?.SourcePageUrl)
        bbiCopyRowDetail.Enabled = hasSel
        bbiRecheckRow.Enabled = (Not isBusy) AndAlso hasSel AndAlso IsHttpUrl(selected?.TargetUrl)
    End Sub

#End Region

#Region "検査メッセージキュー処理とサマリー更新"

    ''' <summary>
    ''' Each tick moves queued results onto the grid on the UI thread.
    ''' </summary>
    Private Sub tmrUiFlush_Tick(sender As Object, e As EventArgs) Handles tmrUiFlush.Tick
        FlushPendingToUi()
    End Sub

    ''' <summary>
    ''' キューに溜まった検査結果項目を UI スレッド上で一括反映する。
    ''' </summary>
    ''' <param name="flushAll">True: キュー内の全件を反映 / False: 1回 最大500件</param>
    Private Sub FlushPendingToUi(Optional ByVal flushAll As Boolean = False)
        ' キューから取得
        Dim batch As New List(Of CheckResultItem)()
        Dim item As CheckResultItem = Nothing
        ' The cap is tested before TryDequeue, so once 500 items are collected no further item is
        ' removed and lost; the rest waits for the next tick unless flushAll is set.
        Do While (flushAll OrElse batch.Count < 500) AndAlso _pendingResults.TryDequeue(item)
            batch.Add(item)
        Loop

        ' リストへの一括追加
        If batch.Count > 0 Then
            ' Batches the additions into one grid refresh. Finally guarantees EndDataUpdate runs
            ' even if an Add throws, so the grid is not left suspended.
            gvResults.BeginDataUpdate()
            Try
                For Each r As CheckResultItem In batch
                    _results.Add(r)
                Next
            Finally
                gvResults.EndDataUpdate()
            End Try
        End If

        ' サマリーの更新
        Dim latest As CrawlProgressInfo = Volatile.Read(_latestProgress)
        If latest IsNot Nothing Then
            UpdateSummaryAndTabs(latest, updateProgressStatus:=True)
        End If
    End Sub

    ''' <summary>
    ''' Removes and discards every queued item without touching _results.
    ''' </summary>
    Private Sub DrainPendingQueue()
        Dim discarded As CheckResultItem = Nothing
        Do While _pendingResults.TryDequeue(discarded)
        Loop
    End Sub

    ''' <summary>受け取った最新の進捗値で、サマリー情報とタブ見出しの件数を同時に更新する</summary>
    Private Sub UpdateSummaryAndTabs(ByVal info As CrawlProgressInfo, Optional ByVal updateProgressStatus As Boolean = True)

        ' サマリーカード
        ' ページ数
        lblSumPages.Text = "検査済ページ：" & info.CrawledPageCount.ToString("N0")
        ' リンク切れ
        lblSumBrokenLinks.Text = "リンク切れ：" & info.BrokenLinkCount.ToString("N0")
        ' Highlighted only when the count is above zero; zero restores the default colour.
        ' Redirects use the redirect colour instead of the error colour.
        ApplySummaryStateColor(lblSumBrokenLinks, info.BrokenLinkCount > 0, ColorErrorRowFg)
        ' 画像切れ
        lblSumBrokenImages.Text = "画像切れ：" & info.BrokenImageCount.ToString("N0")
        ApplySummaryStateColor(lblSumBrokenImages, info.BrokenImageCount > 0, ColorErrorRowFg)
        ' リダイレクト
        lblSumRedirects.Text = "リダイレクト：" & info.RedirectCount.ToString("N0")
        ApplySummaryStateColor(lblSumRedirects, info.RedirectCount > 0, ColorRedirectRowFg)
        ' HTTP混在
        lblSumMixed.Text = "HTTP混在：" & info.MixedContentCount.ToString("N0")
        ApplySummaryStateColor(lblSumMixed, info.MixedContentCount > 0, ColorErrorRowFg)
        ' 総チェック数・処理時間
        lblSumMeta.Text = String.Format("総チェック：{0:N0} 件 ｜ 経過時間：{1}", info.TotalCheckedItems, FormatElapsed(info.Elapsed))

        ' タブ見出し
        tpErrorsOnly.Text = "エラーのみ (" & info.TotalErrorCount.ToString("N0") & ")"
        ' Captions use the same flags as the tab filters, so each caption count matches the rows
        ' its filter shows.
        tpBrokenImages.Text = "画像切れ (" & info.BrokenImageCount.ToString("N0") & ")"
        tpRedirects.Text = "リダイレクト(3xx) (" & info.RedirectCount.ToString("N0") & ")"
        tpAllResults.Text = "全チェック結果 (" & info.TotalCheckedItems.ToString("N0") & ")"

        ' 進捗・ステータスバー
        If updateProgressStatus Then
            ' Clamped to 0–100: for example, 120 shows as 100 and -5 as 0.
            beiProgress.EditValue = Math.Max(0, Math.Min(100, info.ProgressPercent))
            ' A completed run shows totals and duration. A running one shows remaining queued
            ' pages. A blank message while not completed leaves the status text unchanged.
            If info.IsCompleted Then
                SetStatusMessage($"{info.StatusMessage}（{info.CrawledPageCount:N0}ページ / エラー {info.TotalErrorCount:N0}件 / 所要 {FormatElapsed(info.Elapsed)}）")
            ElseIf Not String.IsNullOrEmpty(info.StatusMessage) Then
                SetStatusMessage($"{info.StatusMessage}（残り {info.QueuedPageCount:N0}ページ / 経過 {FormatElapsed(info.Elapsed)}）")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Color.Empty with UseForeColor False returns the label to the skin's default colour.
    ''' </summary>
    Private Shared Sub ApplySummaryStateColor(ByVal label As LabelControl, ByVal isHighlighted As Boolean, ByVal highlightColor As Color)
        If isHighlighted Then
            label.Appearance.ForeColor = highlightColor
            label.Appearance.Options.UseForeColor = True
        Else
            label.Appearance.ForeColor = Color.Empty
            label.Appearance.Options.UseForeColor = False
        End If
    End Sub

    ''' <summary>
    ''' Under an hour, 90 seconds gives "01:30". From an hour up, total hours are used so days are
    ''' not lost: 26 h 5 m 3 s gives "26:05:03".
    ''' </summary>
    Private Shared Function FormatElapsed(ByVal elapsed As TimeSpan) As String
        If elapsed.TotalHours >= 1 Then
            Return $"{CInt(Math.Floor(elapsed.TotalHours)):00}:{elapsed.Minutes:00}:{elapsed.Seconds:00}"
        Else
            Return $"{elapsed.Minutes:00}:{elapsed.Seconds:00}"
        End If
    End Function

#End Region

#Region "タブフィルタ切り替え"
    ''' <summary>
    ''' The filter can change which row is focused, so command states are recomputed after it.
    ''' </summary>
    Private Sub tabResultFilter_SelectedPageChanged(sender As Object, e As TabPageChangedEventArgs) Handles tabResultFilter.SelectedPageChanged
        ApplyActiveTabFilter()
        UpdateActionStates()
    End Sub

    Private Sub ApplyActiveTabFilter()
        ' The filter criteria name CheckResultItem properties, so those property names must stay
        ' in step with these strings.
        If tabResultFilter.SelectedTabPage Is tpErrorsOnly Then
            gvResults.ActiveFilterString = "[IsError] = True"
        ElseIf tabResultFilter.SelectedTabPage Is tpBrokenImages Then
            gvResults.ActiveFilterString = "[IsImageBroken] = True"
        ElseIf tabResultFilter.SelectedTabPage Is tpRedirects Then
            gvResults.ActiveFilterString = "[IsRedirect] = True"
        Else
            ' The all-results tab clears the filter entirely.
            gvResults.ActiveFilterString = String.Empty
        End If
    End Sub
#End Region

#Region "グリッド配色"

    Private Sub gvResults_RowStyle(sender As Object, e As RowStyleEventArgs) Handles gvResults.RowStyle
        ' Negative handles are not data rows, so they keep their default style.
        If e.RowHandle < 0 Then Exit Sub
        Dim item As CheckResultItem = TryCast(gvResults.GetRow(e.RowHandle), CheckResultItem)
        If item Is Nothing Then Exit Sub

        ' Error outranks redirect, so an item flagged as both is coloured as an error.
        If item.IsError Then
            e.Appearance.BackColor = ColorErrorRowBg
            e.Appearance.ForeColor = ColorErrorRowFg
            e.Appearance.Options.UseBackColor = True
            e.Appearance.Options.UseForeColor = True
        ElseIf item.IsRedirect Then
            e.Appearance.BackColor = ColorRedirectRowBg
            e.Appearance.ForeColor = ColorRedirectRowFg
            e.Appearance.Options.UseBackColor = True
            e.Appearance.Options.UseForeColor = True
        Else
            e.Appearance.BackColor = ColorOkRowBg
            e.Appearance.ForeColor = ColorOkRowFg
            e.Appearance.Options.UseBackColor = True
            e.Appearance.Options.UseForeColor = True
        End If
    End Sub

#End Region

#Region "空状態の案内表示"

    ''' <summary>
    ''' グリッドが空のときのガイダンスを直接描画する
    ''' </summary>
    Private Sub gvResults_CustomDrawEmptyForeground(sender As Object, e As CustomDrawEventArgs) Handles gvResults.CustomDrawEmptyForeground
        Dim view As GridView = TryCast(sender, GridView)
        ' RowCount counts visible rows after filtering, so the guidance also appears when a tab
        ' filter or search hides every result.
        If view Is Nothing OrElse view.RowCount > 0 Then Exit Sub

        ' グリッド内に何も表示されていない場合でも何をすべきか案内するため、
        ' 現在の状態に応じて補足メッセージを切り替えて表示する
        Dim message As String
        ' Messages are chosen in priority order: running, no results at all, search text, then the
        ' active tab.
        If _isRunning Then
            message = "サイトを巡回・チェックしています..."
        ElseIf _results.Count = 0 Then
            message = "上の「起点URL」欄に検査したいサイトのトップURL（例：https://example.com/）を入力し、" & Environment.NewLine &
                      "右隣の［チェック開始］ボタン または Enter キーを押すと検査が始まります。" & Environment.NewLine & Environment.NewLine &
                      "※巡回ページ上限や検査対象・除外URLは上部ツールバーの［詳細設定］から変更できます。"

        ElseIf Not String.IsNullOrWhiteSpace(view.FindFilterText) Then
            message = "検索キーワードに一致する結果はありません。"
        ElseIf tabResultFilter.SelectedTabPage Is tpErrorsOnly Then
            message = "エラー（リンク切れ・画像切れ・HTTP混在など）は検出されませんでした。"
        ElseIf tabResultFilter.SelectedTabPage Is tpBrokenImages Then
            message = "画像切れは検出されませんでした。"
        ElseIf tabResultFilter.SelectedTabPage Is tpRedirects Then
            message = "リダイレクト（3xx）は検出されませんでした。"
        Else
            message = "表示する検査結果はありません。"
        End If

        ' The text area is inset from the grid edges and kept at least 100 by 80, so a very small
        ' grid still has room to draw.
        Dim area As New Rectangle(e.Bounds.Left + 24, e.Bounds.Top + 44, Math.Max(100, e.Bounds.Width - 48), Math.Max(80, e.Bounds.Height - 64))
        ' The font, brush and format are created and disposed on each paint.
        Using f As New Font("Yu Gothic UI", 9.5F, FontStyle.Regular)
            Using b As New SolidBrush(Color.FromArgb(100, 116, 139))
                Using sf As New StringFormat() With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Near}
                    e.Graphics.DrawString(message, f, b, area, sf)
                End Using
            End Using
        End Using
    End Sub

#End Region

#Region "ダブルクリックでリンク詳細を開く"

    Private Sub gvResults_FocusedRowObjectChanged(sender As Object, e As FocusedRowObjectChangedEventArgs) Handles gvResults.FocusedRowObjectChanged
        UpdateActionStates()
    End Sub

    ''' <summary>
    ''' Recomputed on every click. Only a left double-click on a data row opens the detail dialog.
    ''' </summary>
    Private Sub gvResults_RowClick(sender As Object, e As RowClickEventArgs) Handles gvResults.RowClick
        UpdateActionStates()
        ' ・ダブルクリック → 詳細ダイアログを開く
        If e.Button = MouseButtons.Left AndAlso e.Clicks = 2 AndAlso e.RowHandle >= 0 Then
            ShowSelectedRowDetailDialog()
        End If
    End Sub

    Private Sub gvResults_KeyDown(sender As Object, e As KeyEventArgs) Handles gvResults.KeyDown
        ' Enter キー → フォーカス行の詳細を開く
        If e.KeyCode = Keys.Enter AndAlso gvResults.FocusedRowHandle >= 0 Then
            ' Marked handled so the grid does not also apply its own Enter behaviour.
            e.Handled = True
            ShowSelectedRowDetailDialog()
        End If
    End Sub

    ''' <summary>グリッドで現在選択されている検査結果1件を返す（未選択時は Nothing）</summary>
    Private Function GetSelectedResultItem() As CheckResultItem
        ' A negative handle means no focused data row, so Nothing is returned.
        Dim idx As Integer = gvResults.FocusedRowHandle
        If idx < 0 Then Return Nothing
        Return TryCast(gvResults.GetRow(idx), CheckResultItem)
    End Function

    Private Sub ShowSelectedRowDetailDialog()
        Dim selected As CheckResultItem = GetSelectedResultItem()
        If selected Is Nothing Then Exit Sub
        ' Recheck inside the dialog is offered only when idle. The dialog receives
        ' RecheckItemAsync to perform it.
        Dim enableRecheck As Boolean = (Not _isRunning) AndAlso (Not _isRechecking)
        Using dlg As New LinkDetailDialog(selected, AddressOf RecheckItemAsync, enableRecheck)
            dlg.ShowDialog(Me)
        End Using
    End Sub

#End Region

End Class
