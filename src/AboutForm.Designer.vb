<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AboutForm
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

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.pnlMain = New DevExpress.XtraEditors.PanelControl()
        Me.tblMain = New System.Windows.Forms.TableLayoutPanel()
        Me.picAppLogo = New DevExpress.XtraEditors.PictureEdit()
        Me.pnlTextArea = New DevExpress.XtraEditors.PanelControl()
        Me.lblProductName = New DevExpress.XtraEditors.LabelControl()
        Me.lblVersion = New DevExpress.XtraEditors.LabelControl()
        Me.lblDescription = New DevExpress.XtraEditors.LabelControl()
        Me.lblCopyright = New DevExpress.XtraEditors.LabelControl()
        Me.pnlLinks = New DevExpress.XtraEditors.PanelControl()
        Me.tblLinks = New System.Windows.Forms.TableLayoutPanel()
        Me.lnkCheckLatest = New System.Windows.Forms.LinkLabel()
        Me.lnkDalrilinSite = New System.Windows.Forms.LinkLabel()
        Me.pnlButtons = New DevExpress.XtraEditors.PanelControl()
        Me.btnClose = New DevExpress.XtraEditors.SimpleButton()
        CType(Me.pnlMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlMain.SuspendLayout()
        Me.tblMain.SuspendLayout()
        CType(Me.picAppLogo.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pnlTextArea, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlTextArea.SuspendLayout()
        CType(Me.pnlLinks, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlLinks.SuspendLayout()
        Me.tblLinks.SuspendLayout()
        CType(Me.pnlButtons, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlMain
        '
        Me.pnlMain.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Simple
        Me.pnlMain.Controls.Add(Me.tblMain)
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMain.Location = New System.Drawing.Point(16, 16)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Padding = New System.Windows.Forms.Padding(16)
        Me.pnlMain.Size = New System.Drawing.Size(488, 224)
        Me.pnlMain.TabIndex = 0
        '
        'tblMain
        '
        Me.tblMain.BackColor = System.Drawing.Color.Transparent
        Me.tblMain.ColumnCount = 2
        Me.tblMain.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 68.0!))
        Me.tblMain.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tblMain.Controls.Add(Me.picAppLogo, 0, 0)
        Me.tblMain.Controls.Add(Me.pnlTextArea, 1, 0)
        Me.tblMain.Controls.Add(Me.pnlLinks, 0, 1)
        Me.tblMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tblMain.Name = "tblMain"
        Me.tblMain.RowCount = 2
        Me.tblMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tblMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.AutoSize))
        '
        'picAppLogo
        '
        Me.picAppLogo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.picAppLogo.Location = New System.Drawing.Point(3, 3)
        Me.picAppLogo.Name = "picAppLogo"
        Me.picAppLogo.Properties.AllowFocused = False
        Me.picAppLogo.Properties.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.picAppLogo.Properties.Appearance.Options.UseBackColor = True
        Me.picAppLogo.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.picAppLogo.Properties.ReadOnly = True
        Me.picAppLogo.Properties.ShowMenu = False
        Me.picAppLogo.Properties.SizeMode = DevExpress.XtraEditors.Controls.PictureSizeMode.Squeeze
        Me.picAppLogo.Size = New System.Drawing.Size(52, 52)
        Me.picAppLogo.TabIndex = 0
        Me.picAppLogo.TabStop = False
        '
        'pnlTextArea
        '
        Me.pnlTextArea.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.pnlTextArea.Appearance.Options.UseBackColor = True
        Me.pnlTextArea.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.pnlTextArea.Controls.Add(Me.lblCopyright)
        Me.pnlTextArea.Controls.Add(Me.lblDescription)
        Me.pnlTextArea.Controls.Add(Me.lblVersion)
        Me.pnlTextArea.Controls.Add(Me.lblProductName)
        Me.pnlTextArea.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlTextArea.Margin = New System.Windows.Forms.Padding(4, 0, 0, 0)
        Me.pnlTextArea.Name = "pnlTextArea"
        '
        'lblProductName
        '
        Me.lblProductName.Appearance.Font = New System.Drawing.Font("Yu Gothic UI", 11.0!, System.Drawing.FontStyle.Bold)
        Me.lblProductName.Appearance.ForeColor = System.Drawing.Color.FromArgb(CType(CType(27, Byte), Integer), CType(CType(58, Byte), Integer), CType(CType(92, Byte), Integer))
        Me.lblProductName.Appearance.Options.UseFont = True
        Me.lblProductName.Appearance.Options.UseForeColor = True
        Me.lblProductName.Appearance.Options.UseTextOptions = True
        Me.lblProductName.Appearance.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
        Me.lblProductName.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Vertical
        Me.lblProductName.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblProductName.Name = "lblProductName"
        Me.lblProductName.Padding = New System.Windows.Forms.Padding(0, 0, 0, 4)
        Me.lblProductName.Text = "サイト丸ごとリンク切れ・画像切れチェッカー by DALRILIN2"
        '
        'lblVersion
        '
        Me.lblVersion.Appearance.Font = New System.Drawing.Font("Yu Gothic UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblVersion.Appearance.ForeColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(125, Byte), Integer), CType(CType(123, Byte), Integer))
        Me.lblVersion.Appearance.Options.UseFont = True
        Me.lblVersion.Appearance.Options.UseForeColor = True
        Me.lblVersion.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Vertical
        Me.lblVersion.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Padding = New System.Windows.Forms.Padding(0, 0, 0, 8)
        Me.lblVersion.Text = "バージョン 1.0.0"
        '
        'lblDescription
        '
        Me.lblDescription.Appearance.Font = New System.Drawing.Font("Yu Gothic UI", 9.0!)
        Me.lblDescription.Appearance.ForeColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(85, Byte), Integer))
        Me.lblDescription.Appearance.Options.UseFont = True
        Me.lblDescription.Appearance.Options.UseForeColor = True
        Me.lblDescription.Appearance.Options.UseTextOptions = True
        Me.lblDescription.Appearance.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
        Me.lblDescription.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Vertical
        Me.lblDescription.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Padding = New System.Windows.Forms.Padding(0, 0, 0, 8)
        Me.lblDescription.Text = "同一ドメイン配下のHTMLページを再帰巡回し、リンク切れ・アンカー(#id)不在・画像切れ・CSS/JS切れ・外部リンク" &
    "死活・混在コンテンツを一括検査するWindows向け完全無料ツールです。"
        '
        'lblCopyright
        '
        Me.lblCopyright.Appearance.Font = New System.Drawing.Font("Yu Gothic UI", 8.5!)
        Me.lblCopyright.Appearance.ForeColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(116, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.lblCopyright.Appearance.Options.UseFont = True
        Me.lblCopyright.Appearance.Options.UseForeColor = True
        Me.lblCopyright.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Vertical
        Me.lblCopyright.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblCopyright.Name = "lblCopyright"
        Me.lblCopyright.Text = "Copyright © DALRILIN2"
        '
        'pnlLinks
        '
        Me.tblMain.SetColumnSpan(Me.pnlLinks, 2)
        Me.pnlLinks.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Simple
        Me.pnlLinks.Controls.Add(Me.tblLinks)
        Me.pnlLinks.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlLinks.Margin = New System.Windows.Forms.Padding(0, 10, 0, 0)
        Me.pnlLinks.Name = "pnlLinks"
        Me.pnlLinks.Padding = New System.Windows.Forms.Padding(10, 8, 10, 8)
        Me.pnlLinks.Size = New System.Drawing.Size(454, 58)
        '
        'tblLinks
        '
        Me.tblLinks.BackColor = System.Drawing.Color.Transparent
        Me.tblLinks.ColumnCount = 1
        Me.tblLinks.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tblLinks.Controls.Add(Me.lnkCheckLatest, 0, 0)
        Me.tblLinks.Controls.Add(Me.lnkDalrilinSite, 0, 1)
        Me.tblLinks.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tblLinks.Name = "tblLinks"
        Me.tblLinks.RowCount = 2
        Me.tblLinks.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.AutoSize))
        Me.tblLinks.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.AutoSize))
        '
        'lnkCheckLatest
        '
        Me.lnkCheckLatest.ActiveLinkColor = System.Drawing.Color.FromArgb(CType(CType(29, Byte), Integer), CType(CType(78, Byte), Integer), CType(CType(216, Byte), Integer))
        Me.lnkCheckLatest.AutoSize = True
        Me.lnkCheckLatest.Font = New System.Drawing.Font("Yu Gothic UI", 9.0!)
        Me.lnkCheckLatest.LinkBehavior = System.Windows.Forms.LinkBehavior.AlwaysUnderline
        Me.lnkCheckLatest.LinkColor = System.Drawing.Color.FromArgb(CType(CType(43, Byte), Integer), CType(CType(91, Byte), Integer), CType(CType(158, Byte), Integer))
        Me.lnkCheckLatest.Margin = New System.Windows.Forms.Padding(0, 1, 0, 3)
        Me.lnkCheckLatest.Name = "lnkCheckLatest"
        Me.lnkCheckLatest.TabIndex = 1
        Me.lnkCheckLatest.TabStop = True
        Me.lnkCheckLatest.Text = "最新版を確認：https://dalrilin2.example/freesoft/"
        Me.lnkCheckLatest.VisitedLinkColor = System.Drawing.Color.FromArgb(CType(CType(43, Byte), Integer), CType(CType(91, Byte), Integer), CType(CType(158, Byte), Integer))
        '
        'lnkDalrilinSite
        '
        Me.lnkDalrilinSite.ActiveLinkColor = System.Drawing.Color.FromArgb(CType(CType(29, Byte), Integer), CType(CType(78, Byte), Integer), CType(CType(216, Byte), Integer))
        Me.lnkDalrilinSite.AutoSize = True
        Me.lnkDalrilinSite.Font = New System.Drawing.Font("Yu Gothic UI", 9.0!)
        Me.lnkDalrilinSite.LinkBehavior = System.Windows.Forms.LinkBehavior.AlwaysUnderline
        Me.lnkDalrilinSite.LinkColor = System.Drawing.Color.FromArgb(CType(CType(43, Byte), Integer), CType(CType(91, Byte), Integer), CType(CType(158, Byte), Integer))
        Me.lnkDalrilinSite.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.lnkDalrilinSite.Name = "lnkDalrilinSite"
        Me.lnkDalrilinSite.TabIndex = 2
        Me.lnkDalrilinSite.TabStop = True
        Me.lnkDalrilinSite.Text = "提供：HP作成ソフト DALRILIN2（https://dalrilin2.example/）"
        Me.lnkDalrilinSite.VisitedLinkColor = System.Drawing.Color.FromArgb(CType(CType(43, Byte), Integer), CType(CType(91, Byte), Integer), CType(CType(158, Byte), Integer))
        '
        'pnlButtons
        '
        Me.pnlButtons.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.pnlButtons.Controls.Add(Me.btnClose)
        Me.pnlButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlButtons.Location = New System.Drawing.Point(16, 248)
        Me.pnlButtons.Name = "pnlButtons"
        Me.pnlButtons.Padding = New System.Windows.Forms.Padding(0, 12, 0, 0)
        Me.pnlButtons.Size = New System.Drawing.Size(488, 46)
        Me.pnlButtons.TabIndex = 1
        '
        'btnClose
        '
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnClose.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(108, 34)
        Me.btnClose.TabIndex = 0
        Me.btnClose.Text = "閉じる"
        '
        'AboutForm
        '
        Me.AcceptButton = Me.btnClose
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(520, 310)
        Me.Controls.Add(Me.pnlMain)
        Me.Controls.Add(Me.pnlButtons)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AboutForm"
        Me.Padding = New System.Windows.Forms.Padding(16)
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "バージョン情報"
        CType(Me.pnlMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlMain.ResumeLayout(False)
        Me.tblMain.ResumeLayout(False)
        Me.tblMain.PerformLayout()
        CType(Me.picAppLogo.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pnlTextArea, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlTextArea.ResumeLayout(False)
        CType(Me.pnlLinks, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlLinks.ResumeLayout(False)
        Me.tblLinks.ResumeLayout(False)
        Me.tblLinks.PerformLayout()
        CType(Me.pnlButtons, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlButtons.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents pnlMain As DevExpress.XtraEditors.PanelControl
    Friend WithEvents tblMain As TableLayoutPanel
    Friend WithEvents picAppLogo As DevExpress.XtraEditors.PictureEdit
    Friend WithEvents pnlTextArea As DevExpress.XtraEditors.PanelControl
    Friend WithEvents lblProductName As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblVersion As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblDescription As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblCopyright As DevExpress.XtraEditors.LabelControl
    Friend WithEvents pnlLinks As DevExpress.XtraEditors.PanelControl
    Friend WithEvents tblLinks As TableLayoutPanel
    Friend WithEvents lnkCheckLatest As LinkLabel
    Friend WithEvents lnkDalrilinSite As LinkLabel
    Friend WithEvents pnlButtons As DevExpress.XtraEditors.PanelControl
    Friend WithEvents btnClose As DevExpress.XtraEditors.SimpleButton
End Class
