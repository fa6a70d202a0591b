' Reads and writes rows of the Documents table. GetDocumentByCode selects a row by document number
' and maps it through documentFromReader. StoreDocument and StoreDocuments run one INSERT per
' document, and UpdateDocument rewrites the row whose DocID matches. All writes draw their values
' from one parameter builder, which turns unset optional dates and non-positive amounts and vendor
' ids into SQL nulls. The INSERT text appears twice, so a column change must reach both copies,
' the UPDATE, the builder and the reader.
Imports ConversionStorage.Domain
Imports System.Collections.Generic
Imports System.Data

Namespace DataAccess
Public Class DocumentProvider
    Inherits ADocumentProvider

    Public Sub New(ByVal connectionString As String)
        MyBase.New(connectionString)
    End Sub

    Public Overrides Function GetDocumentByCode(ByVal code As String) As Document
        ' The code is embedded as a quoted literal. A Nothing code becomes an empty string and
        ' each single quote is doubled, so 12'B is sent as '12''B'. The match is on the Docnumber
        ' column, and the resulting row is mapped by documentFromReader through
        ' GetSingleItemQuery.
        Return GetSingleItemQuery(Of Document)("SELECT * FROM Documents WHERE Docnumber = '" & If(code, "").Replace("'", "''") & "'", AddressOf documentFromReader)

    End Function

    Public Overrides Sub StoreDocuments(ByVal documents As IEnumerable(Of Document))
        ' An empty sequence issues no statements. Documents are inserted one by one in enumeration
        ' order, and a failing insert ends the loop with the earlier documents already passed to
        ' Insert.
        For Each d As Document In documents
            ' The statement lists thirty-three columns, and placeholder names often differ from
            ' the column names; for example, RecordDateTime takes @RecDateTime and CreateDateTime
            ' takes @DateCreated.
            Me.Insert(Of Integer)("INSERT INTO Documents (DocNumber, DepartmentID, DocumentDate, RecordDateTime, Pages, CustomerID, Notes, Consideration, UCCDesc, ReturnTo, ReturnAdd1, ReturnAdd2, ReturnCity, ReturnState, ReturnZip, DateReturned, FileNumber, CreateDateTime, CreatorID, LastModDateTime, LastModID, ReceivedFrom, Paid, ReleasedBy, Exempt, Charged, TitleNumber, ValidatedDate, eVendorID, ReceiptID, eRecorded, PrintReturnLabel, oldDocNumber) VALUES (@DocNumber, @DepartmentID, @DocDate, @RecDateTime, @Pages, @CustID, @Notes, @Consideration, @UCCDesc, @ReturnTo, @ReturnAdd1, @ReturnAdd2, @ReturnCity, @ReturnState, @ReturnZip, @DateReturned, @FileNumber, @DateCreated, @CreatorID, @LastModDate, @ModID, @ReceivedFrom, @Paid, @ReleasedBy, @Exempt, @Charged, @TitleNumber, @ValidatedDate, @eVendorID, @ReceiptID, @ERecorded, @PrintReturnLabels, @OldDocNumber)", parameters(d))
        Next
    End Sub

    Private Sub StoreSingleDocument(ByVal document As Document)
        ' Same statement as in StoreDocuments; the two copies must be kept identical.
        Me.Insert(Of Integer)("INSERT INTO Documents (DocNumber, DepartmentID, DocumentDate, RecordDateTime, Pages, CustomerID, Notes, Consideration, UCCDesc, ReturnTo, ReturnAdd1, ReturnAdd2, ReturnCity, ReturnState, ReturnZip, DateReturned, FileNumber, CreateDateTime, CreatorID, LastModDateTime, LastModID, ReceivedFrom, Paid, ReleasedBy, Exempt, Charged, TitleNumber, ValidatedDate, eVendorID, ReceiptID, eRecorded, PrintReturnLabel, oldDocNumber) VALUES (@DocNumber, @DepartmentID, @DocDate, @RecDateTime, @Pages, @CustID, @Notes, @Consideration, @UCCDesc, @ReturnTo, @ReturnAdd1, @ReturnAdd2, @ReturnCity, @ReturnState, @ReturnZip, @DateReturned, @FileNumber, @DateCreated, @CreatorID, @LastModDate, @ModID, @ReceivedFrom, @Paid, @ReleasedBy, @Exempt, @Charged, @TitleNumber, @ValidatedDate, @eVendorID, @ReceiptID, @ERecorded, @PrintReturnLabels, @OldDocNumber)", parameters(document))
    End Sub

    Public Overrides Sub StoreDocument(ByVal document As Document)
        storeSingleDocument(document)
    End Sub

    Public Overrides Sub UpdateDocument(ByVal document As Domain.Document)
        ' Rewrites the listed columns of the row whose DocID equals document.Id, including the
        ' creation fields. A partially filled document would therefore overwrite stored values
        ' with its own defaults or with nulls.
        Me.Update("UPDATE Documents SET DocNumber = @DocNumber, DepartmentID = @DepartmentID, DocumentDate = @DocDate, RecordDateTime = @RecDateTime, Pages = @Pages, CustomerID = @CustID, Notes = @Notes, Consideration = @Consideration, UCCDesc = @UCCDesc, ReturnTo = @ReturnTo, ReturnAdd1 = @ReturnAdd1, ReturnAdd2 = @ReturnAdd2, ReturnCity = @ReturnCity, ReturnState = @ReturnState, ReturnZip = @ReturnZip, DateReturned = @DateReturned, FileNumber = @FileNumber, CreateDateTime = @DateCreated, CreatorID = @CreatorID, LastModDateTime = @LastModDate, LastModID = @ModID, ReceivedFrom = @ReceivedFrom, Paid = @Paid, ReleasedBy = @ReleasedBy, Exempt = @Exempt, Charged = @Charged, TitleNumber = @TitleNumber, ValidatedDate = @ValidatedDate, eVendorID = @eVendorID, ReceiptID = @ReceiptID, eRecorded = @ERecorded, PrintReturnLabel = @PrintReturnLabels WHERE DocID = @DocID", parameters(document))
    End Sub

    Private Function parameters(ByVal document As Document) As List(Of IDbDataParameter)
        Dim params As New List(Of IDbDataParameter)
        params.Add(New Parameter("@DocID", document.Id))
        params.Add(New Parameter("@DocNumber", document.DocNum))
        params.Add(New Parameter("@DepartmentID", document.DeptID))
        ' A nullable date becomes a SqlDateTime when it is set and SqlDateTime.Null otherwise, so
        ' an unset DocDate is stored as NULL rather than as a default date.
        params.Add(New Parameter("@DocDate", DbType.DateTime, If(document.DocDate.HasValue, CType(document.DocDate.Value, System.Data.SqlTypes.SqlDateTime), System.Data.SqlTypes.SqlDateTime.Null)))
        params.Add(New Parameter("@RecDateTime", document.RecDateTime))
        params.Add(New Parameter("@Pages", document.Pages))
        params.Add(New Parameter("@CustId", document.CustID))
        params.Add(New Parameter("@Notes", document.Notes))
        ' Consideration is sent only when it has a value above zero: 150.00 is stored as 150.00,
        ' while 0, a negative amount or no value all become NULL.
        params.Add(New Parameter("@Consideration", DbType.Currency, If(document.Consideration.HasValue AndAlso document.Consideration.Value > 0, CType(document.Consideration.Value, System.Data.SqlTypes.SqlDecimal), System.Data.SqlTypes.SqlDecimal.Null)))
        params.Add(New Parameter("@UCCDesc", document.UCCDesc))
        params.Add(New Parameter("@ReturnTo", document.ReturnTo))
        params.Add(New Parameter("@ReturnAdd1", document.ReturnAddress1))
        params.Add(New Parameter("@ReturnAdd2", document.ReturnAddress2))
        params.Add(New Parameter("@ReturnCity", document.ReturnCity))
        params.Add(New Parameter("@ReturnState", document.ReturnState))
        params.Add(New Parameter("@ReturnZip", document.ReturnZip))
        params.Add(New Parameter("@DateReturned", DbType.DateTime, If(document.DateReturned.HasValue, CType(document.DateReturned.Value, System.Data.SqlTypes.SqlDateTime), System.Data.SqlTypes.SqlDateTime.Null)))
        params.Add(New Parameter("@FileNumber", document.FileNumber))
        params.Add(New Parameter("@DateCreated", document.DateCreated))
        params.Add(New Parameter("@CreatorID", document.CreatorID))
        params.Add(New Parameter("@LastModDate", document.DateModified))
        params.Add(New Parameter("@ModID", document.LastModID))
        params.Add(New Parameter("@ReceiptID", document.ReceiptID))
        params.Add(New Parameter("@ERecorded", document.eRecorded))
        params.Add(New Parameter("@PrintReturnLabels", document.PrintReturnLabel))
        params.Add(New Parameter("@OldDocNumber", document.OldDocNumber))

        params.Add(New Parameter("@ReceivedFrom", document.ReceivedFrom))
        ' Paid follows the same rule as Consideration, so a payment of 0 is stored as NULL, not 0.
        params.Add(New Parameter("@Paid", DbType.Currency, If(document.Paid.HasValue AndAlso document.Paid.Value > 0, CType(document.Paid.Value, System.Data.SqlTypes.SqlDecimal), System.Data.SqlTypes.SqlDecimal.Null)))
        ' DateValidated, like DocDate and DateReturned, becomes NULL when unset.
        params.Add(New Parameter("@ValidatedDate", DbType.DateTime, If(document.DateValidated.HasValue, CType(document.DateValidated.Value, System.Data.SqlTypes.SqlDateTime), System.Data.SqlTypes.SqlDateTime.Null)))
        ' eVendorID is sent as NULL unless it holds a positive value, so an id of 0 is stored as
        ' NULL.
        params.Add(New Parameter("@eVendorID", DbType.Int32, If(document.eVendorID.HasValue AndAlso document.eVendorID.Value > 0, CType(document.eVendorID.Value, System.Data.SqlTypes.SqlInt32), System.Data.SqlTypes.SqlInt32.Null)))
        params.Add(New Parameter("@Exempt", document.Exempt))
        params.Add(New Parameter("@Charged", document.Charged))
        params.Add(New Parameter("@ReleasedBy", document.ReleasedBy))
        params.Add(New Parameter("@TitleNumber", document.TitleNumber))

        Return params

    End Function

    ''' <summary>
    ''' Builds a document from a Documents row, column by column.
    ''' </summary>
    Private Function documentFromReader(ByVal reader As IDataReader) As Document
        Dim d As New Document
        ' Columns are looked up by name through GetOrdinal, which throws if the result set lacks a
        ' column, so the query must return every column read here. The SELECT * in
        ' GetDocumentByCode supplies them as long as the table has them.
        d.Id = GetInt(reader, reader.GetOrdinal("DocID"))
        d.DocNum = GetString(reader, reader.GetOrdinal("DocNumber"))
        d.DeptID = GetInt(reader, reader.GetOrdinal("DepartmentID"))
        ' Only DocumentDate, DateReturned and ValidatedDate are read through GetNullableDate,
        ' matching the three dates the builder may write as NULL; the other dates go through
        ' GetDate.
        d.DocDate = GetNullableDate(reader, reader.GetOrdinal("DocumentDate"))
        d.RecDateTime = GetDate(reader, reader.GetOrdinal("RecordDateTime"))
        d.Pages = GetInt(reader, reader.GetOrdinal("Pages"))
        d.CustID = GetInt(reader, reader.GetOrdinal("CustomerID"))
        d.Notes = GetString(reader, reader.GetOrdinal("Notes"))
        ' Consideration and Paid, which the builder writes as NULL when they are not positive, are
        ' read back through GetDecimal.
        d.Consideration = GetDecimal(reader, reader.GetOrdinal("Consideration"))
        d.UCCDesc = GetString(reader, reader.GetOrdinal("UCCDesc"))
        d.ReturnTo = GetString(reader, reader.GetOrdinal("ReturnTo"))
        d.ReturnAddress1 = GetString(reader, reader.GetOrdinal("ReturnAdd1"))
        d.ReturnAddress2 = GetString(reader, reader.GetOrdinal("ReturnAdd2"))
        d.ReturnCity = GetString(reader, reader.GetOrdinal("ReturnCity"))
        d.ReturnState = GetString(reader, reader.GetOrdinal("ReturnState"))
        d.ReturnZip = GetString(reader, reader.GetOrdinal("ReturnZip"))
        d.DateReturned = GetNullableDate(reader, reader.GetOrdinal("DateReturned"))
        d.FileNumber = GetString(reader, reader.GetOrdinal("FileNumber"))
        d.DateCreated = GetDate(reader, reader.GetOrdinal("CreateDateTime"))
        d.CreatorID = GetInt(reader, reader.GetOrdinal("CreatorID"))
        d.DateModified = GetDate(reader, reader.GetOrdinal("LastModDateTime"))
        d.LastModID = GetInt(reader, reader.GetOrdinal("LastModID"))
        d.ReceivedFrom = GetString(reader, reader.GetOrdinal("ReceivedFrom"))
        d.Paid = GetDecimal(reader, reader.GetOrdinal("Paid"))
        d.ReleasedBy = GetString(reader, reader.GetOrdinal("ReleasedBy"))
        d.Exempt = GetBoolean(reader, reader.GetOrdinal("Exempt"))
        d.Charged = GetBoolean(reader, reader.GetOrdinal("Charged"))
        d.TitleNumber = GetString(reader, reader.GetOrdinal("TitleNumber"))
        d.DateValidated = GetNullableDate(reader, reader.GetOrdinal("ValidatedDate"))
        d.eVendorID = GetInt(reader, reader.GetOrdinal("eVendorID"))
        d.ReceiptID = GetInt(reader, reader.GetOrdinal("ReceiptID"))
        d.eRecorded = GetBoolean(reader, reader.GetOrdinal("eRecorded"))
        d.PrintReturnLabel = GetBoolean(reader, reader.GetOrdinal("PrintReturnLabel"))
        d.OldDocNumber = GetString(reader, reader.GetOrdinal("oldDocNumber"))
        Return d
    End Function

End Class
End Namespace
