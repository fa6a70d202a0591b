Namespace Domain
    ''' <summary>
    ''' A link from one document to another (RelatedDocs).
    ''' </summary>
    Public Class RelatedDocument

        ''' <summary>
        ''' Every id and SortOrder are nullable, so any of them can stay Nothing; the three release
        ''' flags start False and the text members start empty.
        ''' </summary>
        Public Property RelatedDocID As Integer?
        Public Property DocID As Integer?
        Public Property RelationID As Integer?
        Public Property RelatedDocNumber As String = String.Empty
        Public Property RelatedBook As String = String.Empty
        Public Property RelatedPage As String = String.Empty
        Public Property PartialRelease As Boolean
        Public Property FullRelease As Boolean
        Public Property Released As Boolean
        Public Property SortOrder As Integer?

    End Class
End Namespace
