' Abstract contract for bulk-saving marriage licenses, built on ADataHelper and always given a SQL
' Server connection string.
Namespace DataAccess

    Public MustInherit Class AMarriageLicenseProvider
        Inherits ADataHelper

        Public Sub New(ByVal connectionstring As String)
            MyBase.New(connectionstring, ProviderType.Sql)
        End Sub

        Public MustOverride Sub StoreLicenses(ByVal marriagelicenses As IEnumerable(Of Domain.MarriageLicense))

    End Class
End Namespace
