' Abstract contract for saving party lookup records, as a sequence or one at a time, on
' ADataHelper's SQL Server path.
Namespace DataAccess

    Public MustInherit Class APartyLookupProvider
        Inherits ADataHelper

        Public Sub New(ByVal connectionstring As String)
            MyBase.New(connectionstring, ProviderType.Sql)
        End Sub

        Public MustOverride Sub StorePartyLookups(ByVal partylookups As IEnumerable(Of Domain.PartyLookup))
        Public MustOverride Sub StorePartyLookup(ByVal partylookup As Domain.PartyLookup)

    End Class
End Namespace
