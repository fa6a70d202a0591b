Namespace Domain
    ''' <summary>
    ''' One assessor (parcel) number of a document (AssessorNumbers).
    ''' </summary>
    Public Class AssessorNumber

        Public Property DocID As Integer
        Public Property Number As String = String.Empty
        Public Property FromReceipt As Boolean

    End Class
End Namespace
