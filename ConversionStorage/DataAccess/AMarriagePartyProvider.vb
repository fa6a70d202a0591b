' Abstract contract for bulk-saving marriage parties on top of ADataHelper, constructed with the
' Sql provider type.
Namespace DataAccess

    Public MustInherit Class AMarriagePartyProvider
        Inherits ADataHelper

        Public Sub New(ByVal connectionstring As String)
            MyBase.New(connectionstring, ProviderType.Sql)
        End Sub

        Public MustOverride Sub StoreMarriageParties(ByVal marriageparties As IEnumerable(Of Domain.MarriageParty))

    End Class
End Namespace
