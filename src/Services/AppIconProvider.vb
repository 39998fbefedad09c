Imports DevExpress.Utils.Svg

Namespace Services

''' <summary>
''' アプリアイコンと各画面の SVG アイコンを提供する。
''' アイコンの原画はないため、SVG はすべて空のプレースホルダー。
''' </summary>
Public NotInheritable Class AppIconProvider

    ''' <summary>
    ''' A well-formed but empty 16 by 16 SVG document, which every icon getter below parses.
    ''' </summary>
    Private Const BlankSvgDocument As String = "<svg xmlns=""http://www.w3.org/2000/svg"" width=""16"" height=""16"" viewBox=""0 0 16 16""></svg>"

    ''' <summary>
    ''' The constructor is private and every member is Shared, so the class is never instantiated.
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>実行ファイルに関連付けられたアイコン。取得できなければ Nothing。</summary>
    Public Shared Function LoadApplicationIcon() As Icon
        ' ExtractAssociatedIcon can throw, for example when the path cannot be read. The bare
        ' Catch turns any failure into Nothing, so callers must test the result before assigning
        ' it to a form.
        Try
            Return Icon.ExtractAssociatedIcon(Application.ExecutablePath)
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Calls SvgImage.FromString on every call, and nothing is cached here. Each getter call
    ''' therefore costs one parse of the blank document.
    ''' </summary>
    Private Shared Function Placeholder() As SvgImage
        Return SvgImage.FromString(BlankSvgDocument)
    End Function

    ''' <summary>
    ''' Every public getter delegates to Placeholder, so all of them yield the same empty drawing.
    ''' Giving one screen its own image means changing only that getter's body.
    ''' </summary>
    Public Shared Function GetAppLogoIcon() As SvgImage
        Return Placeholder()
    End Function

    Public Shared Function GetCheckLatestIcon() As SvgImage
        Return Placeholder()
    End Function

    Public Shared Function GetClearIcon() As SvgImage
        Return Placeholder()
    End Function

    Public Shared Function GetCopyRowDetailIcon() As SvgImage
        Return Placeholder()
    End Function

    Public Shared Function GetCopyUrlIcon() As SvgImage
        Return Placeholder()
    End Function

    Public Shared Function GetDalrilinWebIcon() As SvgImage
        Return Placeholder()
    End Function

    Public Shared Function GetDetailIcon() As SvgImage
        Return Placeholder()
    End Function

    Public Shared Function GetExitIcon() As SvgImage
        Return Placeholder()
    End Function

    Public Shared Function GetExportCsvIcon() As SvgImage
        Return Placeholder()
    End Function

    Public Shared Function GetExportHtmlIcon() As SvgImage
        Return Placeholder()
    End Function

    Public Shared Function GetInfoIcon() As SvgImage
        Return Placeholder()
    End Function

    Public Shared Function GetOnlineManualIcon() As SvgImage
        Return Placeholder()
    End Function

    Public Shared Function GetOpenSourcePageIcon() As SvgImage
        Return Placeholder()
    End Function

    Public Shared Function GetOpenTargetUrlIcon() As SvgImage
        Return Placeholder()
    End Function

    ''' <summary>
    ''' GetPlayIcon and GetPlayWhiteIcon are separate entry points even though both return identical
    ''' images, so callers can bind each one independently.
    ''' </summary>
    Public Shared Function GetPlayIcon() As SvgImage
        Return Placeholder()
    End Function

    Public Shared Function GetPlayWhiteIcon() As SvgImage
        Return Placeholder()
    End Function

    Public Shared Function GetRecheckIcon() As SvgImage
        Return Placeholder()
    End Function

    Public Shared Function GetSettingsIcon() As SvgImage
        Return Placeholder()
    End Function

    Public Shared Function GetStopIcon() As SvgImage
        Return Placeholder()
    End Function

    Public Shared Function GetTabAllIcon() As SvgImage
        Return Placeholder()
    End Function

    Public Shared Function GetTabErrorIcon() As SvgImage
        Return Placeholder()
    End Function

    Public Shared Function GetTabImageIcon() As SvgImage
        Return Placeholder()
    End Function

    ''' <summary>
    ''' The tab getters follow the same pattern as the rest, with no caching and no parameters.
    ''' </summary>
    Public Shared Function GetTabRedirectIcon() As SvgImage
        Return Placeholder()
    End Function

End Class

End Namespace
