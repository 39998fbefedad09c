<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SettingsDialog
    Inherits DevExpress.XtraEditors.XtraForm

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents toolTipControllerSettings As DevExpress.Utils.ToolTipController
    Friend WithEvents pnlContent As DevExpress.XtraEditors.PanelControl
    Friend WithEvents grpCrawlSettings As DevExpress.XtraEditors.GroupControl
    Friend WithEvents tblCrawlSettings As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblMaxPages As DevExpress.XtraEditors.LabelControl
    Friend WithEvents spnMaxPages As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents lblConcurrency As DevExpress.XtraEditors.LabelControl
    Friend WithEvents spnConcurrency As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents lblIntervalMs As DevExpress.XtraEditors.LabelControl
    Friend WithEvents spnIntervalMs As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents lblTimeoutSec As DevExpress.XtraEditors.LabelControl
    Friend WithEvents spnTimeoutSec As DevExpress.XtraEditors.SpinEdit

    Friend WithEvents grpCheckTargets As DevExpress.XtraEditors.GroupControl
    Friend WithEvents tblCheckTargets As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents chkInternalLinks As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkImages As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkCssJs As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkExternalLinks As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkMixedContent As DevExpress.XtraEditors.CheckEdit

    Friend WithEvents grpExcludePatterns As DevExpress.XtraEditors.GroupControl
    Friend WithEvents lblExcludeHint As DevExpress.XtraEditors.LabelControl
    Friend WithEvents txtExcludePatterns As DevExpress.XtraEditors.MemoEdit

    Friend WithEvents pnlButtons As DevExpress.XtraEditors.PanelControl
    Friend WithEvents btnResetDefaults As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnOk As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnCancel As DevExpress.XtraEditors.SimpleButton

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.toolTipControllerSettings = New DevExpress.Utils.ToolTipController(Me.components)
        Me.pnlContent = New DevExpress.XtraEditors.PanelControl()
        Me.grpCrawlSettings = New DevExpress.XtraEditors.GroupControl()
        Me.tblCrawlSettings = New System.Windows.Forms.TableLayoutPanel()
        Me.lblMaxPages = New DevExpress.XtraEditors.LabelControl()
        Me.spnMaxPages = New DevExpress.XtraEditors.SpinEdit()
        Me.lblConcurrency = New DevExpress.XtraEditors.LabelControl()
        Me.spnConcurrency = New DevExpress.XtraEditors.SpinEdit()
        Me.lblIntervalMs = New DevExpress.XtraEditors.LabelControl()
        Me.spnIntervalMs = New DevExpress.XtraEditors.SpinEdit()
        Me.lblTimeoutSec = New DevExpress.XtraEditors.LabelControl()
        Me.spnTimeoutSec = New DevExpress.XtraEditors.SpinEdit()
        Me.grpCheckTargets = New DevExpress.XtraEditors.GroupControl()
        Me.tblCheckTargets = New System.Windows.Forms.TableLayoutPanel()
        Me.chkInternalLinks = New DevExpress.XtraEditors.CheckEdit()
        Me.chkImages = New DevExpress.XtraEditors.CheckEdit()
        Me.chkCssJs = New DevExpress.XtraEditors.CheckEdit()
        Me.chkExternalLinks = New DevExpress.XtraEditors.CheckEdit()
        Me.chkMixedContent = New DevExpress.XtraEditors.CheckEdit()
        Me.grpExcludePatterns = New DevExpress.XtraEditors.GroupControl()
        Me.lblExcludeHint = New DevExpress.XtraEditors.LabelControl()
        Me.txtExcludePatterns = New DevExpress.XtraEditors.MemoEdit()
        Me.pnlButtons = New DevExpress.XtraEditors.PanelControl()
        Me.btnResetDefaults = New DevExpress.XtraEditors.SimpleButton()
        Me.btnOk = New DevExpress.XtraEditors.SimpleButton()
        Me.btnCancel = New DevExpress.XtraEditors.SimpleButton()
        CType(Me.pnlContent, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlContent.SuspendLayout()
        CType(Me.grpCrawlSettings, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpCrawlSettings.SuspendLayout()
        Me.tblCrawlSettings.SuspendLayout()
        CType(Me.spnMaxPages.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.spnConcurrency.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.spnIntervalMs.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.spnTimeoutSec.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpCheckTargets, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpCheckTargets.SuspendLayout()
        Me.tblCheckTargets.SuspendLayout()
        CType(Me.chkInternalLinks.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkImages.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkCssJs.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkExternalLinks.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkMixedContent.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpExcludePatterns, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpExcludePatterns.SuspendLayout()
        CType(Me.txtExcludePatterns.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pnlButtons, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'toolTipControllerSettings
        '
        Me.toolTipControllerSettings.AutoPopDelay = 12000
        Me.toolTipControllerSettings.InitialDelay = 350
        Me.toolTipControllerSettings.ReshowDelay = 150
        Me.toolTipControllerSettings.Rounded = True
        Me.toolTipControllerSettings.ToolTipType = DevExpress.Utils.ToolTipType.SuperTip
        '
        'pnlContent
        '
        Me.pnlContent.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.pnlContent.Controls.Add(Me.grpExcludePatterns)
        Me.pnlContent.Controls.Add(Me.grpCheckTargets)
        Me.pnlContent.Controls.Add(Me.grpCrawlSettings)
        Me.pnlContent.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlContent.Location = New System.Drawing.Point(14, 14)
        Me.pnlContent.Name = "pnlContent"
        Me.pnlContent.Size = New System.Drawing.Size(532, 488)
        Me.pnlContent.TabIndex = 0
        '
        'grpCrawlSettings
        '
        Me.grpCrawlSettings.AppearanceCaption.Font = New System.Drawing.Font("Yu Gothic UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.grpCrawlSettings.AppearanceCaption.Options.UseFont = True
        Me.grpCrawlSettings.Controls.Add(Me.tblCrawlSettings)
        Me.grpCrawlSettings.Dock = System.Windows.Forms.DockStyle.Top
        Me.grpCrawlSettings.Location = New System.Drawing.Point(0, 0)
        Me.grpCrawlSettings.Name = "grpCrawlSettings"
        Me.grpCrawlSettings.Padding = New System.Windows.Forms.Padding(12, 8, 12, 8)
        Me.grpCrawlSettings.Size = New System.Drawing.Size(532, 118)
        Me.grpCrawlSettings.TabIndex = 0
        Me.grpCrawlSettings.Text = "巡回・サーバー負荷制御"
        '
        'tblCrawlSettings
        '
        Me.tblCrawlSettings.ColumnCount = 4
        Me.tblCrawlSettings.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 28.0!))
        Me.tblCrawlSettings.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 22.0!))
        Me.tblCrawlSettings.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 28.0!))
        Me.tblCrawlSettings.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 22.0!))
        Me.tblCrawlSettings.Controls.Add(Me.lblMaxPages, 0, 0)
        Me.tblCrawlSettings.Controls.Add(Me.spnMaxPages, 1, 0)
        Me.tblCrawlSettings.Controls.Add(Me.lblConcurrency, 2, 0)
        Me.tblCrawlSettings.Controls.Add(Me.spnConcurrency, 3, 0)
        Me.tblCrawlSettings.Controls.Add(Me.lblIntervalMs, 0, 1)
        Me.tblCrawlSettings.Controls.Add(Me.spnIntervalMs, 1, 1)
        Me.tblCrawlSettings.Controls.Add(Me.lblTimeoutSec, 2, 1)
        Me.tblCrawlSettings.Controls.Add(Me.spnTimeoutSec, 3, 1)
        Me.tblCrawlSettings.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tblCrawlSettings.Name = "tblCrawlSettings"
        Me.tblCrawlSettings.RowCount = 2
        Me.tblCrawlSettings.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tblCrawlSettings.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        '
        'lblMaxPages
        '
        Me.lblMaxPages.Appearance.Options.UseTextOptions = True
        Me.lblMaxPages.Appearance.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
        Me.lblMaxPages.AutoEllipsis = True
        Me.lblMaxPages.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        Me.lblMaxPages.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblMaxPages.Name = "lblMaxPages"
        Me.lblMaxPages.Text = "最大ページ数上限："
        '
        'spnMaxPages
        '
        Me.spnMaxPages.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.spnMaxPages.EditValue = New Decimal(New Integer() {500, 0, 0, 0})
        Me.spnMaxPages.Margin = New System.Windows.Forms.Padding(4, 3, 14, 3)
        Me.spnMaxPages.Name = "spnMaxPages"
        Me.spnMaxPages.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.spnMaxPages.Properties.EditMask = "d"
        Me.spnMaxPages.Properties.IsFloatValue = False
        Me.spnMaxPages.Properties.MaxValue = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.spnMaxPages.Properties.MinValue = New Decimal(New Integer() {1, 0, 0, 0})
        Me.spnMaxPages.TabIndex = 0
        Me.spnMaxPages.ToolTipController = Me.toolTipControllerSettings
        '
        'lblConcurrency
        '
        Me.lblConcurrency.Appearance.Options.UseTextOptions = True
        Me.lblConcurrency.Appearance.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
        Me.lblConcurrency.AutoEllipsis = True
        Me.lblConcurrency.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        Me.lblConcurrency.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblConcurrency.Name = "lblConcurrency"
        Me.lblConcurrency.Text = "同時接続数 (1〜8)："
        '
        'spnConcurrency
        '
        Me.spnConcurrency.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.spnConcurrency.EditValue = New Decimal(New Integer() {4, 0, 0, 0})
        Me.spnConcurrency.Margin = New System.Windows.Forms.Padding(4, 3, 0, 3)
        Me.spnConcurrency.Name = "spnConcurrency"
        Me.spnConcurrency.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.spnConcurrency.Properties.EditMask = "d"
        Me.spnConcurrency.Properties.IsFloatValue = False
        Me.spnConcurrency.Properties.MaxValue = New Decimal(New Integer() {8, 0, 0, 0})
        Me.spnConcurrency.Properties.MinValue = New Decimal(New Integer() {1, 0, 0, 0})
        Me.spnConcurrency.TabIndex = 1
        Me.spnConcurrency.ToolTipController = Me.toolTipControllerSettings
        '
        'lblIntervalMs
        '
        Me.lblIntervalMs.Appearance.Options.UseTextOptions = True
        Me.lblIntervalMs.Appearance.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
        Me.lblIntervalMs.AutoEllipsis = True
        Me.lblIntervalMs.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        Me.lblIntervalMs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblIntervalMs.Name = "lblIntervalMs"
        Me.lblIntervalMs.Text = "アクセス間隔 (ミリ秒)："
        '
        'spnIntervalMs
        '
        Me.spnIntervalMs.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.spnIntervalMs.EditValue = New Decimal(New Integer() {150, 0, 0, 0})
        Me.spnIntervalMs.Margin = New System.Windows.Forms.Padding(4, 3, 14, 3)
        Me.spnIntervalMs.Name = "spnIntervalMs"
        Me.spnIntervalMs.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.spnIntervalMs.Properties.EditMask = "d"
        Me.spnIntervalMs.Properties.Increment = New Decimal(New Integer() {50, 0, 0, 0})
        Me.spnIntervalMs.Properties.IsFloatValue = False
        Me.spnIntervalMs.Properties.MaxValue = New Decimal(New Integer() {5000, 0, 0, 0})
        Me.spnIntervalMs.Properties.MinValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.spnIntervalMs.TabIndex = 2
        Me.spnIntervalMs.ToolTipController = Me.toolTipControllerSettings
        '
        'lblTimeoutSec
        '
        Me.lblTimeoutSec.Appearance.Options.UseTextOptions = True
        Me.lblTimeoutSec.Appearance.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
        Me.lblTimeoutSec.AutoEllipsis = True
        Me.lblTimeoutSec.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        Me.lblTimeoutSec.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblTimeoutSec.Name = "lblTimeoutSec"
        Me.lblTimeoutSec.Text = "タイムアウト (秒)："
        '
        'spnTimeoutSec
        '
        Me.spnTimeoutSec.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.spnTimeoutSec.EditValue = New Decimal(New Integer() {10, 0, 0, 0})
        Me.spnTimeoutSec.Margin = New System.Windows.Forms.Padding(4, 3, 0, 3)
        Me.spnTimeoutSec.Name = "spnTimeoutSec"
        Me.spnTimeoutSec.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.spnTimeoutSec.Properties.EditMask = "d"
        Me.spnTimeoutSec.Properties.IsFloatValue = False
        Me.spnTimeoutSec.Properties.MaxValue = New Decimal(New Integer() {60, 0, 0, 0})
        Me.spnTimeoutSec.Properties.MinValue = New Decimal(New Integer() {3, 0, 0, 0})
        Me.spnTimeoutSec.TabIndex = 3
        Me.spnTimeoutSec.ToolTipController = Me.toolTipControllerSettings
        '
        'grpCheckTargets
        '
        Me.grpCheckTargets.AppearanceCaption.Font = New System.Drawing.Font("Yu Gothic UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.grpCheckTargets.AppearanceCaption.Options.UseFont = True
        Me.grpCheckTargets.Controls.Add(Me.tblCheckTargets)
        Me.grpCheckTargets.Dock = System.Windows.Forms.DockStyle.Top
        Me.grpCheckTargets.Location = New System.Drawing.Point(0, 118)
        Me.grpCheckTargets.Name = "grpCheckTargets"
        Me.grpCheckTargets.Padding = New System.Windows.Forms.Padding(12, 8, 12, 8)
        Me.grpCheckTargets.Size = New System.Drawing.Size(532, 178)
        Me.grpCheckTargets.TabIndex = 1
        Me.grpCheckTargets.Text = "検査対象（ON / OFF）"
        '
        'tblCheckTargets
        '
        Me.tblCheckTargets.ColumnCount = 1
        Me.tblCheckTargets.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tblCheckTargets.Controls.Add(Me.chkInternalLinks, 0, 0)
        Me.tblCheckTargets.Controls.Add(Me.chkImages, 0, 1)
        Me.tblCheckTargets.Controls.Add(Me.chkCssJs, 0, 2)
        Me.tblCheckTargets.Controls.Add(Me.chkExternalLinks, 0, 3)
        Me.tblCheckTargets.Controls.Add(Me.chkMixedContent, 0, 4)
        Me.tblCheckTargets.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tblCheckTargets.Name = "tblCheckTargets"
        Me.tblCheckTargets.RowCount = 5
        Me.tblCheckTargets.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tblCheckTargets.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tblCheckTargets.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tblCheckTargets.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tblCheckTargets.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        '
        'chkInternalLinks
        '
        Me.chkInternalLinks.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chkInternalLinks.EditValue = True
        Me.chkInternalLinks.Name = "chkInternalLinks"
        Me.chkInternalLinks.Properties.Caption = "内部リンク・ページ内リンク（#アンカー）"
        Me.chkInternalLinks.TabIndex = 0
        Me.chkInternalLinks.ToolTipController = Me.toolTipControllerSettings
        '
        'chkImages
        '
        Me.chkImages.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chkImages.EditValue = True
        Me.chkImages.Name = "chkImages"
        Me.chkImages.Properties.Caption = "画像切れ（通常画像・遅延読込画像を含む）"
        Me.chkImages.TabIndex = 1
        Me.chkImages.ToolTipController = Me.toolTipControllerSettings
        '
        'chkCssJs
        '
        Me.chkCssJs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chkCssJs.EditValue = True
        Me.chkCssJs.Name = "chkCssJs"
        Me.chkCssJs.Properties.Caption = "CSS・JavaScriptファイル"
        Me.chkCssJs.TabIndex = 2
        Me.chkCssJs.ToolTipController = Me.toolTipControllerSettings
        '
        'chkExternalLinks
        '
        Me.chkExternalLinks.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chkExternalLinks.EditValue = True
        Me.chkExternalLinks.Name = "chkExternalLinks"
        Me.chkExternalLinks.Properties.Caption = "外部サイトへのリンク切れチェック"
        Me.chkExternalLinks.TabIndex = 3
        Me.chkExternalLinks.ToolTipController = Me.toolTipControllerSettings
        '
        'chkMixedContent
        '
        Me.chkMixedContent.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chkMixedContent.EditValue = True
        Me.chkMixedContent.Name = "chkMixedContent"
        Me.chkMixedContent.Properties.Caption = "HTTP混在チェック（HTTPSページ内の http:// 読込を検出）"
        Me.chkMixedContent.TabIndex = 4
        Me.chkMixedContent.ToolTipController = Me.toolTipControllerSettings
        '
        'grpExcludePatterns
        '
        Me.grpExcludePatterns.AppearanceCaption.Font = New System.Drawing.Font("Yu Gothic UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.grpExcludePatterns.AppearanceCaption.Options.UseFont = True
        Me.grpExcludePatterns.Controls.Add(Me.txtExcludePatterns)
        Me.grpExcludePatterns.Controls.Add(Me.lblExcludeHint)
        Me.grpExcludePatterns.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpExcludePatterns.Location = New System.Drawing.Point(0, 296)
        Me.grpExcludePatterns.Name = "grpExcludePatterns"
        Me.grpExcludePatterns.Padding = New System.Windows.Forms.Padding(12, 8, 12, 10)
        Me.grpExcludePatterns.Size = New System.Drawing.Size(532, 192)
        Me.grpExcludePatterns.TabIndex = 2
        Me.grpExcludePatterns.Text = "除外URLパターン（1行1パターン）"
        '
        'lblExcludeHint
        '
        Me.lblExcludeHint.Appearance.Font = New System.Drawing.Font("Yu Gothic UI", 8.5!)
        Me.lblExcludeHint.Appearance.ForeColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(116, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.lblExcludeHint.Appearance.Options.UseFont = True
        Me.lblExcludeHint.Appearance.Options.UseForeColor = True
        Me.lblExcludeHint.Appearance.Options.UseTextOptions = True
        Me.lblExcludeHint.Appearance.TextOptions.WordWrap = DevExpress.Utils.WordWrap.NoWrap
        Me.lblExcludeHint.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Vertical
        Me.lblExcludeHint.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblExcludeHint.Name = "lblExcludeHint"
        Me.lblExcludeHint.Padding = New System.Windows.Forms.Padding(0, 0, 0, 6)
        Me.lblExcludeHint.Text = "URLの一部・ワイルドカード（*）・正規表現（regex:）で指定できます（例：/wp-admin/ " &
    "や *.pdf）"
        '
        'txtExcludePatterns
        '
        Me.txtExcludePatterns.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtExcludePatterns.Name = "txtExcludePatterns"
        Me.txtExcludePatterns.Properties.NullValuePrompt = "/wp-admin/" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "/logout" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "*.pdf"
        Me.txtExcludePatterns.Properties.NullValuePromptShowForEmptyValue = True
        Me.txtExcludePatterns.Properties.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtExcludePatterns.TabIndex = 0
        Me.txtExcludePatterns.ToolTipController = Me.toolTipControllerSettings
        '
        'pnlButtons
        '
        Me.pnlButtons.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.pnlButtons.Controls.Add(Me.btnResetDefaults)
        Me.pnlButtons.Controls.Add(Me.btnOk)
        Me.pnlButtons.Controls.Add(Me.btnCancel)
        Me.pnlButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlButtons.Location = New System.Drawing.Point(14, 502)
        Me.pnlButtons.Name = "pnlButtons"
        Me.pnlButtons.Padding = New System.Windows.Forms.Padding(0, 10, 0, 0)
        Me.pnlButtons.Size = New System.Drawing.Size(532, 44)
        Me.pnlButtons.TabIndex = 1
        '
        'btnResetDefaults
        '
        Me.btnResetDefaults.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnResetDefaults.Location = New System.Drawing.Point(0, 10)
        Me.btnResetDefaults.Name = "btnResetDefaults"
        Me.btnResetDefaults.Size = New System.Drawing.Size(124, 34)
        Me.btnResetDefaults.TabIndex = 2
        Me.btnResetDefaults.Text = "既定値に戻す"
        Me.btnResetDefaults.ToolTipController = Me.toolTipControllerSettings
        '
        'btnOk
        '
        Me.btnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOk.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(110, Byte), Integer), CType(CType(165, Byte), Integer))
        Me.btnOk.Appearance.Font = New System.Drawing.Font("Yu Gothic UI", 9.5!, System.Drawing.FontStyle.Bold)
        Me.btnOk.Appearance.ForeColor = System.Drawing.Color.White
        Me.btnOk.Appearance.Options.UseBackColor = True
        Me.btnOk.Appearance.Options.UseFont = True
        Me.btnOk.Appearance.Options.UseForeColor = True
        Me.btnOk.Location = New System.Drawing.Point(296, 10)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(124, 34)
        Me.btnOk.TabIndex = 0
        Me.btnOk.Text = "保存して閉じる"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(428, 10)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(104, 34)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "キャンセル"
        '
        'SettingsDialog
        '
        Me.AcceptButton = Me.btnOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(560, 560)
        Me.Controls.Add(Me.pnlContent)
        Me.Controls.Add(Me.pnlButtons)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SettingsDialog"
        Me.Padding = New System.Windows.Forms.Padding(14)
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "詳細設定 ― 巡回・検査対象・除外URL"
        CType(Me.pnlContent, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlContent.ResumeLayout(False)
        CType(Me.grpCrawlSettings, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpCrawlSettings.ResumeLayout(False)
        Me.tblCrawlSettings.ResumeLayout(False)
        CType(Me.spnMaxPages.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.spnConcurrency.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.spnIntervalMs.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.spnTimeoutSec.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grpCheckTargets, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpCheckTargets.ResumeLayout(False)
        Me.tblCheckTargets.ResumeLayout(False)
        CType(Me.chkInternalLinks.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkImages.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkCssJs.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkExternalLinks.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkMixedContent.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grpExcludePatterns, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpExcludePatterns.ResumeLayout(False)
        CType(Me.txtExcludePatterns.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pnlButtons, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlButtons.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
