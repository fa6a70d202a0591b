Namespace Domain
    ''' <summary>
    ''' One payment or charge against a receipt item (Transactions). DocID is stored as DocumentID.
    ''' </summary>
    Public Class Transaction

        Public Property ID As Integer
        Public Property ReceiptID As Integer
        Public Property ReceiptItemID As Integer
        Public Property DocID As Integer
        Public Property Amount As Decimal
        Public Property AccountID As Integer
        Public Property FeeItemID As Integer
        Public Property RefTransID As Integer
        Public Property PaymentReference As String = String.Empty
        Public Property POAReceiptID As Integer
        Public Property TransactionType As Integer
        Public Property Void As Boolean
        Public Property PaymentType As String = String.Empty

    End Class
End Namespace
