Namespace Domain
    ''' <summary>
    ''' One customer account (Customers). The Cust prefix is dropped in the column names.
    ''' </summary>
    Public Class Customer

        ''' <summary>
        ''' Every text member starts as empty text rather than Nothing, so a customer filled in only
        ''' in part still has a value for each string.
        ''' </summary>
        Public Property CustName As String = String.Empty
        Public Property CustAddress1 As String = String.Empty
        Public Property CustAddress2 As String = String.Empty
        Public Property CustCity As String = String.Empty
        Public Property CustState As String = String.Empty
        Public Property CustZip As String = String.Empty
        Public Property CustPhone As String = String.Empty
        Public Property CustFax As String = String.Empty
        Public Property CustEmail As String = String.Empty
        ''' <summary>
        ''' CustCredit and CustDebit are two separate flags, each False until set; nothing here
        ''' stops both from being True or both False.
        ''' </summary>
        Public Property CustCredit As Boolean
        Public Property CustDebit As Boolean
        Public Property Limit As Decimal
        Public Property Active As Boolean
        Public Property AcctType As Integer
        Public Property CustPrintReturnLabels As Boolean
        Public Property ExternalID As String = String.Empty
        Public Property Contact As String = String.Empty
        Public Property Notes As String = String.Empty

    End Class
End Namespace
