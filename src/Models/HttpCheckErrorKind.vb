Namespace Models
    ''' <summary>HTTP チェックでの分類済みエラー種別。</summary>
    Public Enum HttpCheckErrorKind
        ''' <summary>エラーなし（HTTP ステータスが成功）</summary>
        None = 0

        ''' <summary>HTTP ステータスが失敗</summary>
        HttpStatusError = 1

        ''' <summary>タイムアウト</summary>
        Timeout = 2

        ''' <summary>DNS 解決失敗</summary>
        DnsFailure = 3

        ''' <summary>SSL/TLS 証明書エラー</summary>
        SslCertificateError = 4

        ''' <summary>接続失敗（その他）</summary>
        ConnectionFailure = 5

        ''' <summary>リダイレクトループ</summary>
        RedirectLoop = 6

        ''' <summary>リダイレクトが多すぎる</summary>
        TooManyRedirects = 7

        ''' <summary>無効な URL</summary>
        InvalidUrl = 8

        ''' <summary>オフライン</summary>
        Offline = 9

        ''' <summary>分類不能なエラー</summary>
        UnknownError = 10

        ''' <summary>HTTP ステータスが 404 / 410（見つからない）</summary>
        NotFound = 11

        ''' <summary>HTTP ステータスがその他の失敗</summary>
        OtherHttpError = 12
    End Enum
End Namespace
