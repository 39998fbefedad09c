' Shows one link-check result in a read-only dialog and lets the user open or copy its URLs, copy
' a formatted summary, or recheck just this item. The constructor stores the item, callback and
' permission flag, sets icons and tooltips, then calls BindItem, which fills every field and
' decides which buttons are enabled. OnLoad sizes the buttons and footer for the current DPI and
' then positions the form inside its owner. The recheck handler awaits the callback, rebinds the
' returned item, and uses _isRechecking to block repeated clicks and closing while it waits. All
' open and copy handlers read _currentItem, so they always act on the most recently bound item.
Imports DevExpress.XtraEditors
Imports SiteLinkChecker.Models
Imports SiteLinkChecker.Services

''' <summary>
''' 一覧でダブルクリックした行のステータス詳細を読み取り専用で表示する詳細ダイアログ。
''' 発生元ページURL / リンク先URL / 最終到達URL / リンク文字・説明 / 詳細原因の5項目を表示し、
''' 各URLには「開く」「コピー」、下部アクションバーには「この項目を再チェック」「詳細をすべてコピー」「閉じる」を提供する。
''' </summary>
Public Class LinkDetailDialog

    ''' <summary>現在表示中の1件。</summary>
    Private _currentItem As CheckResultItem

    ''' <summary>単発再チェックを行うコールバック。大量チェックや一覧書き込みは行わない。</summary>
    Private ReadOnly _recheckCallback As Func(Of CheckResultItem, Task(Of CheckResultItem))

    ''' <summary>再チェック可能かどうか（実行中・ログ閲覧専用時は false）。</summary>
    Private ReadOnly _allowRecheck As Boolean

    ''' <summary>多重実行を防ぐための再チェック中フラグ。</summary>
    Private _isRechecking As Boolean

    ' ステータス色（淡色系）
    Private Shared ReadOnly ColorErrorBg As Color = Color.FromArgb(254, 242, 242)
    ''' <summary>
    ''' Each Bg/Fg pair is applied together in BindItem: the background goes to the header panel and
    ''' the foreground to the status title.
    ''' </summary>
    Private Shared ReadOnly ColorErrorFg As Color = Color.FromArgb(185, 28, 28)
    Private Shared ReadOnly ColorRedirectBg As Color = Color.FromArgb(255, 251, 235)
    Private Shared ReadOnly ColorRedirectFg As Color = Color.FromArgb(180, 83, 9)
    Private Shared ReadOnly ColorOkBg As Color = Color.FromArgb(240, 253, 250)
    Private Shared ReadOnly ColorOkFg As Color = Color.FromArgb(15, 118, 110)

    ''' <summary>
    ''' When recheckCallback is Nothing or allowRecheck is False, the recheck button stays disabled;
    ''' the other buttons work either way.
    ''' </summary>
    Public Sub New(item As CheckResultItem, Optional recheckCallback As Func(Of CheckResultItem, Task(Of CheckResultItem)) = Nothing, Optional allowRecheck As Boolean = True)
        InitializeComponent()

        ' タスクバーとタイトルバーに表示するアイコンを設定する。
        Dim appIcon As Icon = AppIconProvider.LoadApplicationIcon()
        If appIcon IsNot Nothing Then
            Me.Icon = appIcon
        End If

        ' A Nothing item is replaced by an empty CheckResultItem, so later code can read
        ' _currentItem without null checks.
        _currentItem = If(item, New CheckResultItem())
        ' 単発再チェックのコールバックを保持する
        _recheckCallback = recheckCallback
        ' 再チェックを許可するかどうか（実行中・ログ閲覧専用のときは false）
        _allowRecheck = allowRecheck

        ' 操作ボタンに SVG アイコンを設定する
        ApplySvgIcons()
        ' 操作ボタン用スーパーティップを設定する
        ConfigureTooltips()

        ' BindItem must run after both readonly fields are assigned, because it calls
        ' UpdateRecheckButtonState, which reads them.
        BindItem(_currentItem)
    End Sub

    Protected Overrides Sub OnLoad(e As EventArgs)
        MyBase.OnLoad(e)
        ' DPI スケールに応じてボタン幅と縦位置の調整をまとめて行う
        AdjustLayoutForDpi(FormLocationHelper.GetDpiScale(Me))
        ' DPI を加味した上で、オーナーフォーム内に確実に収める
        FormLocationHelper.ApplyChildFormLocation(Me, Me.Owner)
    End Sub

    ''' <summary>
    ''' Focus is set in OnShown because a control can only take focus once the form is visible.
    ''' </summary>
    Protected Overrides Sub OnShown(e As EventArgs)
        MyBase.OnShown(e)
        ' 表示直後は「閉じる」ボタンにフォーカスを置く
        Me.btnClose.Focus()
    End Sub

    ' DPI が変化しても折り返しや重なりが起きないよう、ボタン幅と下部バーの縦位置を再計算する。
    Private Sub AdjustLayoutForDpi(dpiScale As Single)
        ' The scale is clamped to at least 1, so below 100% DPI the designer base sizes are kept.
        ' For example, 0.9 becomes 1.0.
        Dim appliedScale As Single = Math.Max(1.0F, dpiScale)

        ' ResumeLayout is in Finally, so layout is resumed even if a measurement throws.
        Me.SuspendLayout()
        Try
            ' 各行のボタンサイズを揃える（開く列 / コピー列 の2グループ）
            Dim openWidth As Integer = MeasureButtonWidth(Me.btnOpenSource, appliedScale, 82, hasIcon:=True)
            Dim copyWidth As Integer = MeasureButtonWidth(Me.btnCopySource, appliedScale, 90, hasIcon:=True)
            ' The larger of the scaled minimum and text height plus padding wins. At scale 1.5 the
            ' minimum is 42 px; a 17 px text gives 17+15=32, so the height is 42.
            Dim smallButtonHeight As Integer = Math.Max(CInt(Math.Ceiling(28.0F * appliedScale)),
                                                        TextRenderer.MeasureText("コピー", Me.btnCopySource.Appearance.Font).Height + CInt(Math.Ceiling(10.0F * appliedScale)))

            For Each openButton As DevExpress.XtraEditors.SimpleButton In New DevExpress.XtraEditors.SimpleButton() {Me.btnOpenSource, Me.btnOpenTarget, Me.btnOpenFinal}
                openButton.MinimumSize = New Size(openWidth, smallButtonHeight)
                openButton.Size = New Size(openWidth, smallButtonHeight)
            Next
            For Each copyButton As DevExpress.XtraEditors.SimpleButton In New DevExpress.XtraEditors.SimpleButton() {Me.btnCopySource, Me.btnCopyTarget, Me.btnCopyFinal}
                copyButton.MinimumSize = New Size(copyWidth, smallButtonHeight)
                copyButton.Size = New Size(copyWidth, smallButtonHeight)
            Next

            ' 下部アクションバーは再チェックボタンを高くし、チェック完了のフィードバック領域を固定する
            Dim footerButtonHeight As Integer = Math.Max(CInt(Math.Ceiling(34.0F * appliedScale)),
                                                        TextRenderer.MeasureText(Me.btnRecheck.Text, Me.btnRecheck.Appearance.Font).Height + CInt(Math.Ceiling(14.0F * appliedScale)))
            Dim feedbackHeight As Integer = Math.Max(CInt(Math.Ceiling(18.0F * appliedScale)),
                                                    TextRenderer.MeasureText("再チェック完了", Me.lblFeedback.Appearance.Font).Height + CInt(Math.Ceiling(4.0F * appliedScale)))
            Dim footerSpacing As Integer = CInt(Math.Ceiling(8.0F * appliedScale))
            ' The buttons start below the feedback label, with a scaled 8 px gap. This keeps the
            ' feedback area a fixed height above the buttons.
            Dim feedbackTop As Integer = Me.pnlFooter.Padding.Top + feedbackHeight + CInt(Math.Ceiling(8.0F * appliedScale))

            Me.lblFeedback.Height = feedbackHeight
            ' No bottom padding is added, so the panel ends exactly at the buttons' lower edge.
            Me.pnlFooter.Height = feedbackTop + footerButtonHeight
            Dim recheckWidth As Integer = MeasureButtonWidth(Me.btnRecheck, appliedScale, 186, hasIcon:=True)
            Dim copyAllWidth As Integer = MeasureButtonWidth(Me.btnCopyAll, appliedScale, 170, hasIcon:=True)
            Dim closeWidth As Integer = MeasureButtonWidth(Me.btnClose, appliedScale, 112, hasIcon:=False)
            Me.btnRecheck.SetBounds(0, feedbackTop, recheckWidth, footerButtonHeight)
            Me.btnCopyAll.SetBounds(recheckWidth + footerSpacing, feedbackTop, copyAllWidth, footerButtonHeight)
            ' The close button is right-aligned using the panel's client width at this moment,
            ' while recheck and copy-all are packed from the left.
            Me.btnClose.SetBounds(Me.pnlFooter.ClientSize.Width - closeWidth, feedbackTop, closeWidth, footerButtonHeight)
        Finally
            Me.ResumeLayout(True)
        End Try
    End Sub

    ' テキスト幅・アイコン幅・余白から、小数以下を残さずボタン横幅を計算する
    Private Shared Function MeasureButtonWidth(button As DevExpress.XtraEditors.SimpleButton, dpiScale As Single, baseMinWidth As Integer, hasIcon As Boolean) As Integer
        Dim textWidth As Integer = TextRenderer.MeasureText(button.Text, button.Appearance.Font).Width
        Dim iconWidth As Integer = If(hasIcon, CInt(Math.Ceiling(24.0F * dpiScale)), 0)
        Dim paddingWidth As Integer = CInt(Math.Ceiling(30.0F * dpiScale)) + iconWidth
        Return Math.Max(CInt(Math.Ceiling(baseMinWidth * dpiScale)), textWidth + paddingWidth)
    End Function

    ' 操作ボタンに SVG アイコンを設定する
    Private Sub ApplySvgIcons()
        Me.btnOpenSource.ImageOptions.SvgImage = AppIconProvider.GetOpenSourcePageIcon()
        Me.btnOpenTarget.ImageOptions.SvgImage = AppIconProvider.GetOpenTargetUrlIcon()
        Me.btnOpenFinal.ImageOptions.SvgImage = AppIconProvider.GetOpenTargetUrlIcon()
        Me.btnCopySource.ImageOptions.SvgImage = AppIconProvider.GetCopyUrlIcon()
        Me.btnCopyTarget.ImageOptions.SvgImage = AppIconProvider.GetCopyUrlIcon()
        Me.btnCopyFinal.ImageOptions.SvgImage = AppIconProvider.GetCopyUrlIcon()
        Me.btnRecheck.ImageOptions.SvgImage = AppIconProvider.GetRecheckIcon()
        Me.btnCopyAll.ImageOptions.SvgImage = AppIconProvider.GetCopyRowDetailIcon()
    End Sub

    ' 操作ボタン用スーパーティップを設定する
    Private Sub ConfigureTooltips()
        SetSuperTip(Me.btnOpenSource, "発生元ページを開く", "このリンクや画像が記述されている発生元ページを既定のブラウザで開きます。")
        SetSuperTip(Me.btnOpenTarget, "リンク先URLを開く", "リンク先・参照先URLを既定のブラウザで開いて実際の表示を確認します。")
        SetSuperTip(Me.btnOpenFinal, "最終到達URLを開く", "リダイレクト後の最終到達先URLを既定のブラウザで開きます。")
        SetSuperTip(Me.btnCopySource, "発生元ページURLをコピー", "発生元ページURLをクリップボードへコピーします。")
        SetSuperTip(Me.btnCopyTarget, "リンク先URLをコピー", "リンク先URLをクリップボードへコピーします。")
        SetSuperTip(Me.btnCopyFinal, "最終到達URLをコピー", "最終到達URLをクリップボードへコピーします。")
        SetSuperTip(Me.btnRecheck, "この項目を再チェック", "現在表示している1件を最新状態で単発再チェックし、一覧と詳細を即時更新します。")
        SetSuperTip(Me.btnCopyAll, "詳細をすべてコピー", "状態・HTTPコード・各URL・リンクテキスト・詳細原因を整形してクリップボードへコピーします。")
    End Sub

    ' SuperToolTip を生成してコントロールに割り当てる
    Private Shared Sub SetSuperTip(control As DevExpress.XtraEditors.BaseControl, title As String, body As String)
        Dim superTip As New DevExpress.Utils.SuperToolTip()
        ' HTML is turned off, so the title and body text are shown literally.
        superTip.AllowHtmlText = DevExpress.Utils.DefaultBoolean.False
        superTip.Items.Add(New DevExpress.Utils.ToolTipTitleItem() With {.Text = title})
        superTip.Items.Add(New DevExpress.Utils.ToolTipItem() With {.Text = body})
        control.SuperTip = superTip
    End Sub

    ''' <summary>
    ''' 指定した結果項目をエラー / リダイレクト / 正常 の3分類に分けてヘッダー表示し、
    ''' 5項目（発生元ページURL / リンク先URL / 最終到達URL / リンク文字・説明 / 詳細原因）を読み取り専用で反映する。
    ''' </summary>
    Private Sub BindItem(item As CheckResultItem)
        ' Reassigning _currentItem here means that after a recheck every handler acts on the new
        ' item.
        _currentItem = item

        ' ステータスの3分類（エラー / リダイレクト / 正常）をヘッダーの色に反映する
        If item.IsError Then
            pnlHeader.Appearance.BackColor = ColorErrorBg
            lblStatusTitle.Appearance.ForeColor = ColorErrorFg
        ElseIf item.IsRedirect Then
            pnlHeader.Appearance.BackColor = ColorRedirectBg
            lblStatusTitle.Appearance.ForeColor = ColorRedirectFg
        Else
            pnlHeader.Appearance.BackColor = ColorOkBg
            lblStatusTitle.Appearance.ForeColor = ColorOkFg
        End If
        ' Blank category or status labels show as "-", and a blank HTTP display shows as "---".
        lblStatusTitle.Text = $"[{If(String.IsNullOrWhiteSpace(item.CategoryLabel), "-", item.CategoryLabel)}] {If(String.IsNullOrWhiteSpace(item.StatusLabel), "-", item.StatusLabel)}（HTTP: {If(String.IsNullOrWhiteSpace(item.HttpStatusDisplay), "---", item.HttpStatusDisplay)}）"
        ' The cache note is appended only when UsedCache is set. N0 adds group separators per the
        ' current culture, so 1234 becomes "1,234 ms".
        lblStatusMeta.Text = $"応答時間: {item.ResponseTimeMs:N0} ms{If(item.UsedCache, "（重複URLのため結果再利用）", String.Empty)} ｜ 検査日時: {item.CheckedAt:yyyy/MM/dd HH:mm:ss}"


        ' URL欄はすべて読み取り専用。5項目を反映する
        Dim sourceUrlText As String = If(item.SourcePageUrl, String.Empty)
        Dim targetUrlText As String = If(item.TargetUrl, String.Empty)
        Dim finalUrlText As String = If(item.FinalUrl, String.Empty)
        Dim hasRedirectFinal As Boolean = Not String.IsNullOrWhiteSpace(finalUrlText) AndAlso
                                          Not String.Equals(finalUrlText, targetUrlText, StringComparison.OrdinalIgnoreCase)

        txtSourceUrl.Text = If(String.IsNullOrWhiteSpace(sourceUrlText), "(なし)", sourceUrlText)
        ' Opening needs an http/https prefix, but copying only needs non-blank text, so a non-http
        ' URL can be copied but not opened. The "(なし)" placeholder only appears in the textbox and
        ' is never copied.
        btnOpenSource.Enabled = IsHttpUrl(sourceUrlText)
        btnCopySource.Enabled = Not String.IsNullOrWhiteSpace(sourceUrlText)

        txtTargetUrl.Text = If(String.IsNullOrWhiteSpace(targetUrlText), "(なし)", targetUrlText)
        btnOpenTarget.Enabled = IsHttpUrl(targetUrlText)
        btnCopyTarget.Enabled = Not String.IsNullOrWhiteSpace(targetUrlText)

        ' When the final URL is blank or equal to the target, the placeholder is shown and both
        ' final-URL buttons are disabled.
        txtFinalUrl.Text = If(hasRedirectFinal, finalUrlText, "(リダイレクトなし)")
        btnOpenFinal.Enabled = hasRedirectFinal AndAlso IsHttpUrl(finalUrlText)
        btnCopyFinal.Enabled = hasRedirectFinal

        txtLinkText.Text = If(String.IsNullOrWhiteSpace(item.LinkText), "(なし)", item.LinkText)
        ' 既存の詳細原因はひな型・説明・候補操作を削減せず、そのまま表示する
        txtDetailReason.Text = If(item.DetailReason, String.Empty)

        ' 再チェックボタンの有効/無効を状態に合わせる
        UpdateRecheckButtonState()
    End Sub

    ' 再チェックボタンの有効/無効状態を、実行中・許可フラグ・コールバック・対象URLの有無に従って更新する
    Private Sub UpdateRecheckButtonState()
        ' All four conditions must hold for recheck to be enabled. Close is disabled while a
        ' recheck is awaited, so the dialog stays open until the result is bound.
        btnRecheck.Enabled = (Not _isRechecking) AndAlso _allowRecheck AndAlso _recheckCallback IsNot Nothing AndAlso IsHttpUrl(_currentItem.TargetUrl)
        btnClose.Enabled = Not _isRechecking
    End Sub

    ' 発生元ページを開く
    Private Sub btnOpenSource_Click(sender As Object, e As EventArgs) Handles btnOpenSource.Click
        ' The raw item value is passed on, and OpenUrlInBrowser checks the scheme again before
        ' opening.
        OpenUrlInBrowser(_currentItem.SourcePageUrl)
    End Sub

    ' リンク先URLを開く
    Private Sub btnOpenTarget_Click(sender As Object, e As EventArgs) Handles btnOpenTarget.Click
        OpenUrlInBrowser(_currentItem.TargetUrl)
    End Sub

    ' 最終到達URLを開く
    Private Sub btnOpenFinal_Click(sender As Object, e As EventArgs) Handles btnOpenFinal.Click
        OpenUrlInBrowser(_currentItem.FinalUrl)
    End Sub

    ' 発生元ページURLをコピーする
    Private Sub btnCopySource_Click(sender As Object, e As EventArgs) Handles btnCopySource.Click
        CopyToClipboardSafely(_currentItem.SourcePageUrl, "発生元ページURLをコピーしました。")
    End Sub

    ' リンク先URLをコピーする
    Private Sub btnCopyTarget_Click(sender As Object, e As EventArgs) Handles btnCopyTarget.Click
        CopyToClipboardSafely(_currentItem.TargetUrl, "リンク先URLをコピーしました。")
    End Sub

    ' 最終到達URLをコピーする
    Private Sub btnCopyFinal_Click(sender As Object, e As EventArgs) Handles btnCopyFinal.Click
        CopyToClipboardSafely(_currentItem.FinalUrl, "最終到達URLをコピーしました。")
    End Sub

    ' 詳細情報をすべてコピーする（状態・HTTPコード・各URL・リンクテキスト・詳細原因）
    Private Sub btnCopyAll_Click(sender As Object, e As EventArgs) Handles btnCopyAll.Click
        ' The summary text comes from the item itself, and it is skipped like any other blank
        ' text.
        CopyToClipboardSafely(_currentItem.ToDetailClipboardText(), "詳細情報をすべてクリップボードへコピーしました。")
    End Sub

    ' http/https で始まる有効なURLかどうかを判定する
    Private Shared Function IsHttpUrl(url As String) As Boolean
        If String.IsNullOrWhiteSpace(url) Then Return False
        Return url.StartsWith("http://", StringComparison.OrdinalIgnoreCase) OrElse
               url.StartsWith("https://", StringComparison.OrdinalIgnoreCase)
    End Function

    '指定URLを既定のWebブラウザで開く
    Private Sub OpenUrlInBrowser(url As String)
        If Not IsHttpUrl(url) Then
            Return
        End If
        Try
            ' With UseShellExecute, the URL goes to the system's default handler. Process.Start
            ' can return Nothing when no new process is started, hence the null check before
            ' Dispose.
            Dim startInfo As New ProcessStartInfo(url) With {.UseShellExecute = True}
            Dim proc As Process = Process.Start(startInfo)
            If proc IsNot Nothing Then proc.Dispose()
        Catch ex As Exception
            ' A launch failure does not throw out of the handler; it shows a warning that suggests
            ' copying the URL instead.
            XtraMessageBox.Show(Me, "既定のWebブラウザを起動できませんでした。" & Environment.NewLine &
                            "URLをコピーしてブラウザへ貼り付けてご確認ください。" & Environment.NewLine & Environment.NewLine &
                            "詳細：" & ex.Message, "ブラウザ起動エラー", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    'クリップボードが別アプリに占有されていてもクラッシュしないようコピーする
    Private Sub CopyToClipboardSafely(text As String, feedbackMessage As String)
        ' Blank text returns silently, without feedback or error.
        If String.IsNullOrWhiteSpace(text) Then Return
        Dim lastEx As Exception = Nothing
        For attempt As Integer = 1 To 3
            Try
                ' There are three outer attempts. Each SetDataObject call also retries internally
                ' with 50 ms delays, and copy=True asks for the data to stay after the app exits.
                Clipboard.SetDataObject(text, True, 3, 50)
                lblFeedback.Text = feedbackMessage
                Return
            Catch ex As Exception
                lastEx = ex
                ' The pause blocks the UI thread, which is tolerable only because the waits are
                ' short and bounded.
                Threading.Thread.Sleep(40)
            End Try
        Next
        ' This point is reached only after every attempt failed. It reports the last exception's
        ' message.
        XtraMessageBox.Show(Me, "クリップボードが別のアプリで使用中のためコピーできませんでした。" & Environment.NewLine &
                            "少し待ってから再度お試しください。" & Environment.NewLine & Environment.NewLine &
                            "詳細：" & If(lastEx IsNot Nothing, lastEx.Message, String.Empty),
                        "コピーエラー", MessageBoxButtons.OK, MessageBoxIcon.Warning)
    End Sub

    ' この1件のみを単発再チェックする（一覧書き込み・キャッシュ反映・大量スケジューリングは行わない）
    Private Async Sub btnRecheck_Click(sender As Object, e As EventArgs) Handles btnRecheck.Click
        ' This guard also covers clicks that were queued before the button was disabled.
        If _isRechecking OrElse _recheckCallback Is Nothing Then
            Return
        End If

        _isRechecking = True
        ' The flag is set and the buttons updated before the await, so a second click or closing
        ' is blocked during the callback.
        UpdateRecheckButtonState()
        Me.UseWaitCursor = True
        lblFeedback.Text = "再チェックを実行しています..."

        Try
            ' The callback receives the current item, and the item it returns replaces the current
            ' one.
            Dim recheckedItem As CheckResultItem = Await _recheckCallback(_currentItem)
            If recheckedItem IsNot Nothing Then
                ' タイトル・メタ情報・5項目をすべて再バインドし、取得中・旧内容が残らないようにする
                BindItem(recheckedItem)
                lblFeedback.Text = $"再チェック完了：[{recheckedItem.StatusLabel}]（HTTP: {recheckedItem.HttpStatusDisplay} / {recheckedItem.ResponseTimeMs:N0} ms）"
            Else
                ' A Nothing result keeps the existing display and only clears the feedback text.
                lblFeedback.Text = String.Empty
            End If
        Catch ex As Exception
            ' On failure the old item stays bound; only the feedback text and a warning report the
            ' error.
            lblFeedback.Text = "再チェックに失敗しました。"
            XtraMessageBox.Show(Me, "再チェック中にエラーが発生しました。" & Environment.NewLine &
                            Environment.NewLine & "詳細：" & ex.Message,
                            "再チェックエラー", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Finally
            ' Finally restores the cursor and flag on every path. The button state is recalculated
            ' from the possibly new TargetUrl, so recheck stays disabled if the new item has no
            ' http target.
            Me.UseWaitCursor = False
            _isRechecking = False
            UpdateRecheckButtonState()
        End Try
    End Sub

End Class
