' A dialog for editing crawl and check options held in an AppUserSettings object. The constructor
' copies the incoming values into the spin editors, check boxes and text box, clamping the
' numbers, and attaches rich tooltips. OnLoad then resizes the groups and buttons for the current
' DPI before placing the dialog relative to its owner. The dialog only reads the object it is
' given; the caller copies the edited values back by calling ApplyToSettings after an OK result.
' OK is refused while every check box is cleared.
Imports DevExpress.Utils
Imports DevExpress.XtraEditors

Public Class SettingsDialog

    Public Sub New(currentSettings As Models.AppUserSettings)
        InitializeComponent()
        Dim appIcon As System.Drawing.Icon = Services.AppIconProvider.LoadApplicationIcon()
        If appIcon IsNot Nothing Then
            Me.Icon = appIcon
        End If
        ConfigureTooltips()
        ' A Nothing argument falls back to a freshly constructed settings object, so
        ' LoadFromSettings never receives Nothing.
        LoadFromSettings(If(currentSettings, New Models.AppUserSettings()))
    End Sub

    Protected Overrides Sub OnLoad(e As EventArgs)
        MyBase.OnLoad(e)
        ' The resize runs after the base load and before the location call, so the location call
        ' works with the adjusted sizes.
        AdjustLayoutForDpi(Services.FormLocationHelper.GetDpiScale(Me))
        Services.FormLocationHelper.ApplyChildFormLocation(Me, Owner)
    End Sub

    Private Sub LoadFromSettings(settings As Models.AppUserSettings)
        ' Each number is clamped to the range its tooltip states, so out-of-range stored values
        ' cannot reach the editors; for example, a MaxPages of 0 shows as 1 and 20000 shows as
        ' 10000.
        spnMaxPages.Value = Math.Max(1, Math.Min(10000, settings.MaxPages))
        spnConcurrency.Value = Math.Max(1, Math.Min(8, settings.MaxConcurrency))
        spnIntervalMs.Value = Math.Max(0, Math.Min(5000, settings.RequestIntervalMs))
        spnTimeoutSec.Value = Math.Max(3, Math.Min(60, settings.TimeoutSeconds))
        chkInternalLinks.Checked = settings.CheckInternalLinksAndAnchors
        chkImages.Checked = settings.CheckImages
        chkCssJs.Checked = settings.CheckCssAndJs
        chkExternalLinks.Checked = settings.CheckExternalLinks
        chkMixedContent.Checked = settings.CheckMixedContent
        ' A Nothing pattern text is shown as an empty box.
        txtExcludePatterns.Text = If(settings.ExcludePatternsText, String.Empty)
    End Sub

    ''' <summary>
    ''' A Nothing target is ignored. Convert.ToInt32 rounds a fractional Decimal to the nearest even
    ''' integer, so 2.5 would become 2.
    ''' </summary>
    Public Sub ApplyToSettings(target As Models.AppUserSettings)
        If target Is Nothing Then Return

        target.MaxPages = Convert.ToInt32(spnMaxPages.Value)
        target.MaxConcurrency = Convert.ToInt32(spnConcurrency.Value)
        target.RequestIntervalMs = Convert.ToInt32(spnIntervalMs.Value)
        target.TimeoutSeconds = Convert.ToInt32(spnTimeoutSec.Value)
        target.CheckInternalLinksAndAnchors = chkInternalLinks.Checked
        target.CheckImages = chkImages.Checked
        target.CheckCssAndJs = chkCssJs.Checked
        target.CheckExternalLinks = chkExternalLinks.Checked
        target.CheckMixedContent = chkMixedContent.Checked
        target.ExcludePatternsText = If(txtExcludePatterns.Text, String.Empty)
    End Sub

    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        ' At least one check target must be selected; otherwise a warning is shown and the dialog
        ' stays open.
        If Not chkInternalLinks.Checked _
           AndAlso Not chkImages.Checked _
           AndAlso Not chkCssJs.Checked _
           AndAlso Not chkExternalLinks.Checked _
           AndAlso Not chkMixedContent.Checked Then
            XtraMessageBox.Show(Me, "検査対象を1つ以上選択してください。", "設定確認",
                                MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ' Focus moves to the first check box so the user lands on the group that needs a
            ' selection.
            chkInternalLinks.Focus()
            Return
        End If

        ' Setting DialogResult to OK before closing is what tells the ShowDialog caller to call
        ' ApplyToSettings.
        DialogResult = DialogResult.OK
        Close()
    End Sub

    Private Sub btnResetDefaults_Click(sender As Object, e As EventArgs) Handles btnResetDefaults.Click
        ' The defaults come from a new settings object and pass through the same clamping. The
        ' caller's object is untouched until ApplyToSettings is called.
        LoadFromSettings(New Models.AppUserSettings())
    End Sub

    Private Sub ConfigureTooltips()
        SetSuperTip(spnMaxPages, "最大ページ数上限", "同一サイト内で巡回するページの最大数です（1〜10,000）。ページ数が非常に多いサイトでの過大な巡回を防ぎます。")
        SetSuperTip(spnConcurrency, "同時接続数（1〜8）", "同時にチェックを行う接続数の上限です。レンタルサーバーの負荷を抑えるため既定値は4になっています。")
        SetSuperTip(spnIntervalMs, "アクセス間隔（ミリ秒）", "同じサーバーへ連続アクセスする際の待機時間です。短すぎると一時的なアクセス制限がかかる場合があります。")
        SetSuperTip(spnTimeoutSec, "タイムアウト（秒）", "1件あたりの応答待ち上限秒数です。応答が遅いサーバーを検査する場合は長めに設定してください。")

        SetSuperTip(chkInternalLinks, "内部リンク・ページ内リンク検査", "同じサイト内のリンク切れ、およびページ内・ページ間の見出しリンク（#アンカー）の飛び先有無を確認します。")
        SetSuperTip(chkImages, "画像切れ検査", "ページ内に配置されている画像や遅延読み込み画像のリンク切れを一括検査します。")
        SetSuperTip(chkCssJs, "CSS・JavaScriptファイル検査", "デザイン用スタイルシート（CSS）や動作スクリプト（JavaScript）の読み込みエラーを検査します。")
        SetSuperTip(chkExternalLinks, "外部サイトへのリンク切れチェック", "別ドメインの外部サイトへのリンク先が正常に表示できるかを確認します。")
        SetSuperTip(chkMixedContent, "HTTP混在チェック", "暗号化されたページ（https://）内で非暗号化の画像・CSS・スクリプト（http://）を読み込んでいる箇所を検出します。")

        SetSuperTip(txtExcludePatterns, "除外URLパターン（1行1件）", "巡回・検査の対象外にしたいURLパターンを改行区切りで指定します。URLの一部・ワイルドカード（*）・正規表現（regex:）に対応します。")
        SetSuperTip(btnResetDefaults, "既定値に戻す", "巡回設定・検査対象・除外URLパターンをすべて初期のおすすめ設定へ戻します。")
    End Sub

    ''' <summary>
    ''' HTML is turned off, so the title and body text appear literally.
    ''' </summary>
    Private Shared Sub SetSuperTip(targetControl As BaseControl, title As String, body As String)
        Dim superTip As New SuperToolTip()
        superTip.AllowHtmlText = DefaultBoolean.False
        superTip.Items.Add(New ToolTipTitleItem() With {.Text = title})
        superTip.Items.Add(New ToolTipItem() With {.Text = body})
        targetControl.SuperTip = superTip
    End Sub

    Private Sub AdjustLayoutForDpi(dpiScale As Single)
        ' The scale never drops below 1, so no size shrinks below its base value.
        Dim scaleFactor As Single = Math.Max(1.0F, dpiScale)

        ' The Finally block ensures layout resumes even if a text measurement throws.
        SuspendLayout()
        Try
            Dim groupCaptionHeight As Integer = CInt(Math.Ceiling(34.0F * scaleFactor))
            ' The row height is the larger of a scaled minimum and the editor's own height plus
            ' padding. At scale 1.5 with a 30-pixel editor, this is max(51, 30+15) = 51.
            Dim rowHeight As Integer = Math.Max(CInt(Math.Ceiling(34.0F * scaleFactor)),
                                                spnMaxPages.Height + CInt(Math.Ceiling(10.0F * scaleFactor)))
            ' The crawl group holds two editor rows.
            grpCrawlSettings.Height = groupCaptionHeight + rowHeight * 2 + CInt(Math.Ceiling(16.0F * scaleFactor))

            ' The row height comes from the measured caption of one check box, so a large font
            ' still fits.
            Dim checkRowHeight As Integer = Math.Max(CInt(Math.Ceiling(28.0F * scaleFactor)),
                                                     TextRenderer.MeasureText(chkMixedContent.Properties.Caption,
                                                                              chkMixedContent.Font).Height +
                                                     CInt(Math.Ceiling(10.0F * scaleFactor)))
            ' There are five check-box rows, one per check target.
            grpCheckTargets.Height = groupCaptionHeight + checkRowHeight * 5 + CInt(Math.Ceiling(14.0F * scaleFactor))

            Dim buttonHeight As Integer = Math.Max(CInt(Math.Ceiling(34.0F * scaleFactor)),
                                                   TextRenderer.MeasureText(btnOk.Text,
                                                                            btnOk.Appearance.Font).Height +
                                                   CInt(Math.Ceiling(14.0F * scaleFactor)))
            Dim buttonVerticalMargin As Integer = CInt(Math.Ceiling(10.0F * scaleFactor))
            Dim buttonSpacing As Integer = CInt(Math.Ceiling(8.0F * scaleFactor))
            pnlButtons.Height = buttonHeight + buttonVerticalMargin

            ' Each button width is the larger of a scaled minimum and its measured text plus
            ' padding.
            btnResetDefaults.Width = Math.Max(CInt(Math.Ceiling(132.0F * scaleFactor)),
                                              TextRenderer.MeasureText(btnResetDefaults.Text,
                                                                       btnResetDefaults.Appearance.Font).Width +
                                              CInt(Math.Ceiling(32.0F * scaleFactor)))
            btnOk.Width = Math.Max(CInt(Math.Ceiling(140.0F * scaleFactor)),
                                   TextRenderer.MeasureText(btnOk.Text,
                                                            btnOk.Appearance.Font).Width +
                                   CInt(Math.Ceiling(34.0F * scaleFactor)))
            btnCancel.Width = Math.Max(CInt(Math.Ceiling(112.0F * scaleFactor)),
                                       TextRenderer.MeasureText(btnCancel.Text,
                                                                btnCancel.Appearance.Font).Width +
                                       CInt(Math.Ceiling(32.0F * scaleFactor)))

            ' Reset sits at the left edge, Cancel sits flush right, and OK sits to Cancel's left
            ' with the spacing between them. For a 500-pixel panel, a 168-pixel Cancel, 12-pixel
            ' spacing and a 210-pixel OK, Cancel's left edge is 332 and OK's left edge is 110.
            btnResetDefaults.SetBounds(0, buttonVerticalMargin, btnResetDefaults.Width, buttonHeight)
            btnCancel.SetBounds(pnlButtons.ClientSize.Width - btnCancel.Width,
                                buttonVerticalMargin, btnCancel.Width, buttonHeight)
            btnOk.SetBounds(btnCancel.Left - buttonSpacing - btnOk.Width,
                            buttonVerticalMargin, btnOk.Width, buttonHeight)
        Finally
            ' Passing True performs the layout that was suspended.
            ResumeLayout(True)
        End Try
    End Sub

End Class
