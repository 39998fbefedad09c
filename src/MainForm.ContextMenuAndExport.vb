' Drives the result grid's right-click menu and the CSV and HTML report exports. A right-click
' focuses the row under the pointer, and every menu command then reads that row through
' GetSelectedResultItem. Browser launches and clipboard writes are wrapped so that failures end in
' a message box instead of an exception. Both exports share the same guards, the
' last-export-folder memory and the timestamped default file name. Closing the form cancels a
' running check through _cts and saves the user settings.
Imports System.ComponentModel
Imports System.Threading
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo
Imports SiteLinkChecker.Models
Imports SiteLinkChecker.Services

Partial Public Class MainForm
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Only the right button opens the menu. The row under the pointer is focused first, so every
    ''' command acts on the clicked row rather than on the row that was focused before.
    ''' </summary>
    Private Sub gvResults_MouseUp(sender As Object, e As MouseEventArgs) Handles gvResults.MouseUp
        If e.Button <> MouseButtons.Right Then
            Return
        End If

        Dim hitInfo As GridHitInfo = gvResults.CalcHitInfo(e.Location)
        Dim selectedItem As CheckResultItem = Nothing

        If hitInfo.InRow OrElse hitInfo.InRowCell Then
            gvResults.FocusedRowHandle = hitInfo.RowHandle
            selectedItem = GetSelectedResultItem()
        End If

        ' Clicks on headers, empty space or rows without a result item show no menu at all.
        If selectedItem Is Nothing Then
            Return
        End If

        UpdateSelectionDependentStates(selectedItem)
        popupGridMenu.ShowPopup(gridResults.PointToScreen(e.Location))
    End Sub

    ''' <summary>
    ''' Selection is checked again here because the menu can open without the MouseUp path. With no
    ''' item, the menu states are still refreshed before the popup is cancelled.
    ''' </summary>
    Private Sub popupGridMenu_BeforePopup(sender As Object, e As CancelEventArgs) Handles popupGridMenu.BeforePopup
        Dim selectedItem = GetSelectedResultItem()
        UpdateSelectionDependentStates(selectedItem)
        If selectedItem Is Nothing Then
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Once the menu closes, the states go back to their general, not row-specific, values.
    ''' </summary>
    Private Sub popupGridMenu_CloseUp(sender As Object, e As EventArgs) Handles popupGridMenu.CloseUp
        UpdateActionStates()
    End Sub

    Private Sub bbiShowDetail_ItemClick(sender As Object, e As ItemClickEventArgs) Handles bbiShowDetail.ItemClick
        ShowSelectedRowDetailDialog()
    End Sub

    Private Sub bbiOpenSourcePage_ItemClick(sender As Object, e As ItemClickEventArgs) Handles bbiOpenSourcePage.ItemClick
        Dim selectedItem = GetSelectedResultItem()
        If selectedItem IsNot Nothing Then
            OpenUrlInBrowser(selectedItem.SourcePageUrl)
        End If
    End Sub

    Private Sub bbiOpenTargetUrl_ItemClick(sender As Object, e As ItemClickEventArgs) Handles bbiOpenTargetUrl.ItemClick
        Dim selectedItem = GetSelectedResultItem()
        If selectedItem IsNot Nothing Then
            OpenUrlInBrowser(selectedItem.TargetUrl)
        End If
    End Sub

    Private Sub bbiCopyTargetUrl_ItemClick(sender As Object, e As ItemClickEventArgs) Handles bbiCopyTargetUrl.ItemClick
        Dim selectedItem = GetSelectedResultItem()
        ' Blank URLs are skipped without a message, so the clipboard keeps its old contents.
        If selectedItem IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(selectedItem.TargetUrl) Then
            CopyToClipboardSafely(selectedItem.TargetUrl, "リンク先URLをコピーしました。")
        End If
    End Sub

    Private Sub bbiCopySourceUrl_ItemClick(sender As Object, e As ItemClickEventArgs) Handles bbiCopySourceUrl.ItemClick
        Dim selectedItem = GetSelectedResultItem()
        If selectedItem IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(selectedItem.SourcePageUrl) Then
            CopyToClipboardSafely(selectedItem.SourcePageUrl, "発生元ページURLをコピーしました。")
        End If
    End Sub

    Private Sub bbiCopyRowDetail_ItemClick(sender As Object, e As ItemClickEventArgs) Handles bbiCopyRowDetail.ItemClick
        Dim selectedItem = GetSelectedResultItem()
        If selectedItem IsNot Nothing Then
            CopyToClipboardSafely(selectedItem.ToDetailClipboardText(), "選択行の詳細情報をコピーしました。")
        End If
    End Sub

    Private Shared Function IsHttpUrl(url As String) As Boolean
        If String.IsNullOrWhiteSpace(url) Then
            Return False
        End If

        Return url.StartsWith("http://", StringComparison.OrdinalIgnoreCase) OrElse
               url.StartsWith("https://", StringComparison.OrdinalIgnoreCase)
    End Function

    Private Sub OpenUrlInBrowser(url As String)
        ' Only http and https values reach the shell, and anything else is ignored without a
        ' message. This stops a stored value from launching a local file or another protocol
        ' handler.
        If Not IsHttpUrl(url) Then
            Return
        End If

        Try
            Dim psi As New ProcessStartInfo(url) With {.UseShellExecute = True}
            ' Process.Start can return Nothing when the shell hands the URL to an existing
            ' process. Disposing the returned handle only frees it and does not close the browser.
            Dim browserProcess = Process.Start(psi)
            If browserProcess IsNot Nothing Then
                browserProcess.Dispose()
            End If
        Catch ex As Exception
            XtraMessageBox.Show(
                Me,
                "既定のWebブラウザを起動できませんでした。" & Environment.NewLine &
                "URLを右クリックメニューからコピーしてブラウザへ貼り付けてご確認ください。" & Environment.NewLine &
                Environment.NewLine &
                "詳細：" & ex.Message,
                "ブラウザ起動エラー",
                MessageBoxButtons.OK,
                MessageBoxIcon.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Each attempt gives SetDataObject its own 3 tries with 50 ms between them, then sleeps 40 ms
    ''' after a failure. Three failed attempts mean up to 9 tries and 120 ms of extra sleep before
    ''' the warning appears. The status hint is set only on success.
    ''' </summary>
    Private Sub CopyToClipboardSafely(textToCopy As String, statusHint As String)
        Dim lastError As Exception = Nothing
        For attempt = 1 To 3
            Try
                Clipboard.SetDataObject(textToCopy, True, 3, 50)
                SetStatusMessage(statusHint)
                Return
            Catch ex As Exception
                lastError = ex
                Threading.Thread.Sleep(40)
            End Try
        Next

        ' lastError is set by every failed attempt, so the detail line holds the message of the
        ' final failure.
        XtraMessageBox.Show(
            Me,
            "クリップボードが別のアプリで使用中のためコピーできませんでした。" & Environment.NewLine &
            "少し待ってから再度お試しください。" & Environment.NewLine &
            Environment.NewLine &
            "詳細：" & If(lastError IsNot Nothing, lastError.Message, String.Empty),
            "コピーエラー",
            MessageBoxButtons.OK,
            MessageBoxIcon.Warning)
    End Sub

    Private Sub ExportCsvReport()
        ' Exports are blocked while a check or recheck is running, or when there are no results.
        If _isRunning OrElse _isRechecking OrElse _results.Count = 0 Then
            Return
        End If

        Dim itemsToExport As List(Of CheckResultItem) = GetVisibleGridItems()
        ' The range question appears only when a grid filter hides rows. For example, 80 visible
        ' rows out of 1,200 results give a choice: Yes exports 80, No exports 1,200, and Cancel
        ' aborts.
        If itemsToExport.Count < _results.Count Then
            Dim rangeChoice = XtraMessageBox.Show(
                Me,
                $"現在表示中の絞り込み結果（{itemsToExport.Count:N0}件）のみを出力しますか？{Environment.NewLine}［いいえ］を選ぶと全チェック結果（{_results.Count:N0}件）を出力します。",
                "CSV出力範囲の選択",
                MessageBoxButtons.YesNoCancel,
                MessageBoxIcon.Question)
            If rangeChoice = DialogResult.Cancel Then
                Return
            End If
            If rangeChoice = DialogResult.No Then
                itemsToExport = _results.ToList()
            End If
        Else
            ' Without a filter the rows come from _results in stored order, not in the grid's
            ' current sort order.
            itemsToExport = _results.ToList()
        End If

        Using sfd As New SaveFileDialog()
            sfd.Title = "Excel対応CSVファイルを保存"
            sfd.Filter = "CSVファイル (*.csv)|*.csv"
            ' The starting folder comes from the last successful export, as resolved by
            ' UserSettingsService.
            sfd.InitialDirectory = UserSettingsService.ResolveInitialExportDirectory(_lastExportFolder)
            sfd.FileName = BuildDefaultReportFileName("csv")
            If sfd.ShowDialog(Me) <> DialogResult.OK Then
                Return
            End If

            Try
                ReportExporter.ExportCsv(sfd.FileName, itemsToExport)
                ' The folder is remembered only after ExportCsv returns, so a failed write leaves
                ' the previous folder in place.
                RememberExportFolder(sfd.FileName)
                SetStatusMessage("CSVファイルを出力しました：" & IO.Path.GetFileName(sfd.FileName))
                XtraMessageBox.Show(
                    Me,
                    "CSVファイルを出力しました（" & itemsToExport.Count.ToString("N0") & "件）。" & Environment.NewLine & sfd.FileName,
                    "CSV出力完了",
                    MessageBoxButtons.OK,
                    MessageBoxIcon.Information)
            Catch ex As Exception
                Dim msg = UserErrorHelper.FormatFileErrorMessage(ex, sfd.FileName, "CSVファイルの保存")
                ' Locked-file and permission errors get a warning icon, and all other failures get
                ' an error icon.
                Dim messageIcon = If(UserErrorHelper.IsFileInUseException(ex) OrElse UserErrorHelper.IsPermissionDeniedException(ex),
                              MessageBoxIcon.Warning,
                              MessageBoxIcon.Error)
                XtraMessageBox.Show(Me, msg, "CSV保存エラー", MessageBoxButtons.OK, messageIcon)
            End Try
        End Using
    End Sub

    Private Sub ExportHtmlReport()
        If _isRunning OrElse _isRechecking OrElse _results.Count = 0 Then
            Return
        End If

        Using sfd As New SaveFileDialog()
            sfd.Title = "HTMLレポートを保存"
            sfd.Filter = "HTMLレポート (*.html)|*.html"
            sfd.InitialDirectory = UserSettingsService.ResolveInitialExportDirectory(_lastExportFolder)
            sfd.FileName = BuildDefaultReportFileName("html")
            If sfd.ShowDialog(Me) <> DialogResult.OK Then
                Return
            End If

            Try
                ' The HTML report always contains every result, whatever the grid filter, together
                ' with the last run options and progress snapshot.
                ReportExporter.ExportHtmlReport(sfd.FileName, _lastRunOptions, _latestProgress, _results.ToList())
                RememberExportFolder(sfd.FileName)
                SetStatusMessage("HTMLレポートを出力しました：" & IO.Path.GetFileName(sfd.FileName))

                Dim openResult = XtraMessageBox.Show(
                    Me,
                    "HTMLレポートを出力しました。" & Environment.NewLine &
                    sfd.FileName & Environment.NewLine &
                    Environment.NewLine &
                    "今すぐブラウザで開きますか？",
                    "HTMLレポート出力完了",
                    MessageBoxButtons.YesNo,
                    MessageBoxIcon.Information)

                If openResult = DialogResult.Yes Then
                    ' This inner handler is kept apart so that a failed browser launch is not
                    ' reported as a failed save, since the file already exists.
                    Try
                        Dim psi As New ProcessStartInfo(sfd.FileName) With {.UseShellExecute = True}
                        Dim reportProcess = Process.Start(psi)
                        If reportProcess IsNot Nothing Then
                            reportProcess.Dispose()
                        End If
                    Catch ex As Exception
                        XtraMessageBox.Show(
                            Me,
                            "HTMLレポートは保存できましたが、ブラウザでの自動起動に失敗しました。" & Environment.NewLine &
                            "保存先フォルダから直接ファイルを開いてご確認ください。" & Environment.NewLine &
                            Environment.NewLine &
                            "保存先：" & sfd.FileName & Environment.NewLine &
                            "詳細：" & ex.Message,
                            "起動エラー",
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Exclamation)
                    End Try
                End If
            Catch ex As Exception
                Dim msg = UserErrorHelper.FormatFileErrorMessage(ex, sfd.FileName, "HTMLレポートの保存")
                Dim messageIcon = If(UserErrorHelper.IsFileInUseException(ex) OrElse UserErrorHelper.IsPermissionDeniedException(ex),
                              MessageBoxIcon.Warning,
                              MessageBoxIcon.Error)
                XtraMessageBox.Show(Me, msg, "HTMLレポート保存エラー", MessageBoxButtons.OK, messageIcon)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Every exception is swallowed here because this runs inside the export Try. Without that, a
    ''' settings problem after a good write would show a save-error dialog. The error text returned
    ''' by SaveCurrentUserSettings is ignored too.
    ''' </summary>
    Private Sub RememberExportFolder(savedFilePath As String)
        Try
            Dim directory = IO.Path.GetDirectoryName(savedFilePath)
            If Not String.IsNullOrWhiteSpace(directory) AndAlso IO.Directory.Exists(directory) Then
                _lastExportFolder = directory
                SaveCurrentUserSettings()
            End If
        Catch
        End Try
    End Sub

    Private Function GetVisibleGridItems() As List(Of CheckResultItem)
        ' Data row handles 0 to DataRowCount-1 are the rows that pass the active filter, in their
        ' displayed order. Rows that do not hold a CheckResultItem are skipped.
        Dim items As New List(Of CheckResultItem)(gvResults.DataRowCount)
        For rowHandle = 0 To gvResults.DataRowCount - 1
            Dim item = TryCast(gvResults.GetRow(rowHandle), CheckResultItem)
            If item IsNot Nothing Then
                items.Add(item)
            End If
        Next
        Return items
    End Function

    Private Function BuildDefaultReportFileName(extension As String) As String
        Dim hostPart As String = "site"
        Dim startUri As Uri = Nothing
        ' The host of an absolute StartUrl names the file. Missing options or an unparsable URL
        ' fall back to "site".
        If _lastRunOptions IsNot Nothing AndAlso Uri.TryCreate(_lastRunOptions.StartUrl, UriKind.Absolute, startUri) Then
            hostPart = startUri.Host
        End If

        ' Characters not allowed in file names, such as the colons of an IPv6 host, become
        ' underscores.
        For Each invalidChar In IO.Path.GetInvalidFileNameChars()
            hostPart = hostPart.Replace(invalidChar, "_"c)
        Next

        ' The second-resolution timestamp keeps repeated exports from proposing the same default
        ' name.
        Return $"LinkCheck_{hostPart}_{Date.Now:yyyyMMdd_HHmmss}.{extension}"
    End Function

    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Declining the prompt keeps the form open before settings are saved. Agreeing cancels the
        ' running check through its token and lets the close continue.
        If _isRunning Then
            Dim result = XtraMessageBox.Show(Me, "現在サイトチェックを実行中です。中断して終了しますか？", "終了確認", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If result <> DialogResult.Yes Then
                e.Cancel = True
                Return
            End If
            If _cts IsNot Nothing Then _cts.Cancel()
        End If

        ' Settings are saved on every close that is not cancelled. A non-empty returned string is
        ' treated as an error message to show.
        Dim saveError As String = SaveCurrentUserSettings()
        If Not String.IsNullOrEmpty(saveError) Then
            XtraMessageBox.Show(Me, saveError, "設定保存エラー", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes sure the base form is disposed even if disposing the designer components
        ' throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
