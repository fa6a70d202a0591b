Namespace Domain
    ''' <summary>
    ''' One charged line of a receipt (ReceiptItems). Department is stored as DepartmentID.
    ''' </summary>
    Public Class ReceiptItem

        Public Property ID As Integer
        Public Property ReceiptID As Integer
        Public Property DocID As Integer
        Public Property InstrumentID As Integer
        Public Property Description As String = String.Empty
        Public Property ChargeTotal As Decimal
        Public Property SortOrder As Integer
        Public Property Department As Integer

    End Class
End Namespace
