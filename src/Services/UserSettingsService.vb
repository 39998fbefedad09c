' Reads and writes the user settings XML file, either at a per-user local application data path or
' at a path the caller gives. On both load and save, numeric settings are clamped into fixed
' ranges and null strings become empty. Load returns a new default settings object whenever the
' file is missing or unreadable, so it never returns Nothing. Save writes a ".tmp" file beside the
' target first and reports failure through a message instead of throwing. Two helpers also fit a
' saved window rectangle onto the current monitors and pick a starting folder for export dialogs.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Xml.Serialization
Imports SiteLinkChecker.Models

Namespace Services
    ''' <summary>ユーザー設定 XML の読み込み・保存（UI 非依存）。</summary>
    Public NotInheritable Class UserSettingsService
        ''' <summary>
        ''' The private constructor prevents instances, because every member is Shared.
        ''' </summary>
        Private Sub New()
        End Sub

        ''' <summary>
        ''' Load and TrySave use this path whenever their custom path is null, empty or whitespace.
        ''' </summary>
        Public Shared Function GetDefaultSettingsPath() As String
            Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "WELDALIA", "SiteLinkChecker", "user_settings.xml")
        End Function

        ''' <summary>ファイルがなければ既定値。デシリアライズ失敗時も既定値。</summary>
        Public Shared Function Load(Optional customFilePath As String = Nothing) As AppUserSettings
            Dim filePath As String = If(String.IsNullOrWhiteSpace(customFilePath), GetDefaultSettingsPath(), customFilePath)
            If Not File.Exists(filePath) Then
                Return New AppUserSettings()
            End If

            ' Any exception from opening or deserializing the file is swallowed, so control falls
            ' through to the default settings at the end.
            Try
                Dim serializer As New XmlSerializer(GetType(AppUserSettings))
                Using stream As StreamReader = New StreamReader(filePath, Encoding.UTF8)
                    ' TryCast yields Nothing when the deserialized root is not AppUserSettings,
                    ' and that case also falls back to the defaults.
                    Dim loaded As AppUserSettings = TryCast(serializer.Deserialize(stream), AppUserSettings)
                    If loaded IsNot Nothing Then
                        ' Clamping here means hand-edited, out-of-range values never reach the
                        ' caller.
                        NormalizeRanges(loaded)
                        Return loaded
                    End If
                End Using
            Catch
            End Try

            Return New AppUserSettings()
        End Function

        ''' <summary>
        ''' 一時ファイルに書いてから本体と入れ替え（厳密な原子的置換は Move の挙動依存だが、途中失敗時の本体破損を避ける）。
        ''' </summary>
        Public Shared Function TrySave(settings As AppUserSettings, ByRef errorMessage As String,
                                       Optional customFilePath As String = Nothing) As Boolean
            ' The message is cleared first, so a null settings argument returns False with an
            ' empty message.
            errorMessage = String.Empty
            If settings Is Nothing Then Return False

            Dim filePath As String = If(String.IsNullOrWhiteSpace(customFilePath), GetDefaultSettingsPath(), customFilePath)
            Try
                ' This mutates the caller's object, so the in-memory settings match what is
                ' written.
                NormalizeRanges(settings)
                Dim dir As String = Path.GetDirectoryName(filePath)
                If Not String.IsNullOrEmpty(dir) AndAlso Not Directory.Exists(dir) Then
                    Directory.CreateDirectory(dir)
                End If

                ' The temp file sits beside the target, so a failed serialization leaves the
                ' existing file untouched.
                Dim tempPath As String = filePath & ".tmp"
                Dim serializer As New XmlSerializer(GetType(AppUserSettings))
                ' This writes UTF-8 without a BOM.
                Using writer As New StreamWriter(tempPath, False, New UTF8Encoding(False))
                    serializer.Serialize(writer, settings)
                End Using

                ' File.Move throws when the destination exists, so an existing file is overwritten
                ' by a copy and the temp file is then deleted.
                If File.Exists(filePath) Then
                    File.Copy(tempPath, filePath, True)
                    File.Delete(tempPath)
                Else
                    File.Move(tempPath, filePath)
                End If
                Return True
            Catch ex As Exception
                errorMessage = UserErrorHelper.FormatFileErrorMessage(ex, filePath, "設定ファイルの保存")
                Return False
            End Try
        End Function

        ''' <summary>
        ''' 指定ウィンドウ矩形をスクリーン作業域にクランプ。
        ''' 十分に重なる作業域がなければプライマリ作業域の中央に配置。マルチディスプレイではオーバーラップが最大の作業域を優先。
        ''' </summary>
        Public Shared Function ClampWindowBoundsToScreens(savedBounds As Rectangle, minimumSize As Size, screens As Screen()) As Rectangle
            ' A floor of 400x300 applies even when the minimum size passed in is smaller.
            Dim minW As Integer = Math.Max(400, minimumSize.Width)
            Dim minH As Integer = Math.Max(300, minimumSize.Height)
            ' Null or empty screens fall back to Screen.AllScreens.
            Dim screenList As Screen() = If(screens IsNot Nothing AndAlso screens.Length > 0, screens, Screen.AllScreens)

            Dim primaryWa As Rectangle = If(Screen.PrimaryScreen IsNot Nothing,
                Screen.PrimaryScreen.WorkingArea,
                New Rectangle(0, 0, 1280, 820))

            ' The size is raised to the minimums before overlap is measured.
            Dim w As Integer = Math.Max(minW, savedBounds.Width)
            Dim h As Integer = Math.Max(minH, savedBounds.Height)

            ' 各モニターの作業域と保存矩形の重なり面積が最大の作業域を採用
            Dim best As Rectangle = Rectangle.Empty
            Dim bestArea As Long = 0
            For Each scr As Screen In screenList
                Dim wa As Rectangle = scr.WorkingArea
                Dim inter As Rectangle = Rectangle.Intersect(wa, New Rectangle(savedBounds.X, savedBounds.Y, w, h))
                Dim area As Long = CLng(Math.Max(0, inter.Width)) * CLng(Math.Max(0, inter.Height))
                ' A monitor counts only with at least 100x40 pixels of overlap. Because the
                ' comparison is strict, on a tie the first monitor is kept.
                If inter.Width >= 100 AndAlso inter.Height >= 40 AndAlso area > bestArea Then
                    bestArea = area
                    best = wa
                End If
            Next

            ' Example: primary area (0,0,1920,1040), w=2000, h=800 gives width 1920, x=0,
            ' y=(1040-800)\2=120.
            If best.IsEmpty Then
                Dim clampedW As Integer = Math.Min(w, primaryWa.Width)
                Dim clampedH As Integer = Math.Min(h, primaryWa.Height)
                Dim x As Integer = primaryWa.Left + Math.Max(0, (primaryWa.Width - clampedW) \ 2)
                Dim y As Integer = primaryWa.Top + Math.Max(0, (primaryWa.Height - clampedH) \ 2)
                Return New Rectangle(x, y, clampedW, clampedH)
            End If

            ' The window is shrunk to fit the chosen area and then slid inside it. Example: area
            ' (0,0,1920,1040), X=1800, w=800 gives cx=Max(0,Min(1800,1120))=1120.
            Dim cw As Integer = Math.Min(w, best.Width)
            Dim ch As Integer = Math.Min(h, best.Height)
            Dim cx As Integer = Math.Max(best.Left, Math.Min(savedBounds.X, best.Right - cw))
            Dim cy As Integer = Math.Max(best.Top, Math.Min(savedBounds.Y, best.Bottom - ch))
            Return New Rectangle(cx, cy, cw, ch)
        End Function

        ''' <summary>エクスポートダイアログの初期フォルダ（保存パスが消えていればマイドキュメント、それもなければデスクトップにフォールバック）。</summary>
        Public Shared Function ResolveInitialExportDirectory(lastExportFolder As String) As String
            ' Directory.Exists is wrapped in Try, so a malformed stored path falls through to the
            ' fallbacks.
            If Not String.IsNullOrWhiteSpace(lastExportFolder) Then
                Try
                    If Directory.Exists(lastExportFolder) Then
                        Return lastExportFolder
                    End If
                Catch
                End Try
            End If
            ' If the documents folder is blank or missing, the desktop path is returned without
            ' checking that it exists.
            Dim myDocuments As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
            If Not String.IsNullOrWhiteSpace(myDocuments) AndAlso Directory.Exists(myDocuments) Then
                Return myDocuments
            End If
            Return Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)
        End Function

        ''' <summary>
        ''' Ranges: MaxPages 1..10000, MaxConcurrency 1..8, RequestIntervalMs 0..5000,
        ''' TimeoutSeconds 3..60. For example, a concurrency of 0 becomes 1 and 20 becomes 8.
        ''' </summary>
        Private Shared Sub NormalizeRanges(settings As AppUserSettings)
            settings.MaxPages = Math.Max(1, Math.Min(10000, settings.MaxPages))
            settings.MaxConcurrency = Math.Max(1, Math.Min(8, settings.MaxConcurrency))
            settings.RequestIntervalMs = Math.Max(0, Math.Min(5000, settings.RequestIntervalMs))
            settings.TimeoutSeconds = Math.Max(3, Math.Min(60, settings.TimeoutSeconds))
            If settings.LastExportFolder Is Nothing Then settings.LastExportFolder = String.Empty
            If settings.LastStartUrl Is Nothing Then settings.LastStartUrl = String.Empty
            If settings.ExcludePatternsText Is Nothing Then settings.ExcludePatternsText = String.Empty
        End Sub
    End Class
End Namespace
