' Defines the resource kinds, each with a fixed integer value, used to classify checked resources.
Namespace Models
    ''' <summary>リソース種類。</summary>
    Public Enum ResourceCategory
        InternalPage = 0
        InternalLink = 1
        Anchor = 2
        Image = 3
        Stylesheet = 4
        Script = 5
        ExternalLink = 6
    End Enum
End Namespace
