' Abstract contract for saving related-document records, as a batch or one by one, on top of
' ADataHelper's SQL Server connection handling.
Namespace DataAccess

    Public MustInherit Class ARelatedDocProvider
        Inherits ADataHelper

        Public Sub New(ByVal connectionstring As String)
            MyBase.New(connectionstring, ProviderType.Sql)
        End Sub

        Public MustOverride Sub StoreRelatedDocs(ByVal relatedDocs As IEnumerable(Of Domain.RelatedDocument))
        Public MustOverride Sub StoreRelatedDoc(ByVal relatedDoc As Domain.RelatedDocument)

    End Class
End Namespace
