Namespace CommonUtil

    ''' <summary>
    ''' Filled by DocumentTextCleaner.Clean, which sets each string member to trimmed or empty text,
    ''' never Nothing.
    ''' </summary>
    Public Class CleanedUpDocument
        Public Property DocNumber As String
        Public Property DocDate As Date?
        Public Property RecordDateTime As Date
        Public Property Notes As String
        Public Property UserID As Integer
        Public Property ReturnDate As Date?
        Public Property ReturnTo As String
        Public Property ReturnAdd1 As String
        Public Property ReturnAdd2 As String
        Public Property ReturnCity As String
        Public Property ReturnState As String
    End Class

    ''' <summary>
    ''' Cleans one source document: DocumentDate becomes DocDate and RecordDate (date and time)
    ''' becomes RecordDateTime.
    ''' </summary>
    Public Class DocumentTextCleaner
        Public Shared Function Clean(ByVal fields As List(Of DirtyFieldData)) As CleanedUpDocument
            ' DirtyFields trims each value and matches names ignoring case; when a name repeats in
            ' the list, its last value wins.
            Dim f As New DirtyFields(fields)
            Dim doc As New CleanedUpDocument
            doc.DocNumber = f.Text("DocNumber")
            doc.DocDate = f.DateOf("DocumentDate")
            ' GetValueOrDefault turns a missing or unparsable RecordDate into Date.MinValue,
            ' because RecordDateTime cannot hold Nothing.
            doc.RecordDateTime = f.DateOf("RecordDate").GetValueOrDefault()
            doc.Notes = f.Text("Notes")
            ' CInt rounds the Decimal from Number to even, so "12.5" becomes 12; text that is no
            ' number gives 0, and a value beyond the Integer range throws.
            doc.UserID = CInt(f.Number("UserID"))
            doc.ReturnDate = f.DateOf("ReturnDate")
            doc.ReturnTo = f.Text("ReturnTo")
            doc.ReturnAdd1 = f.Text("ReturnAdd1")
            doc.ReturnAdd2 = f.Text("ReturnAdd2")
            doc.ReturnCity = f.Text("ReturnCity")
            doc.ReturnState = f.Text("ReturnState")
            Return doc
        End Function
    End Class

End Namespace
