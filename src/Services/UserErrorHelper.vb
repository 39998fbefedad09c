' Classifies exceptions from file saves and HTTP requests and turns them into Japanese messages
' for the user. FormatFileErrorMessage tests the exception against an ordered chain (file in use,
' permission, missing folder, path too long, disk full), returns the first matching message and
' otherwise falls back to the exception's own Message. Separately, IsOfflineNetworkError combines
' an OS connectivity check, skipped for targets that IsLoopbackTarget accepts, with a search of
' the InnerException chain for specific socket errors, and GetOfflineGuidanceMessage supplies the
' text to show when that test is true.
Imports System.IO
Imports System.Net.NetworkInformation
Imports System.Net.Sockets
Imports System.Security

Namespace Services

    ''' <summary>
    ''' ファイル書き込み失敗（ロック中・権限不足・パス不正・ディスク不足）やネットワーク不通を
    ''' ユーザーへ分かりやすい日本語メッセージへ変換する共有ヘルパー。
    ''' </summary>
    Public NotInheritable Class UserErrorHelper

        ''' <summary>
        ''' These values are compared with IOException.HResult: IsFileInUseException checks the
        ''' first two, and the disk-full branch of FormatFileErrorMessage checks the last two.
        ''' </summary>
        Private Const HResultSharingViolation As Integer = &H80070020
        Private Const HResultLockViolation As Integer = &H80070021
        Private Const HResultDiskFull As Integer = &H80070070
        Private Const HResultHandleDiskFull As Integer = &H80070027

        Private Sub New()
        End Sub

        ''' <summary>
        ''' ファイル書き込み時の例外が「別プロセスにより使用中（ロック）」に起因するかを判定する。
        ''' </summary>
        Public Shared Function IsFileInUseException(ex As Exception) As Boolean
            ' Only IOException and its subclasses can qualify; any other type, or Nothing, returns
            ' False.
            Dim ioEx = TryCast(ex, IOException)
            If ioEx Is Nothing Then
                Return False
            End If
            Dim code As Integer = ioEx.HResult
            Return code = HResultSharingViolation OrElse code = HResultLockViolation
        End Function

        ''' <summary>
        ''' 例外がアクセス権限不足（書き込み先フォルダ権限・管理者権限で回避可能なもの）に起因するかを判定する。
        ''' </summary>
        Public Shared Function IsPermissionDeniedException(ex As Exception) As Boolean
            ' For Nothing both TypeOf tests are false, so the result is False.
            Return TypeOf ex Is UnauthorizedAccessException OrElse TypeOf ex Is SecurityException
        End Function

        ''' <summary>
        ''' 保存失敗時の分かりやすい日本語メッセージを組み立てる（対象ファイルパスを付与）。
        ''' </summary>
        Public Shared Function FormatFileErrorMessage(ex As Exception, filePath As String, operationName As String) As String
            ' Appended to every message below; a blank path adds nothing, otherwise a blank line
            ' and then the path.
            Dim pathInfo = If(String.IsNullOrWhiteSpace(filePath), String.Empty, Environment.NewLine & Environment.NewLine & "対象ファイル：" & filePath)

            ' Checks run from most to least specific, and the first match wins; anything unmatched
            ' reaches the generic message at the end.
            If IsFileInUseException(ex) Then
                Return operationName & "に失敗しました。" & Environment.NewLine &
                       "保存先のファイルが別のアプリ（Excel やブラウザ等）で開かれているため書き込めません。" & Environment.NewLine &
                       "該当ファイルを閉じてから再実行するか、別のファイル名で保存してください。" & pathInfo
            End If

            If IsPermissionDeniedException(ex) Then
                Return operationName & "に失敗しました。" & Environment.NewLine &
                       "保存先フォルダへの書き込み権限が不足しているか、対象ファイルが読み取り専用になっています。" & Environment.NewLine &
                       "デスクトップやドキュメントなど、書き込み可能な別のフォルダを選択してください。" & pathInfo
            End If

            If TypeOf ex Is DirectoryNotFoundException Then
                Return operationName & "に失敗しました。" & Environment.NewLine &
                       "保存先フォルダが見つかりません。フォルダが削除されたか、外付けドライブ／ネットワーク共有が切断されている可能性があります。" & pathInfo
            End If

            If TypeOf ex Is PathTooLongException Then
                Return operationName & "に失敗しました。" & Environment.NewLine &
                       "ファイルパスが長すぎます。ファイル名を短くするか、より浅い階層のフォルダへ保存してください。" & pathInfo
            End If

            Dim ioEx = TryCast(ex, IOException)
            If ioEx IsNot Nothing AndAlso (ioEx.HResult = HResultDiskFull OrElse ioEx.HResult = HResultHandleDiskFull) Then
                Return operationName & "に失敗しました。" & Environment.NewLine &
                       "保存先ドライブの空き容量が不足しています。空き容量を確保するか、別のドライブへ保存してください。" & pathInfo
            End If

            ' Any exception not matched above, including other IOExceptions, gets the generic
            ' wording plus its own Message.
            Return operationName & "中にエラーが発生しました。" & Environment.NewLine &
                   "詳細：" & ex.Message & pathInfo
        End Function

        ''' <summary>
        ''' Windows にネットワーク接続が存在する（オンライン）かを判定する。
        ''' </summary>
        Public Shared Function IsNetworkAvailable() As Boolean
            ' If the OS query itself throws, the code assumes the machine is online, so a failed
            ' check never produces an offline verdict on its own.
            Try
                Return NetworkInterface.GetIsNetworkAvailable()
            Catch
                Return True
            End Try
        End Function

        ''' <summary>
        ''' 指定URLが自マシンの localhost / 127.0.0.1 / ::1（ループバック）アドレスであるかを判定する。
        ''' ローカル開発サーバー（XAMPP・Laravel Herd 等）はインターネット非依存のため、
        ''' オフライン（機内モード・WiFi未接続）時でも検査・保存を続行してよい対象として扱う。
        ''' </summary>
        Public Shared Function IsLoopbackTarget(targetUri As Uri) As Boolean
            If targetUri Is Nothing Then
                Return False
            End If
            ' The explicit host comparison also accepts "localhost" in any letter case, in
            ' addition to what Uri.IsLoopback reports.
            Return targetUri.IsLoopback OrElse String.Equals(targetUri.Host, "localhost", StringComparison.OrdinalIgnoreCase)
        End Function

        ''' <summary>
        ''' HTTPリクエスト例外が「ネットワーク接続が存在しない（オフライン）」ことに起因するかを判定する。
        ''' (1) リモート対象で NetworkInterface.GetIsNetworkAvailable()=False（OS単位でオフライン）の場合、
        ''' または (2) ネットワーク停止・到達不能を示す SocketException（NetworkDown / NetworkUnreachable / HostUnreachable）が
        ''' 例外チェーン内に含まれる場合にオフラインと判定する。
        ''' ローカル（ループバック）対象では (1) の判定を行わない（自マシン完結のため）。
        ''' </summary>
        Public Shared Function IsOfflineNetworkError(ex As Exception, targetUri As Uri) As Boolean
            ' An OS-level offline state returns True at once, whatever ex is; for loopback targets
            ' this step is skipped, so only the socket check below can report them as offline.
            If Not IsLoopbackTarget(targetUri) AndAlso Not IsNetworkAvailable() Then
                Return True
            End If

            ' ネットワーク経路上の「停止・到達不能」系の SocketException を例外チェーン内から探す
            ' （ネットワーク停止 NetworkDown / ネットワーク到達不能 NetworkUnreachable / ホスト到達不能 HostUnreachable）
            Dim current As Exception = ex
            ' The walk follows InnerException so that a SocketException wrapped inside another
            ' exception is still found; other socket codes, such as a refused connection, do not
            ' count as offline.
            While current IsNot Nothing
                Dim socketEx = TryCast(current, SocketException)
                If socketEx IsNot Nothing Then
                    Select Case socketEx.SocketErrorCode
                        Case SocketError.NetworkDown, SocketError.NetworkUnreachable, SocketError.HostUnreachable
                            Return True
                    End Select
                End If
                current = current.InnerException
            End While

            ' Reached when neither test matched, which includes the case where ex is Nothing.
            Return False
        End Function

        ''' <summary>
        ''' オフライン検出時に利用者へ表示する共通ガイダンスメッセージを返す。
        ''' </summary>
        Public Shared Function GetOfflineGuidanceMessage() As String
            ' Fixed text with no inputs; its closing note about local servers matches the
            ' exemption that IsLoopbackTarget gives in IsOfflineNetworkError.
            Return "現在、パソコンがオフライン（インターネット未接続）状態です。" & Environment.NewLine &
                   "Wi-Fi や LAN ケーブルの接続状況、機内モード設定をご確認のうえ、オンラインになってから再度［チェック開始］を押してください。" & Environment.NewLine &
                   "（※ localhost / 127.0.0.1 のローカル検証サーバーはオフラインでも検査可能です）"
        End Function

    End Class

End Namespace
