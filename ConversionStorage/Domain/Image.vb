Namespace Domain
    ''' <summary>
    ''' One page image of a document (Images). RelativePath is below the resource path.
    ''' </summary>
    Public Class Image

        Public Property DocID As Integer
        Public Property RelativePath As String = String.Empty
        Public Property FileName As String = String.Empty
        Public Property PageNumber As Integer
        Public Property ImageTypeID As Integer

    End Class
End Namespace
