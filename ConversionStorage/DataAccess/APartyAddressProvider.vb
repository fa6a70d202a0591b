' Abstract contract for saving party addresses, either a whole sequence or a single address,
' through ADataHelper's SQL Server helpers.
Namespace DataAccess

    Public MustInherit Class APartyAddressProvider
        Inherits ADataHelper

        Public Sub New(ByVal connectionstring As String)
            MyBase.New(connectionstring, ProviderType.Sql)
        End Sub

        Public MustOverride Sub StorePartyAddresses(ByVal address As IEnumerable(Of Domain.PartyAddress))
        Public MustOverride Sub StorePartyAddress(ByVal address As Domain.PartyAddress)

    End Class
End Namespace
