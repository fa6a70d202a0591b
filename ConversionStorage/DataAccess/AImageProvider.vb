' Abstract contract for saving images in bulk or one by one, built on ADataHelper with the SQL
' Server connection path.
Namespace DataAccess

    Public MustInherit Class AImageProvider
        Inherits ADataHelper

        Public Sub New(ByVal connectionstring As String)
            MyBase.New(connectionstring, ProviderType.Sql)
        End Sub

        Public MustOverride Sub StoreImages(ByVal images As IEnumerable(Of Domain.Image))
        Public MustOverride Sub StoreImage(ByVal image As Domain.Image)

    End Class
End Namespace
