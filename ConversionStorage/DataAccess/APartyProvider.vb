' Abstract contract for saving parties in bulk or one by one, inheriting ADataHelper's SQL Server
' query and write helpers.
Namespace DataAccess

    Public MustInherit Class APartyProvider
        Inherits ADataHelper

        Public Sub New(ByVal connectionstring As String)
            MyBase.New(connectionstring, ProviderType.Sql)
        End Sub

        Public MustOverride Sub StoreParties(ByVal parties As IEnumerable(Of Domain.Party))
        Public MustOverride Sub StoreParty(ByVal party As Domain.Party)

    End Class
End Namespace
