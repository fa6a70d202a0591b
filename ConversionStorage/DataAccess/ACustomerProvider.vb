Namespace DataAccess

    ''' <summary>
    ''' Storage contract for customers. It always uses the SQL Server connection form.
    ''' </summary>
    Public MustInherit Class ACustomerProvider
        Inherits ADataHelper

        Public Sub New(ByVal connectionstring As String)
            MyBase.New(connectionstring, ProviderType.Sql)
        End Sub

        Public MustOverride Sub StoreCustomer(ByVal customer As Domain.Customer)
        Public MustOverride Sub StoreCustomers(ByVal customers As IEnumerable(Of Domain.Customer))
    End Class
End Namespace
