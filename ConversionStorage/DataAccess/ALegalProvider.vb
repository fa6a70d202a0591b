' Abstract contract for saving legal records in bulk or one at a time through ADataHelper's SQL
' Server helpers.
Namespace DataAccess

    Public MustInherit Class ALegalProvider
        Inherits ADataHelper

        Public Sub New(ByVal connectionstring As String)
            MyBase.New(connectionstring, ProviderType.Sql)
        End Sub

        Public MustOverride Sub StoreLegals(ByVal legals As IEnumerable(Of Domain.Legal))
        Public MustOverride Sub StoreLegal(ByVal legal As Domain.Legal)

    End Class
End Namespace
