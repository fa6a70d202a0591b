Imports System.Data.SqlClient

''' <summary>
''' Destination lookups shared by the conversion routines. Each reads through the open connection
''' it is given, with parameters, and gives 0 when nothing matches, blank text included.
''' </summary>
Public Module modConversion

    ''' <summary>
    ''' The first column of the first row, with the values as @p0, @p1, ...; Nothing when there is
    ''' no row or it is NULL.
    ''' </summary>
    Private Function LookupValue(ByVal con As SqlConnection, ByVal sql As String, ByVal values() As Object) As Object
        Using cmd As New SqlCommand(sql, con)
            For i As Integer = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, values(i))
            Next
            Dim value As Object = cmd.ExecuteScalar()
            If IsDBNull(value) Then Return Nothing
            Return value
        End Using
    End Function

    ''' <summary>
    ''' The first column of the first row as an Integer, or 0 when there is no row or it is NULL.
    ''' </summary>
    Private Function LookupID(ByVal con As SqlConnection, ByVal sql As String, ByVal ParamArray values() As Object) As Integer
        Dim value As Object = LookupValue(con, sql, values)
        If value Is Nothing Then Return 0
        Return CInt(value)
    End Function

    ''' <summary>
    ''' Looks a text up in one column of a table and gives the row's ID; blank text gives 0.
    ''' </summary>
    Private Function LookupByText(ByVal con As SqlConnection, ByVal sql As String, ByVal text As String) As Integer
        If Trim(text) = "" Then Return 0
        Return LookupID(con, sql, Trim(text))
    End Function

    Public Function GetDocID(ByVal con As SqlConnection, ByVal docNumber As String) As Integer
        Return LookupByText(con, "SELECT DocID FROM Documents WHERE DocNumber = @p0", docNumber)
    End Function

    Public Function GetDocID(ByVal con As SqlConnection, ByVal docNumber As String, ByVal deptID As Integer) As Integer
        If Trim(docNumber) = "" Then Return 0
        Return LookupID(con, "SELECT DocID FROM Documents WHERE DocNumber = @p0 AND DepartmentID = @p1", Trim(docNumber), deptID)
    End Function

    Public Function GetDepartmentID(ByVal con As SqlConnection, ByVal displayName As String) As Integer
        Return LookupByText(con, "SELECT DepartmentID FROM Departments WHERE DisplayName = @p0", displayName)
    End Function

    Public Function GetInstID(ByVal con As SqlConnection, ByVal name As String) As Integer
        Return LookupByText(con, "SELECT InstrumentID FROM Instruments WHERE Name = @p0", name)
    End Function

    Public Function GetInstIDByCode(ByVal con As SqlConnection, ByVal code As String) As Integer
        Return LookupByText(con, "SELECT InstrumentID FROM Instruments WHERE Code = @p0", code)
    End Function

    Public Function GetUserID(ByVal con As SqlConnection, ByVal userName As String) As Integer
        Return LookupByText(con, "SELECT UserID FROM Users WHERE UserName = @p0", userName)
    End Function

    Public Function GetSubID(ByVal con As SqlConnection, ByVal name As String) As Integer
        Return LookupByText(con, "SELECT SubdivisionID FROM Subdivisions WHERE SubdivisionName = @p0", name)
    End Function

    Public Function GetSubIDByCode(ByVal con As SqlConnection, ByVal code As String) As Integer
        Return LookupByText(con, "SELECT SubdivisionID FROM Subdivisions WHERE SubCode = @p0", code)
    End Function

    Public Function GetCityID(ByVal con As SqlConnection, ByVal name As String) As Integer
        Return LookupByText(con, "SELECT CityID FROM Cities WHERE CityName = @p0", name)
    End Function

    Public Function GetCityIDByCode(ByVal con As SqlConnection, ByVal code As String) As Integer
        Return LookupByText(con, "SELECT CityID FROM Cities WHERE CityCode = @p0", code)
    End Function

    ''' <summary>
    ''' A state is found by its abbreviation or by its name.
    ''' </summary>
    Public Function GetStateID(ByVal con As SqlConnection, ByVal state As String) As Integer
        Return LookupByText(con, "SELECT StateID FROM States WHERE Abbreviation = @p0 OR StateName = @p0", state)
    End Function

    Public Function GetRaceID(ByVal con As SqlConnection, ByVal race As String) As Integer
        Return LookupByText(con, "SELECT RaceID FROM MarriageRaces WHERE Race = @p0", race)
    End Function

    Public Function GetEndReasonID(ByVal con As SqlConnection, ByVal reason As String) As Integer
        Return LookupByText(con, "SELECT EndReasonID FROM MarriageEndReasons WHERE Reason = @p0", reason)
    End Function

    ''' <summary>
    ''' ConvertCustomers keeps the source customer number in Customers.ExternalID.
    ''' </summary>
    Public Function GetCustomerIDByCode(ByVal con As SqlConnection, ByVal code As String) As Integer
        Return LookupByText(con, "SELECT CustomerID FROM Customers WHERE ExternalID = @p0", code)
    End Function

    ''' <summary>
    ''' The grantee with that sort order on the document.
    ''' </summary>
    Public Function GetPartyID(ByVal con As SqlConnection, ByVal docID As Integer, ByVal granteeNumber As Integer) As Integer
        Return LookupID(con, "SELECT PartyID FROM Parties WHERE DocID = @p0 AND PartyType = @p1 AND SortOrder = @p2", docID, CInt(ConversionStorage.Domain.PartyType.Grantee), granteeNumber)
    End Function

    ''' <summary>
    ''' The document's record date, or Date.MinValue when there is no such document.
    ''' </summary>
    Public Function GetRecordDate(ByVal con As SqlConnection, ByVal docID As Integer) As Date
        Dim value As Object = LookupValue(con, "SELECT RecordDateTime FROM Documents WHERE DocID = @p0", {docID})
        If value Is Nothing Then Return Date.MinValue
        Return CDate(value)
    End Function

    Public Function GetReceiptCount(ByVal con As SqlConnection) As Integer
        Return LookupID(con, "SELECT COUNT(*) FROM Receipts")
    End Function

    Public Function GetMachineName() As String
        Return Environment.MachineName
    End Function

    ''' <summary>
    ''' Doubles single quotes so the text can stand inside a quoted SQL literal; Nothing gives "".
    ''' </summary>
    Public Function SqlSafe(ByVal text As String) As String
        Return If(text, "").Replace("'", "''")
    End Function

End Module
