' Saves and restores the main form's bounds in user settings and places child forms relative to
' their owner. Width and height are stored in logical pixels, divided by the DPI scale on save and
' multiplied on restore, while left and top are stored as raw screen coordinates. GetDpiScale
' supplies every conversion. The restored rectangle is clamped to the screens through
' FormLocationAdjustment, which delegates to UserSettingsService.ClampWindowBoundsToScreens.
' Restore rejects saved sizes below 400x300 or above MaxSavedLogicalSize and then centers the form
' instead.
Namespace Services
    ''' <summary>
    ''' 各フォームのロケーション保存・復元およびDPIスケール対応を担当するヘルパークラス。
    ''' </summary>
    Public NotInheritable Class FormLocationHelper
        Private Sub New()
        End Sub

        ''' <summary>子フォームのオフセット量（論理ピクセル）</summary>
        Public Const ChildOffsetLogicalPx As Integer = 80

        ''' <summary>保存する最大論理ピクセル数（誤ったサイズの検出に使用）</summary>
        Private Const MaxSavedLogicalSize As Integer = 20000

        ''' <summary>
        ''' フォームに適用されているDPIスケール係数を返す（デフォルト96 DPI を基準）
        ''' </summary>
        Public Shared Function GetDpiScale(ByVal form As Form) As Single
            ' Tries DeviceDpi first and falls back to the Graphics DpiX; any failure falls through
            ' to 1.0.
            If form IsNot Nothing Then
                Try
                    Dim deviceDpi As Integer = ReadDeviceDpi(form)
                    ' For example, 144 DPI gives 1.5; 72 DPI would give 0.75 but is raised to 1.0,
                    ' so a scale below 96 DPI is never returned.
                    If deviceDpi > 0 Then Return Math.Max(1.0F, deviceDpi / 96.0F)
                Catch
                End Try
                Try
                    Using g = form.CreateGraphics()
                        If g.DpiX > 0 Then Return Math.Max(1.0F, g.DpiX / 96.0F)
                    End Using
                Catch
                End Try
            End If
            Return 1.0F
        End Function

        ''' <summary>
        ''' Form.DeviceDpi を読む。Mono にはこのメンバーがなく JIT がメソッドごと拒むため、
        ''' GetDpiScale の Try の中から呼ぶ別メソッドにしている。
        ''' </summary>
        <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)>
        Private Shared Function ReadDeviceDpi(ByVal form As Form) As Integer
            Return form.DeviceDpi
        End Function

        ''' <summary>
        ''' メインフォームのロケーション・サイズ・最大化状態を設定に保存する。
        ''' </summary>
        Public Shared Sub SaveMainFormBounds(ByVal form As Form, ByVal settings As Models.AppUserSettings)
            If form Is Nothing OrElse settings Is Nothing Then Return

            Dim rect As Rectangle
            ' Only a Normal window's Bounds are its real size; otherwise RestoreBounds holds the
            ' size the window returns to.
            If form.WindowState = FormWindowState.Normal Then
                rect = form.Bounds
            Else
                ' 最大化/最小化中は復元ボックスを使用
                rect = form.RestoreBounds
            End If

            ' 物理ピクセル → 論理ピクセルに変換
            Dim sf = GetDpiScale(form)
            ' For example, 1500x900 physical at scale 1.5 gives 1000x600 logical; CInt rounds any
            ' fractional result.
            Dim logW = CInt(rect.Width / sf)
            Dim logH = CInt(rect.Height / sf)

            ' 最小化された状態の誤った座標を避ける
            If logW >= 400 AndAlso logH >= 300 AndAlso rect.X > -30000 AndAlso rect.Y > -30000 Then
                settings.HasWindowBounds = True
                settings.WindowLeft = rect.X
                settings.WindowTop = rect.Y
                settings.WindowWidth = logW
                settings.WindowHeight = logH
                settings.IsMaximized = (form.WindowState = FormWindowState.Maximized)
            End If
        End Sub

        ''' <summary>
        ''' メインフォームのロケーション・サイズ・最大化状態を設定から復元する。<br/>
        ''' 保存値のサイズが異常な場合は使用せず、既定の位置に配置する。
        ''' </summary>
        Public Shared Sub RestoreMainFormBounds(ByVal form As Form, ByVal settings As Models.AppUserSettings)
            If form Is Nothing Then Return

            ' The scale at restore time may differ from the scale at save time; multiplying by the
            ' current scale keeps the same logical size on the new DPI.
            Dim sf = GetDpiScale(form)

            ' 保存された論理ピクセルサイズが妥当かチェック
            If settings IsNot Nothing AndAlso settings.HasWindowBounds _
               AndAlso settings.WindowWidth >= 400 AndAlso settings.WindowHeight >= 300 _
               AndAlso settings.WindowWidth <= MaxSavedLogicalSize AndAlso settings.WindowHeight <= MaxSavedLogicalSize Then

                ' 論理ピクセル → 物理ピクセルに変換
                Dim physW = CInt(settings.WindowWidth * sf)
                Dim physH = CInt(settings.WindowHeight * sf)

                Dim adjusted = FormLocationAdjustment(
                    New Rectangle(settings.WindowLeft, settings.WindowTop, physW, physH),
                    form.MinimumSize, Screen.AllScreens)

                ' Manual start position is needed so Windows Forms keeps these bounds instead of
                ' choosing its own position when the form is shown.
                form.StartPosition = FormStartPosition.Manual
                form.Bounds = adjusted

                ' Bounds are set first, so leaving the maximized state returns the window to the
                ' saved rectangle.
                If settings.IsMaximized Then
                    form.WindowState = FormWindowState.Maximized
                End If
            Else
                ' 保存値なし or サイズが異常 → 作業領域の中央に現在のサイズで配置
                Dim workArea = Screen.FromControl(form).WorkingArea
                ' For example, an 800x600 form on a 1280x800 work area at the origin gets l=240,
                ' t=100; a form larger than the work area is shrunk to fit and placed at its
                ' top-left corner.
                Dim w = Math.Min(form.Width, workArea.Width)
                Dim h = Math.Min(form.Height, workArea.Height)
                Dim l = workArea.Left + Math.Max(0, (workArea.Width - w) \ 2)
                Dim t = workArea.Top + Math.Max(0, (workArea.Height - h) \ 2)
                form.StartPosition = FormStartPosition.Manual
                form.Bounds = New Rectangle(l, t, w, h)
            End If
        End Sub


        ''' <summary>
        ''' 与えられた矩形を画面内に収まるよう調整する（物理ピクセル座標）。
        ''' </summary>
        Public Shared Function FormLocationAdjustment(ByVal bounds As Rectangle, ByVal minimumSize As Size, Optional ByVal screens As Screen() = Nothing) As Rectangle
            ' A Nothing or empty screen array falls back to all current screens.
            Dim screenList As Screen() = If(screens IsNot Nothing AndAlso screens.Length > 0, screens, Screen.AllScreens)
            Return UserSettingsService.ClampWindowBoundsToScreens(bounds, minimumSize, screenList)
        End Function

        ''' <summary>
        ''' 子フォームを親フォームの位置から右下方向にずらして配置する（DPIスケール対応）。
        ''' </summary>
        Public Shared Sub ApplyChildFormLocation(ByVal childForm As Form, ByVal ownerForm As Form)
            If childForm Is Nothing Then Return

            childForm.StartPosition = FormStartPosition.Manual

            ' An explicitly passed owner wins over the child's Owner property.
            Dim parent = If(ownerForm, childForm.Owner)
            If parent IsNot Nothing AndAlso Not parent.IsDisposed Then
                ' 親フォームの位置 +オフセット（DPIスケール対応）に配置
                Dim sf = GetDpiScale(childForm)
                ' The scale comes from the child form; for example, 80 logical pixels at scale 1.5
                ' gives a 120-pixel offset.
                Dim offsetPx = CInt(ChildOffsetLogicalPx * sf)
                Dim x = parent.Left + offsetPx
                Dim y = parent.Top + offsetPx
                ' 画面内に収める
                Dim work = Screen.FromControl(parent).WorkingArea
                ' For example, with a 1920-wide work area and an 800-wide child, maxX is 1120, so
                ' a parent at Left 1500 puts the child at 1120 instead of 1620. Math.Max keeps the
                ' left and top edges visible when the child is larger than the work area.
                Dim maxX = Math.Max(work.Left, work.Right - childForm.Width)
                Dim maxY = Math.Max(work.Top, work.Bottom - childForm.Height)
                x = Math.Max(work.Left, Math.Min(x, maxX))
                y = Math.Max(work.Top, Math.Min(y, maxY))
                childForm.Location = New Point(x, y)
            Else
                ' オーナーがない場合は、プライマリー画面中央に表示する
                Dim wa As Rectangle = If(Screen.PrimaryScreen IsNot Nothing, Screen.PrimaryScreen.WorkingArea, New Rectangle(0, 0, 1280, 800))
                Dim x = wa.Left + Math.Max(0, (wa.Width - childForm.Width) \ 2)
                Dim y = wa.Top + Math.Max(0, (wa.Height - childForm.Height) \ 2)
                childForm.Location = New Point(x, y)
            End If
        End Sub
    End Class
End Namespace
