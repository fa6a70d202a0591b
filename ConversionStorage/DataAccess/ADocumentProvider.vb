' Abstract contract for storing, updating and looking up documents by code. Its constructor always
' takes the Sql path, which resets the connection string that all providers share.
Namespace DataAccess

    Public MustInherit Class ADocumentProvider
        Inherits ADataHelper

        Public Sub New(ByVal connectionstring As String)
            MyBase.New(connectionstring, ProviderType.Sql)
        End Sub


        Public MustOverride Sub StoreDocuments(ByVal documents As IEnumerable(Of Domain.Document))
        Public MustOverride Sub StoreDocument(ByVal document As Domain.Document)
        Public MustOverride Sub UpdateDocument(ByVal document As Domain.Document)
        Public MustOverride Function GetDocumentByCode(ByVal code As String) As Domain.Document

    End Class
End Namespace
