' Abstract contract for saving document-instrument records, in bulk or one at a time, on
' ADataHelper's SQL Server path; subclasses implement both writes.
Namespace DataAccess

    Public MustInherit Class ADocumentInstrumentProvider
        Inherits ADataHelper

        Public Sub New(ByVal connectionstring As String)
            MyBase.New(connectionstring, ProviderType.Sql)
        End Sub

        Public MustOverride Sub StoreDocumentInstruments(ByVal documentinstruments As IEnumerable(Of Domain.DocumentInstrument))
        Public MustOverride Sub StoreDocumentInstrument(ByVal documentinstrument As Domain.DocumentInstrument)

    End Class
End Namespace
