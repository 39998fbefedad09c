' Plain data holders for one parsed page. A page carries its effective base URI, a case-sensitive
' set of anchor ids, any parse error text, and a list of references. Each reference keeps its raw
' attribute value next to its resolved URI, its fragment-free normalized URL and its fragment.
Namespace Services
    Public Class ExtractedResourceReference
        Public Property Category As Models.ResourceCategory
        Public Property RawAttributeValue As String = String.Empty
        Public Property NormalizedUrlWithoutFragment As String = String.Empty
        Public Property ResolvedUri As Uri
        Public Property Fragment As String = String.Empty
        Public Property IsFragmentOnly As Boolean
        Public Property LinkText As String = String.Empty
        Public Property TagDescription As String = String.Empty

        Public Property IsEmbeddedSubResource As Boolean

        ''' <summary>
        ''' Starts at 1, so a newly created reference already counts the occurrence that produced
        ''' it.
        ''' </summary>
        Public Property OccurrenceCount As Integer = 1
    End Class

    Public Class ExtractedPageData
        Public Property EffectiveBaseUri As Uri
        Public Property AnchorIds As New HashSet(Of String)(StringComparer.Ordinal)
        Public Property References As New List(Of ExtractedResourceReference)
        Public Property ParseErrorMessage As String = String.Empty
    End Class
End Namespace
