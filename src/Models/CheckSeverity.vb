Namespace Models
    ''' <summary>チェック結果の深刻度（UI 配色・フィルタ用）。</summary>
    Public Enum CheckSeverity
        ''' <summary>正常</summary>
        Ok = 0
        ''' <summary>リダイレクト等</summary>
        Redirect = 1
        ''' <summary>エラー・到達不能等</summary>
        [Error] = 2
    End Enum
End Namespace
