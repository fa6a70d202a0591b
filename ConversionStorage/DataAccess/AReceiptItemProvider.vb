' Abstract contract for saving receipt items, as a sequence or one at a time, through ADataHelper
' with a SQL connection string.
Namespace DataAccess

    Public MustInherit Class AReceiptItemProvider
        Inherits ADataHelper

        Public Sub New(ByVal connectionstring As String)
            MyBase.New(connectionstring, ProviderType.Sql)
        End Sub

        Public MustOverride Sub StoreReceiptItems(ByVal receiptitems As IEnumerable(Of Domain.ReceiptItem))
        Public MustOverride Sub StoreReceiptItem(ByVal receiptitem As Domain.ReceiptItem)

    End Class
End Namespace
