' Writes links between documents and instruments (with book, page and a primary flag) to the
' DocInstruments table, one INSERT per link. Both the single and bulk store methods route through
' one private routine, so the statement text exists in one place.
Imports System.Data
Imports ConversionStorage.Domain

Namespace DataAccess
Public Class DocumentInstrumentProvider : Inherits ADocumentInstrumentProvider

    Public Sub New(ByVal connectionString As String)
        MyBase.New(connectionString)
    End Sub

    Public Overrides Sub StoreDocumentInstruments(ByVal documentinstruments As IEnumerable(Of Domain.DocumentInstrument))
        ' An empty sequence stores nothing; links are inserted in enumeration order, each with its
        ' own parameter list.
        For Each d As DocumentInstrument In documentinstruments
            storeSingleDocumentInstrument(d)
        Next
    End Sub

    Public Overrides Sub StoreDocumentInstrument(ByVal documentinstrument As DocumentInstrument)
        storeSingleDocumentInstrument(documentinstrument)
    End Sub

    Private Sub storeSingleDocumentInstrument(ByVal documentinstrument As DocumentInstrument)
        Me.Insert(Of Integer)("INSERT INTO DocInstruments (DocID, InstrumentID, Book, Page, IsPrimary) VALUES (@DocID, @InstrumentID, @Book, @Page, @IsPrimary)", parameters(documentinstrument))

    End Sub

    Private Function parameters(ByVal documentinstrument As DocumentInstrument) As List(Of IDbDataParameter)
        Dim params As New List(Of IDbDataParameter)
        params.Add(New Parameter("@DocInstrumentID", documentinstrument.Id))
        params.Add(New Parameter("@DocID", documentinstrument.DocumentId))
        params.Add(New Parameter("@InstrumentID", documentinstrument.InstrumentId))
        params.Add(New Parameter("@Book", documentinstrument.Book))
        params.Add(New Parameter("@Page", documentinstrument.Page))
        params.Add(New Parameter("@IsPrimary", documentinstrument.IsPrimary))
        Return params
    End Function
    
End Class
End Namespace
