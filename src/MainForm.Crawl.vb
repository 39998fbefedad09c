' Runs a whole-site crawl from the form and rechecks single result rows, moving results produced
' during a run into the grid. StartCrawlAsync validates the URL, connectivity and the chosen check
' types, resets the result state, then builds a LinkCheckerService whose two callbacks only
' enqueue items into _pendingResults or swap the _latestProgress snapshot. tmrUiFlush runs for the
' length of the run, and FlushPendingToUi(True) does a last flush in Finally. A run generation
' counter, bumped once per run, makes callbacks from a superseded run discard their output.
' Rechecks are refused while a crawl or another recheck is active, and they replace the row at its
' existing index in _results.
Imports System.Collections.Concurrent
Imports System.Threading
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports SiteLinkChecker.Models
Imports SiteLinkChecker.Services

Partial Public Class MainForm
    Inherits XtraForm

    ' ==========================================
    ' 巡回検査の実行
    ' ==========================================
    Private Async Function StartCrawlAsync() As Task
        ' The guard runs before any validation, so a refused start leaves the URL box, results and
        ' status untouched.
        If Not CanStartCrawl() Then
            Return
        End If

        Dim startUri As Uri = Nothing
        Dim validationMessage As String = String.Empty
        ' TryCreateStartUri both normalizes the input and supplies the user-facing message; on
        ' failure focus goes back to the box for correction.
        If Not Services.UrlNormalizer.TryCreateStartUri(txtStartUrl.Text, startUri, validationMessage) Then
            XtraMessageBox.Show(Me, validationMessage, "URL入力エラー", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            txtStartUrl.Focus()
            Return
        End If

        ' Loopback targets skip the connectivity test, so a local server can still be crawled
        ' while offline.
        If Not Services.UserErrorHelper.IsLoopbackTarget(startUri) AndAlso Not Services.UserErrorHelper.IsNetworkAvailable() Then
            SetStatusMessage("オフラインのため検査を開始できません。接続を確認してください。")
            XtraMessageBox.Show(Me,
                                Services.UserErrorHelper.GetOfflineGuidanceMessage(),
                                "オフライン（ネットワーク未接続）",
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Exclamation)
            Return
        End If

        Dim options As CrawlOptions = BuildOptionsFromSettings(startUri.AbsoluteUri)
        ' Each check category is an independent flag; with all five off the run would check
        ' nothing, so the settings dialog is opened instead.
        If Not options.CheckInternalLinksAndAnchors AndAlso Not options.CheckImages AndAlso Not options.CheckCssAndJs AndAlso Not options.CheckExternalLinks AndAlso Not options.CheckMixedContent Then
            XtraMessageBox.Show(Me, "［詳細設定］で検査対象を1つ以上選択してください。", "設定確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            OpenSettingsDialog()
            Return
        End If

        ' The normalized URL is written back so the box shows what was crawled; _lastRunOptions
        ' keeps its start URL for later rechecks.
        txtStartUrl.Text = startUri.AbsoluteUri
        _lastRunOptions = options

        SaveCurrentUserSettings()
        ' The increment must come before DrainPendingQueue: callbacks of an older run then fail
        ' the generation test and stop enqueuing, and anything they had already queued is
        ' discarded.
        Dim generation As Integer = Interlocked.Increment(_runGeneration)
        DrainPendingQueue()
        _results.Clear()
        _latestProgress = New CrawlProgressInfo()
        UpdateSummaryAndTabs(_latestProgress, True)

        _isRunning = True
        UpdateActionStates()
        beiProgress.EditValue = 0
        SetStatusMessage("サイトの巡回を開始しています...")
        _cts = New CancellationTokenSource()
        tmrUiFlush.Start()

        Dim service As New LinkCheckerService(
            Sub(item As CheckResultItem)
                ' The callbacks never touch controls; a queue push or a reference swap is all they
                ' do, and output from a run superseded by a newer one is dropped.
                If Volatile.Read(_runGeneration) = generation Then
                    _pendingResults.Enqueue(item)
                End If
            End Sub,
            Sub(info As CrawlProgressInfo)
                If Volatile.Read(_runGeneration) = generation Then
                    ' Exchange swaps the whole snapshot at once, so a reader sees either the old
                    ' or the new object, never a mix.
                    Interlocked.Exchange(_latestProgress, info)
                End If
            End Sub)

        Dim finalProgress As CrawlProgressInfo = Nothing

        Try
            finalProgress = Await service.RunAsync(options, _cts.Token)
            Interlocked.Exchange(_latestProgress, finalProgress)
        Catch ex As Exception
            ' RunAsync 内で予期しないエラーが発生した場合のフォールバック
            XtraMessageBox.Show(Me,
                                "検査処理の実行中に予期しないエラーが発生しました。" & Environment.NewLine &
                                "ネットワーク接続やURL設定を確認のうえ、再度お試しください。" & Environment.NewLine &
                                Environment.NewLine &
                                "詳細：" & ex.Message,
                                "検査エラー",
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Error)
        Finally
            ' The timer is stopped before the final flush so the two flushes cannot interleave;
            ' the forced flush pushes whatever is still queued.
            tmrUiFlush.Stop()
            FlushPendingToUi(True)
            _isRunning = False
            If _cts IsNot Nothing Then
                Try
                    ' Cancel runs before Dispose so anything still holding the token sees it
                    ' cancelled; an exception from Cancel is ignored so cleanup continues.
                    _cts.Cancel()
                Catch
                End Try
                _cts.Dispose()
                _cts = Nothing
            End If
            ' If every result is non-error while the errors-only tab is selected, it switches to
            ' all results; for example, 10 OK rows would otherwise leave an empty grid.
            If _results.Count > 0 AndAlso _results.All(Function(x) Not x.IsError) AndAlso ReferenceEquals(tabResultFilter.SelectedTabPage, tpErrorsOnly) Then
                tabResultFilter.SelectedTabPage = tpAllResults
            End If
            UpdateActionStates()
            ' finalProgress stays Nothing only when RunAsync threw, which selects the
            ' error-interrupted status text.
            If finalProgress IsNot Nothing Then
                Dim doneState As String = If(finalProgress.WasCanceled, "検査中断", "検査完了")
                SetStatusMessage($"{doneState}：対象 {finalProgress.TotalCheckedItems:N0} 件 / エラー {finalProgress.TotalErrorCount:N0} 件（ダブルクリックで詳細表示）")
            Else
                SetStatusMessage("検査がエラーで中断されました。取得済み結果を表示しています。")
            End If
        End Try

        ' 検査完了後の起点エラー通知（キャンセル以外）
        If finalProgress IsNot Nothing AndAlso Not finalProgress.WasCanceled Then
            ' A start-page failure message takes precedence over the mid-run offline notice, so at
            ' most one dialog appears, and none after a cancel.
            If Not String.IsNullOrWhiteSpace(finalProgress.StartPageFailureMessage) Then
                Dim failureTitle As String = If(finalProgress.DetectedOffline, "オフライン（ネットワーク未接続）", "起点URLから巡回できませんでした")
                XtraMessageBox.Show(Me,
                                    finalProgress.StartPageFailureMessage,
                                    failureTitle,
                                    MessageBoxButtons.OK,
                                    MessageBoxIcon.Exclamation)
            ElseIf finalProgress.DetectedOffline Then
                ' 検査途中でオフラインを検出した場合の通知
                XtraMessageBox.Show(Me,
                                    "チェック実行中にネットワーク接続の切断（オフライン）が検出されました。" & Environment.NewLine &
                                    "一部のURLが「オフライン (未接続)」として記録されています。インターネット接続が回復してから再チェックをおすすめします。",
                                    "途中でオフラインを検出",
                                    MessageBoxButtons.OK,
                                    MessageBoxIcon.Exclamation)
            End If
        End If
    End Function

    ' ==========================================
    ' 単一行再チェック
    ' ==========================================
    Private Async Function RecheckSelectedRowAsync() As Task
        Dim targetItem As CheckResultItem = GetSelectedResultItem()
        If targetItem Is Nothing Then
            Return
        End If

        Await RecheckItemAsync(targetItem)
    End Function

    Private Async Function RecheckItemAsync(targetItem As CheckResultItem) As Task(Of CheckResultItem)
        ' Every refusal returns Nothing without a message, except the offline case below.
        If _isRunning OrElse _isRechecking Then
            Return Nothing
        End If

        If targetItem Is Nothing OrElse Not IsHttpUrl(targetItem.TargetUrl) Then
            Return Nothing
        End If

        Dim parsedUri As Uri = Nothing
        ' If the URL does not parse, the offline test is skipped and the recheck proceeds.
        If Uri.TryCreate(targetItem.TargetUrl, UriKind.Absolute, parsedUri) AndAlso
           Not Services.UserErrorHelper.IsLoopbackTarget(parsedUri) AndAlso
           Not Services.UserErrorHelper.IsNetworkAvailable() Then
            XtraMessageBox.Show(Me,
                                Services.UserErrorHelper.GetOfflineGuidanceMessage(),
                                "オフライン（ネットワーク未接続）",
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Exclamation)
            Return Nothing
        End If

        ' A new crawl clears _results, so an item from an earlier run is no longer found and
        ' nothing happens.
        Dim existingIndex As Integer = _results.IndexOf(targetItem)
        If existingIndex < 0 Then
            Return Nothing
        End If

        ' Current settings are used, anchored to the last run's start URL when one exists,
        ' otherwise to the item's own URL.
        Dim options As CrawlOptions = BuildOptionsFromSettings(If(_lastRunOptions IsNot Nothing, _lastRunOptions.StartUrl, targetItem.TargetUrl))

        _isRechecking = True
        UpdateActionStates()
        UseWaitCursor = True
        SetStatusMessage("再チェック中：" & targetItem.TargetUrl)

        Try
            ' CancellationToken.None means a single recheck cannot be cancelled from the form.
            Dim updatedItem As CheckResultItem = Await Services.LinkCheckerService.RecheckSingleItemAsync(targetItem, options, CancellationToken.None)
            ' Replacing at the captured index keeps row order; the summary is then recomputed from
            ' all results rather than adjusted.
            _results(existingIndex) = updatedItem
            gvResults.RefreshData()
            RecalculateSummaryFromResults()
            SetStatusMessage($"再チェック完了：[{updatedItem.StatusLabel}]（HTTP: {updatedItem.HttpStatusDisplay}）")
            Return updatedItem
        Catch ex As Exception
            XtraMessageBox.Show(Me,
                                "選択行の再チェック中にエラーが発生しました。" & Environment.NewLine &
                                Environment.NewLine &
                                "詳細：" & ex.Message,
                                "再チェックエラー",
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Exclamation)
            SetStatusMessage("選択行の再チェックに失敗しました。")
            Return Nothing
        Finally
            ' Runs on both success and failure, so the busy flag and wait cursor are always
            ' restored.
            UseWaitCursor = False
            _isRechecking = False
            UpdateActionStates()
        End Try
    End Function

End Class
