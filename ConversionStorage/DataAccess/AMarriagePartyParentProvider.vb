' Abstract contract for bulk-saving the parents of marriage parties, using ADataHelper's query
' helpers over SQL Server.
Namespace DataAccess

    Public MustInherit Class AMarriagePartyParentProvider
        Inherits ADataHelper

        Public Sub New(ByVal connectionstring As String)
            MyBase.New(connectionstring, ProviderType.Sql)
        End Sub

        Public MustOverride Sub StoreMarriagePartyParents(ByVal marriagepartyparents As IEnumerable(Of Domain.MarriagePartyParent))

    End Class
End Namespace
