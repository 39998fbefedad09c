<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class LinkDetailDialog
    Inherits DevExpress.XtraEditors.XtraForm

    'フォーム オーバーライドは、コンポーネント一覧をクリーンアップするために dispose を呼び出します。
    <System.Diagnostics.DebuggerNonUserCode()>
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

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.toolTipControllerDetail = New DevExpress.Utils.ToolTipController(Me.components)
        Me.pnlHeader = New DevExpress.XtraEditors.PanelControl()
        Me.lblStatusTitle = New DevExpress.XtraEditors.LabelControl()
        Me.lblStatusMeta = New DevExpress.XtraEditors.LabelControl()
        Me.pnlBody = New DevExpress.XtraEditors.PanelControl()
        Me.tblFields = New System.Windows.Forms.TableLayoutPanel()
        Me.lblSourceCaption = New DevExpress.XtraEditors.LabelControl()
        Me.txtSourceUrl = New DevExpress.XtraEditors.TextEdit()
        Me.btnOpenSource = New DevExpress.XtraEditors.SimpleButton()
        Me.btnCopySource = New DevExpress.XtraEditors.SimpleButton()
        Me.lblTargetCaption = New DevExpress.XtraEditors.LabelControl()
        Me.txtTargetUrl = New DevExpress.XtraEditors.TextEdit()
        Me.btnOpenTarget = New DevExpress.XtraEditors.SimpleButton()
        Me.btnCopyTarget = New DevExpress.XtraEditors.SimpleButton()
        Me.lblFinalCaption = New DevExpress.XtraEditors.LabelControl()
        Me.txtFinalUrl = New DevExpress.XtraEditors.TextEdit()
        Me.btnOpenFinal = New DevExpress.XtraEditors.SimpleButton()
        Me.btnCopyFinal = New DevExpress.XtraEditors.SimpleButton()
        Me.lblLinkTextCaption = New DevExpress.XtraEditors.LabelControl()
        Me.txtLinkText = New DevExpress.XtraEditors.TextEdit()
        Me.lblReasonCaption = New DevExpress.XtraEditors.LabelControl()
        Me.txtDetailReason = New DevExpress.XtraEditors.MemoEdit()
        Me.pnlFooter = New DevExpress.XtraEditors.PanelControl()
        Me.lblFeedback = New DevExpress.XtraEditors.LabelControl()
        Me.btnRecheck = New DevExpress.XtraEditors.SimpleButton()
        Me.btnCopyAll = New DevExpress.XtraEditors.SimpleButton()
        Me.btnClose = New DevExpress.XtraEditors.SimpleButton()
        CType(Me.pnlHeader, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlHeader.SuspendLayout()
        CType(Me.pnlBody, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlBody.SuspendLayout()
        Me.tblFields.SuspendLayout()
        CType(Me.txtSourceUrl.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtTargetUrl.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtFinalUrl.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtLinkText.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtDetailReason.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pnlFooter, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlFooter.SuspendLayout()
        Me.SuspendLayout()
        '
        'toolTipControllerDetail
        '
        Me.toolTipControllerDetail.AutoPopDelay = 10000
        Me.toolTipControllerDetail.InitialDelay = 300
        Me.toolTipControllerDetail.ReshowDelay = 150
        Me.toolTipControllerDetail.Rounded = True
        Me.toolTipControllerDetail.ToolTipType = DevExpress.Utils.ToolTipType.SuperTip
        '
        'pnlHeader
        '
        Me.pnlHeader.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Simple
        Me.pnlHeader.Controls.Add(Me.lblStatusMeta)
        Me.pnlHeader.Controls.Add(Me.lblStatusTitle)
        Me.pnlHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlHeader.Location = New System.Drawing.Point(14, 14)
        Me.pnlHeader.Name = "pnlHeader"
        Me.pnlHeader.Padding = New System.Windows.Forms.Padding(12, 8, 12, 8)
        Me.pnlHeader.Size = New System.Drawing.Size(712, 58)
        Me.pnlHeader.TabIndex = 0
        '
        'lblStatusTitle
        '
        Me.lblStatusTitle.Appearance.Font = New System.Drawing.Font("Yu Gothic UI", 11.0!, System.Drawing.FontStyle.Bold)
        Me.lblStatusTitle.Appearance.Options.UseFont = True
        Me.lblStatusTitle.AutoEllipsis = True
        Me.lblStatusTitle.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        Me.lblStatusTitle.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblStatusTitle.Name = "lblStatusTitle"
        Me.lblStatusTitle.Size = New System.Drawing.Size(688, 22)
        Me.lblStatusTitle.Text = "ステータス詳細"
        '
        'lblStatusMeta
        '
        Me.lblStatusMeta.Appearance.Font = New System.Drawing.Font("Yu Gothic UI", 8.5!)
        Me.lblStatusMeta.Appearance.ForeColor = System.Drawing.Color.FromArgb(CType(CType(71, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(105, Byte), Integer))
        Me.lblStatusMeta.Appearance.Options.UseFont = True
        Me.lblStatusMeta.Appearance.Options.UseForeColor = True
        Me.lblStatusMeta.AutoEllipsis = True
        Me.lblStatusMeta.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        Me.lblStatusMeta.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblStatusMeta.Name = "lblStatusMeta"
        Me.lblStatusMeta.Text = "HTTP: --- / 種別: --- / 応答時間: 0 ms"
        '
        'pnlBody
        '
        Me.pnlBody.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Simple
        Me.pnlBody.Controls.Add(Me.tblFields)
        Me.pnlBody.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlBody.Location = New System.Drawing.Point(14, 72)
        Me.pnlBody.Name = "pnlBody"
        Me.pnlBody.Padding = New System.Windows.Forms.Padding(12, 10, 12, 10)
        Me.pnlBody.Size = New System.Drawing.Size(712, 354)
        Me.pnlBody.TabIndex = 1
        '
        'tblFields
        '
        Me.tblFields.BackColor = System.Drawing.Color.Transparent
        Me.tblFields.ColumnCount = 4
        Me.tblFields.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.AutoSize))
        Me.tblFields.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tblFields.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.AutoSize))
        Me.tblFields.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.AutoSize))
        Me.tblFields.Controls.Add(Me.lblSourceCaption, 0, 0)
        Me.tblFields.Controls.Add(Me.txtSourceUrl, 1, 0)
        Me.tblFields.Controls.Add(Me.btnOpenSource, 2, 0)
        Me.tblFields.Controls.Add(Me.btnCopySource, 3, 0)
        Me.tblFields.Controls.Add(Me.lblTargetCaption, 0, 1)
        Me.tblFields.Controls.Add(Me.txtTargetUrl, 1, 1)
        Me.tblFields.Controls.Add(Me.btnOpenTarget, 2, 1)
        Me.tblFields.Controls.Add(Me.btnCopyTarget, 3, 1)
        Me.tblFields.Controls.Add(Me.lblFinalCaption, 0, 2)
        Me.tblFields.Controls.Add(Me.txtFinalUrl, 1, 2)
        Me.tblFields.Controls.Add(Me.btnOpenFinal, 2, 2)
        Me.tblFields.Controls.Add(Me.btnCopyFinal, 3, 2)
        Me.tblFields.Controls.Add(Me.lblLinkTextCaption, 0, 3)
        Me.tblFields.Controls.Add(Me.txtLinkText, 1, 3)
        Me.tblFields.Controls.Add(Me.lblReasonCaption, 0, 4)
        Me.tblFields.Controls.Add(Me.txtDetailReason, 1, 4)
        Me.tblFields.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tblFields.Name = "tblFields"
        Me.tblFields.RowCount = 5
        Me.tblFields.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.AutoSize))
        Me.tblFields.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.AutoSize))
        Me.tblFields.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.AutoSize))
        Me.tblFields.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.AutoSize))
        Me.tblFields.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        '
        'lblSourceCaption
        '
        Me.lblSourceCaption.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblSourceCaption.Appearance.Font = New System.Drawing.Font("Yu Gothic UI", 8.5!, System.Drawing.FontStyle.Bold)
        Me.lblSourceCaption.Appearance.ForeColor = System.Drawing.Color.FromArgb(CType(CType(71, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(105, Byte), Integer))
        Me.lblSourceCaption.Appearance.Options.UseFont = True
        Me.lblSourceCaption.Appearance.Options.UseForeColor = True
        Me.lblSourceCaption.Margin = New System.Windows.Forms.Padding(0, 4, 10, 4)
        Me.lblSourceCaption.Name = "lblSourceCaption"
        Me.lblSourceCaption.Text = "発生元ページURL："
        '
        'txtSourceUrl
        '
        Me.txtSourceUrl.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSourceUrl.Margin = New System.Windows.Forms.Padding(0, 3, 6, 3)
        Me.txtSourceUrl.Name = "txtSourceUrl"
        Me.txtSourceUrl.Properties.ReadOnly = True
        Me.txtSourceUrl.TabIndex = 0
        '
        'btnOpenSource
        '
        Me.btnOpenSource.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnOpenSource.ImageOptions.ImageToTextAlignment = DevExpress.XtraEditors.ImageAlignToText.LeftCenter
        Me.btnOpenSource.ImageOptions.ImageToTextIndent = 4
        Me.btnOpenSource.ImageOptions.SvgImageColorizationMode = DevExpress.Utils.SvgImageColorizationMode.Default
        Me.btnOpenSource.ImageOptions.SvgImageSize = New System.Drawing.Size(14, 14)
        Me.btnOpenSource.Margin = New System.Windows.Forms.Padding(0, 3, 4, 3)
        Me.btnOpenSource.Name = "btnOpenSource"
        Me.btnOpenSource.Size = New System.Drawing.Size(74, 26)
        Me.btnOpenSource.TabIndex = 1
        Me.btnOpenSource.Text = "開く"
        Me.btnOpenSource.ToolTipController = Me.toolTipControllerDetail
        '
        'btnCopySource
        '
        Me.btnCopySource.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnCopySource.ImageOptions.ImageToTextAlignment = DevExpress.XtraEditors.ImageAlignToText.LeftCenter
        Me.btnCopySource.ImageOptions.ImageToTextIndent = 4
        Me.btnCopySource.ImageOptions.SvgImageColorizationMode = DevExpress.Utils.SvgImageColorizationMode.Default
        Me.btnCopySource.ImageOptions.SvgImageSize = New System.Drawing.Size(14, 14)
        Me.btnCopySource.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.btnCopySource.Name = "btnCopySource"
        Me.btnCopySource.Size = New System.Drawing.Size(80, 26)
        Me.btnCopySource.TabIndex = 2
        Me.btnCopySource.Text = "コピー"
        Me.btnCopySource.ToolTipController = Me.toolTipControllerDetail
        '
        'lblTargetCaption
        '
        Me.lblTargetCaption.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblTargetCaption.Appearance.Font = New System.Drawing.Font("Yu Gothic UI", 8.5!, System.Drawing.FontStyle.Bold)
        Me.lblTargetCaption.Appearance.ForeColor = System.Drawing.Color.FromArgb(CType(CType(71, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(105, Byte), Integer))
        Me.lblTargetCaption.Appearance.Options.UseFont = True
        Me.lblTargetCaption.Appearance.Options.UseForeColor = True
        Me.lblTargetCaption.Margin = New System.Windows.Forms.Padding(0, 4, 10, 4)
        Me.lblTargetCaption.Name = "lblTargetCaption"
        Me.lblTargetCaption.Text = "リンク先URL："
        '
        'txtTargetUrl
        '
        Me.txtTargetUrl.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtTargetUrl.Margin = New System.Windows.Forms.Padding(0, 3, 6, 3)
        Me.txtTargetUrl.Name = "txtTargetUrl"
        Me.txtTargetUrl.Properties.ReadOnly = True
        Me.txtTargetUrl.TabIndex = 3
        '
        'btnOpenTarget
        '
        Me.btnOpenTarget.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnOpenTarget.ImageOptions.ImageToTextAlignment = DevExpress.XtraEditors.ImageAlignToText.LeftCenter
        Me.btnOpenTarget.ImageOptions.ImageToTextIndent = 4
        Me.btnOpenTarget.ImageOptions.SvgImageColorizationMode = DevExpress.Utils.SvgImageColorizationMode.Default
        Me.btnOpenTarget.ImageOptions.SvgImageSize = New System.Drawing.Size(14, 14)
        Me.btnOpenTarget.Margin = New System.Windows.Forms.Padding(0, 3, 4, 3)
        Me.btnOpenTarget.Name = "btnOpenTarget"
        Me.btnOpenTarget.Size = New System.Drawing.Size(74, 26)
        Me.btnOpenTarget.TabIndex = 4
        Me.btnOpenTarget.Text = "開く"
        Me.btnOpenTarget.ToolTipController = Me.toolTipControllerDetail
        '
        'btnCopyTarget
        '
        Me.btnCopyTarget.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnCopyTarget.ImageOptions.ImageToTextAlignment = DevExpress.XtraEditors.ImageAlignToText.LeftCenter
        Me.btnCopyTarget.ImageOptions.ImageToTextIndent = 4
        Me.btnCopyTarget.ImageOptions.SvgImageColorizationMode = DevExpress.Utils.SvgImageColorizationMode.Default
        Me.btnCopyTarget.ImageOptions.SvgImageSize = New System.Drawing.Size(14, 14)
        Me.btnCopyTarget.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.btnCopyTarget.Name = "btnCopyTarget"
        Me.btnCopyTarget.Size = New System.Drawing.Size(80, 26)
        Me.btnCopyTarget.TabIndex = 5
        Me.btnCopyTarget.Text = "コピー"
        Me.btnCopyTarget.ToolTipController = Me.toolTipControllerDetail
        '
        'lblFinalCaption
        '
        Me.lblFinalCaption.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblFinalCaption.Appearance.Font = New System.Drawing.Font("Yu Gothic UI", 8.5!, System.Drawing.FontStyle.Bold)
        Me.lblFinalCaption.Appearance.ForeColor = System.Drawing.Color.FromArgb(CType(CType(71, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(105, Byte), Integer))
        Me.lblFinalCaption.Appearance.Options.UseFont = True
        Me.lblFinalCaption.Appearance.Options.UseForeColor = True
        Me.lblFinalCaption.Margin = New System.Windows.Forms.Padding(0, 4, 10, 4)
        Me.lblFinalCaption.Name = "lblFinalCaption"
        Me.lblFinalCaption.Text = "最終到達URL："
        '
        'txtFinalUrl
        '
        Me.txtFinalUrl.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFinalUrl.Margin = New System.Windows.Forms.Padding(0, 3, 6, 3)
        Me.txtFinalUrl.Name = "txtFinalUrl"
        Me.txtFinalUrl.Properties.ReadOnly = True
        Me.txtFinalUrl.TabIndex = 6
        '
        'btnOpenFinal
        '
        Me.btnOpenFinal.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnOpenFinal.ImageOptions.ImageToTextAlignment = DevExpress.XtraEditors.ImageAlignToText.LeftCenter
        Me.btnOpenFinal.ImageOptions.ImageToTextIndent = 4
        Me.btnOpenFinal.ImageOptions.SvgImageColorizationMode = DevExpress.Utils.SvgImageColorizationMode.Default
        Me.btnOpenFinal.ImageOptions.SvgImageSize = New System.Drawing.Size(14, 14)
        Me.btnOpenFinal.Margin = New System.Windows.Forms.Padding(0, 3, 4, 3)
        Me.btnOpenFinal.Name = "btnOpenFinal"
        Me.btnOpenFinal.Size = New System.Drawing.Size(74, 26)
        Me.btnOpenFinal.TabIndex = 7
        Me.btnOpenFinal.Text = "開く"
        Me.btnOpenFinal.ToolTipController = Me.toolTipControllerDetail
        '
        'btnCopyFinal
        '
        Me.btnCopyFinal.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnCopyFinal.ImageOptions.ImageToTextAlignment = DevExpress.XtraEditors.ImageAlignToText.LeftCenter
        Me.btnCopyFinal.ImageOptions.ImageToTextIndent = 4
        Me.btnCopyFinal.ImageOptions.SvgImageColorizationMode = DevExpress.Utils.SvgImageColorizationMode.Default
        Me.btnCopyFinal.ImageOptions.SvgImageSize = New System.Drawing.Size(14, 14)
        Me.btnCopyFinal.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.btnCopyFinal.Name = "btnCopyFinal"
        Me.btnCopyFinal.Size = New System.Drawing.Size(80, 26)
        Me.btnCopyFinal.TabIndex = 8
        Me.btnCopyFinal.Text = "コピー"
        Me.btnCopyFinal.ToolTipController = Me.toolTipControllerDetail
        '
        'lblLinkTextCaption
        '
        Me.lblLinkTextCaption.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblLinkTextCaption.Appearance.Font = New System.Drawing.Font("Yu Gothic UI", 8.5!, System.Drawing.FontStyle.Bold)
        Me.lblLinkTextCaption.Appearance.ForeColor = System.Drawing.Color.FromArgb(CType(CType(71, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(105, Byte), Integer))
        Me.lblLinkTextCaption.Appearance.Options.UseFont = True
        Me.lblLinkTextCaption.Appearance.Options.UseForeColor = True
        Me.lblLinkTextCaption.Margin = New System.Windows.Forms.Padding(0, 4, 10, 4)
        Me.lblLinkTextCaption.Name = "lblLinkTextCaption"
        Me.lblLinkTextCaption.Text = "リンク文字 / 説明："
        '
        'txtLinkText
        '
        Me.tblFields.SetColumnSpan(Me.txtLinkText, 3)
        Me.txtLinkText.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtLinkText.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.txtLinkText.Name = "txtLinkText"
        Me.txtLinkText.Properties.ReadOnly = True
        Me.txtLinkText.TabIndex = 9
        '
        'lblReasonCaption
        '
        Me.lblReasonCaption.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblReasonCaption.Appearance.Font = New System.Drawing.Font("Yu Gothic UI", 8.5!, System.Drawing.FontStyle.Bold)
        Me.lblReasonCaption.Appearance.ForeColor = System.Drawing.Color.FromArgb(CType(CType(71, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(105, Byte), Integer))
        Me.lblReasonCaption.Appearance.Options.UseFont = True
        Me.lblReasonCaption.Appearance.Options.UseForeColor = True
        Me.lblReasonCaption.Margin = New System.Windows.Forms.Padding(0, 6, 10, 0)
        Me.lblReasonCaption.Name = "lblReasonCaption"
        Me.lblReasonCaption.Text = "詳細原因："
        '
        'txtDetailReason
        '
        Me.tblFields.SetColumnSpan(Me.txtDetailReason, 3)
        Me.txtDetailReason.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtDetailReason.Margin = New System.Windows.Forms.Padding(0, 4, 0, 0)
        Me.txtDetailReason.Name = "txtDetailReason"
        Me.txtDetailReason.Properties.ReadOnly = True
        Me.txtDetailReason.Properties.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtDetailReason.TabIndex = 10
        '
        'pnlFooter
        '
        Me.pnlFooter.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.pnlFooter.Controls.Add(Me.lblFeedback)
        Me.pnlFooter.Controls.Add(Me.btnRecheck)
        Me.pnlFooter.Controls.Add(Me.btnCopyAll)
        Me.pnlFooter.Controls.Add(Me.btnClose)
        Me.pnlFooter.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlFooter.Location = New System.Drawing.Point(14, 426)
        Me.pnlFooter.Name = "pnlFooter"
        Me.pnlFooter.Padding = New System.Windows.Forms.Padding(0, 10, 0, 0)
        Me.pnlFooter.Size = New System.Drawing.Size(712, 60)
        Me.pnlFooter.TabIndex = 2
        '
        'lblFeedback
        '
        Me.lblFeedback.Appearance.Font = New System.Drawing.Font("Yu Gothic UI", 8.5!)
        Me.lblFeedback.Appearance.ForeColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(125, Byte), Integer), CType(CType(123, Byte), Integer))
        Me.lblFeedback.Appearance.Options.UseFont = True
        Me.lblFeedback.Appearance.Options.UseForeColor = True
        Me.lblFeedback.AutoEllipsis = True
        Me.lblFeedback.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        Me.lblFeedback.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblFeedback.Name = "lblFeedback"
        Me.lblFeedback.Size = New System.Drawing.Size(712, 18)
        Me.lblFeedback.Text = ""
        '
        'btnRecheck
        '
        Me.btnRecheck.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnRecheck.ImageOptions.ImageToTextAlignment = DevExpress.XtraEditors.ImageAlignToText.LeftCenter
        Me.btnRecheck.ImageOptions.ImageToTextIndent = 6
        Me.btnRecheck.ImageOptions.SvgImageColorizationMode = DevExpress.Utils.SvgImageColorizationMode.Default
        Me.btnRecheck.ImageOptions.SvgImageSize = New System.Drawing.Size(16, 16)
        Me.btnRecheck.Location = New System.Drawing.Point(0, 26)
        Me.btnRecheck.Name = "btnRecheck"
        Me.btnRecheck.Size = New System.Drawing.Size(172, 34)
        Me.btnRecheck.TabIndex = 0
        Me.btnRecheck.Text = "この項目を再チェック"
        Me.btnRecheck.ToolTipController = Me.toolTipControllerDetail
        '
        'btnCopyAll
        '
        Me.btnCopyAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnCopyAll.ImageOptions.ImageToTextAlignment = DevExpress.XtraEditors.ImageAlignToText.LeftCenter
        Me.btnCopyAll.ImageOptions.ImageToTextIndent = 6
        Me.btnCopyAll.ImageOptions.SvgImageColorizationMode = DevExpress.Utils.SvgImageColorizationMode.Default
        Me.btnCopyAll.ImageOptions.SvgImageSize = New System.Drawing.Size(16, 16)
        Me.btnCopyAll.Location = New System.Drawing.Point(180, 26)
        Me.btnCopyAll.Name = "btnCopyAll"
        Me.btnCopyAll.Size = New System.Drawing.Size(156, 34)
        Me.btnCopyAll.TabIndex = 1
        Me.btnCopyAll.Text = "詳細をすべてコピー"
        Me.btnCopyAll.ToolTipController = Me.toolTipControllerDetail
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnClose.Location = New System.Drawing.Point(604, 26)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(108, 34)
        Me.btnClose.TabIndex = 2
        Me.btnClose.Text = "閉じる"
        '
        'LinkDetailDialog
        '
        Me.AcceptButton = Me.btnClose
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(740, 500)
        Me.Controls.Add(Me.pnlBody)
        Me.Controls.Add(Me.pnlHeader)
        Me.Controls.Add(Me.pnlFooter)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(640, 440)
        Me.Name = "LinkDetailDialog"
        Me.Padding = New System.Windows.Forms.Padding(14)
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "検査結果の詳細原因"
        CType(Me.pnlHeader, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlHeader.ResumeLayout(False)
        CType(Me.pnlBody, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlBody.ResumeLayout(False)
        Me.tblFields.ResumeLayout(False)
        Me.tblFields.PerformLayout()
        CType(Me.txtSourceUrl.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtTargetUrl.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtFinalUrl.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtLinkText.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtDetailReason.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pnlFooter, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlFooter.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents toolTipControllerDetail As DevExpress.Utils.ToolTipController
    Friend WithEvents pnlHeader As DevExpress.XtraEditors.PanelControl
    Friend WithEvents lblStatusTitle As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblStatusMeta As DevExpress.XtraEditors.LabelControl
    Friend WithEvents pnlBody As DevExpress.XtraEditors.PanelControl
    Friend WithEvents tblFields As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblSourceCaption As DevExpress.XtraEditors.LabelControl
    Friend WithEvents txtSourceUrl As DevExpress.XtraEditors.TextEdit
    Friend WithEvents btnOpenSource As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnCopySource As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents lblTargetCaption As DevExpress.XtraEditors.LabelControl
    Friend WithEvents txtTargetUrl As DevExpress.XtraEditors.TextEdit
    Friend WithEvents btnOpenTarget As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnCopyTarget As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents lblFinalCaption As DevExpress.XtraEditors.LabelControl
    Friend WithEvents txtFinalUrl As DevExpress.XtraEditors.TextEdit
    Friend WithEvents btnOpenFinal As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnCopyFinal As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents lblLinkTextCaption As DevExpress.XtraEditors.LabelControl
    Friend WithEvents txtLinkText As DevExpress.XtraEditors.TextEdit
    Friend WithEvents lblReasonCaption As DevExpress.XtraEditors.LabelControl
    Friend WithEvents txtDetailReason As DevExpress.XtraEditors.MemoEdit
    Friend WithEvents pnlFooter As DevExpress.XtraEditors.PanelControl
    Friend WithEvents lblFeedback As DevExpress.XtraEditors.LabelControl
    Friend WithEvents btnRecheck As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnCopyAll As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnClose As DevExpress.XtraEditors.SimpleButton
End Class
