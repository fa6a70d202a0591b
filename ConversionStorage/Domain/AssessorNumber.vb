Namespace Domain
    ''' <summary>
    ''' One assessor (parcel) number of a document (AssessorNumbers). The member a holds the number.
    ''' </summary>
    Public Class AssessorNumber

        Public Property DocID As Integer
        Public Property a As String = String.Empty
        Public Property FromReceipt As Boolean

    End Class
End Namespace
