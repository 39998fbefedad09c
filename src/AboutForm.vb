' About dialog: the constructor sets the window icon, the logo and a version label read from the
' executing assembly. On load it scales the close button and button panel for the DPI scale, then
' places itself relative to its owner. Two links open fixed URLs in the default browser.
Imports DevExpress.XtraEditors
Imports SiteLinkChecker.Services

Public Class AboutForm
    Private Const LatestVersionUrl As String = "https://dalrilin2.example/freesoft/"
    Private Const DalrilinUrl As String = "https://dalrilin2.example/"

    Public Sub New()
        InitializeComponent()

        ' A Nothing result keeps the designer's default icon.
        Dim appIcon = AppIconProvider.LoadApplicationIcon()
        If appIcon IsNot Nothing Then
            Me.Icon = appIcon
        End If

        picAppLogo.SvgImage = AppIconProvider.GetAppLogoIcon()

        Dim version = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version
        If version IsNot Nothing Then
            lblVersion.Text = $"バージョン {version.Major}.{version.Minor}.{version.Build}"
        End If
    End Sub

    Protected Overrides Sub OnLoad(e As EventArgs)
        MyBase.OnLoad(e)
        AdjustLayoutForDpi(FormLocationHelper.GetDpiScale(Me))
        FormLocationHelper.ApplyChildFormLocation(Me, Owner)
    End Sub

    Private Sub AdjustLayoutForDpi(dpiScale As Single)
        ' Clamping to 1 keeps the base sizes as a floor, so scales below 100% never shrink the
        ' layout.
        Dim effectiveScale = Math.Max(1.0F, dpiScale)

        Dim textSize As Size = TextRenderer.MeasureText(btnClose.Text, btnClose.Appearance.Font)
        ' At scale 1.5 with text 80 wide, the result is max(168, 80+48) = 168.
        Dim closeButtonWidth As Integer = Math.Max(CInt(Math.Ceiling(112 * effectiveScale)), textSize.Width + CInt(Math.Ceiling(32 * effectiveScale)))
        Dim closeButtonHeight As Integer = Math.Max(CInt(Math.Ceiling(34 * effectiveScale)), textSize.Height + CInt(Math.Ceiling(14 * effectiveScale)))
        btnClose.Width = closeButtonWidth
        ' With that scale and text 20 high, the button is max(51, 41) = 51 high, so the panel is
        ' 51+18 = 69.
        pnlButtons.Height = closeButtonHeight + CInt(Math.Ceiling(12 * effectiveScale))
    End Sub

    Private Sub lnkCheckLatest_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkCheckLatest.LinkClicked
        OpenExternalUrl(LatestVersionUrl)
    End Sub

    Private Sub lnkDalrilinSite_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkDalrilinSite.LinkClicked
        OpenExternalUrl(DalrilinUrl)
    End Sub

    Private Sub OpenExternalUrl(url As String)
        Try
            ' UseShellExecute lets the shell open the URL with the default browser. Start may
            ' return Nothing, hence the check.
            Dim browserProcess = Process.Start(New ProcessStartInfo(url) With {
                .UseShellExecute = True
            })

            If browserProcess IsNot Nothing Then
                browserProcess.Dispose()
            End If
        Catch ex As Exception
            ' Any launch failure is reported with the URL and exception message instead of
            ' propagating.
            XtraMessageBox.Show(Me, "既定のWebブラウザを起動できませんでした。" & Environment.NewLine & "URL：" & url & Environment.NewLine & Environment.NewLine & "詳細：" & ex.Message, "ブラウザ起動エラー", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub
End Class
