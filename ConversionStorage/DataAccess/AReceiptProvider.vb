' Abstract contract for receipt storage: bulk and single saves plus fetching one receipt by its
' code, all running on ADataHelper's SQL Server helpers.
Namespace DataAccess

    Public MustInherit Class AReceiptProvider
        Inherits ADataHelper

        Public Sub New(ByVal connectionstring As String)
            MyBase.New(connectionstring, ProviderType.Sql)
        End Sub

        Public MustOverride Sub StoreReceipts(ByVal receipts As IEnumerable(Of Domain.Receipt))
        Public MustOverride Sub StoreReceipt(ByVal receipt As Domain.Receipt)
        Public MustOverride Function GetReceiptByCode(ByVal code As String) As Domain.Receipt
    End Class
End Namespace
