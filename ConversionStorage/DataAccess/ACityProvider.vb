Namespace DataAccess

    ''' <summary>
    ''' Storage contract for cities. It always uses the SQL Server connection form.
    ''' </summary>
    Public MustInherit Class ACityProvider
        Inherits ADataHelper

        Public Sub New(ByVal connectionstring As String)
            MyBase.New(connectionstring, ProviderType.Sql)
        End Sub

        Public MustOverride Sub StoreCities(ByVal cities As IEnumerable(Of Domain.City))
        Public MustOverride Sub StoreCity(ByVal city As Domain.City)
    End Class
End Namespace
