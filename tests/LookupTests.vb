Imports PelneVan

''' <summary>
''' The program's destination lookups (modConversion) against the stand-in, through an open
''' connection as the conversion routines pass it.
''' </summary>
Public Class LookupTests
    Implements IDisposable

    Private ReadOnly _db As String
    ''' <summary>
    ''' One connection is opened in the constructor and closed in Dispose, and is handed to the
    ''' lookups already open, as the conversion routines pass it.
    ''' </summary>
    Private ReadOnly _con As SqlConnection

    Public Sub New()
        _db = NewDatabase()
        _con = New SqlConnection(_db)
        _con.Open()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _con.Close()
    End Sub

    ''' <summary>
    ''' Runs a statement on the shared open connection, unlike Scalar, which opens a connection of
    ''' its own.
    ''' </summary>
    Private Sub Exec(ByVal sql As String)
        Using cmd As New SqlCommand(sql, _con)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    <Fact>
    Public Sub DocumentsAreFoundByNumberAndWithinTheirDepartment()
        Exec("INSERT INTO Documents (DocNumber, DepartmentID, RecordDateTime, Pages, CustomerID) VALUES ('123', 1, '2020-01-05 10:00:00', 1, 0)")
        ' Both rows use number 123, in departments 1 and 2, and get DocIDs 1 and 2.
        Exec("INSERT INTO Documents (DocNumber, DepartmentID, RecordDateTime, Pages, CustomerID) VALUES ('123', 2, '2021-02-06 00:00:00', 1, 0)")
        ' With no department, the first match, DocID 1, is returned. Department 2 gives DocID 2,
        ' while department 3 or an unknown number gives 0.
        Assert.Equal(1, modConversion.GetDocID(_con, "123"))
        Assert.Equal(2, modConversion.GetDocID(_con, "123", 2))
        Assert.Equal(0, modConversion.GetDocID(_con, "123", 3))
        Assert.Equal(0, modConversion.GetDocID(_con, "124"))
        ' An empty or blank number gives 0, even with a department that has documents.
        Assert.Equal(0, modConversion.GetDocID(_con, ""))
        Assert.Equal(0, modConversion.GetDocID(_con, " ", 1))
        ' GetRecordDate returns RecordDateTime for the given DocID, including the time of day.
        Assert.Equal(#1/5/2020 10:00:00 AM#, modConversion.GetRecordDate(_con, 1))
    End Sub

    <Fact>
    Public Sub NamedRowsAreFoundByTheirTextAndBlankGivesZero()
        Exec("INSERT INTO Departments (DisplayName) VALUES ('Recorder')")
        Exec("INSERT INTO Instruments (Name, Code) VALUES ('DEATH', 'DC')")
        Exec("INSERT INTO Users (UserName) VALUES ('docupro')")
        Exec("INSERT INTO Subdivisions (SubdivisionName, SubCode) VALUES ('Hillside', 'HS')")
        Exec("INSERT INTO Cities (CityName, CityCode) VALUES ('Helena', 'HEL')")
        Exec("INSERT INTO States (Abbreviation, StateName) VALUES ('MT', 'Montana')")
        Exec("INSERT INTO Customers ([Name], ExternalID) VALUES ('ACME', 'C7')")
        ' "recorder" finds "Recorder", so this lookup matches regardless of case.
        Assert.Equal(1, modConversion.GetDepartmentID(_con, "recorder"))
        Assert.Equal(1, GetInstID(_con, "DEATH"))
        Assert.Equal(1, GetInstIDByCode(_con, "DC"))
        ' A blank code gives 0 instead of matching a row.
        Assert.Equal(0, GetInstIDByCode(_con, ""))
        Assert.Equal(1, GetUserID(_con, "docupro"))
        Assert.Equal(1, GetSubID(_con, "Hillside"))
        Assert.Equal(1, GetSubIDByCode(_con, "HS"))
        Assert.Equal(0, GetSubIDByCode(_con, ""))
        Assert.Equal(1, GetCityID(_con, "Helena"))
        Assert.Equal(1, GetCityIDByCode(_con, "HEL"))
        ' GetStateID matches either the abbreviation or the full name. A name with no row gives 0.
        Assert.Equal(1, GetStateID(_con, "MT"))
        Assert.Equal(1, GetStateID(_con, "Montana"))
        Assert.Equal(0, GetStateID(_con, "Idaho"))
        Assert.Equal(1, GetCustomerIDByCode(_con, "C7"))
    End Sub

    <Fact>
    Public Sub PartiesAreFoundAsTheGranteeOfThatSortOrder()
        ' Both parties belong to document 5 with sort order 2, one of type 1 and one of type 2,
        ' and they get PartyIDs 1 and 2.
        Exec("INSERT INTO Parties (DocID, PartyName, PartyType, SortOrder) VALUES (5, 'GRANTOR ONE', 1, 2)")
        Exec("INSERT INTO Parties (DocID, PartyName, PartyType, SortOrder) VALUES (5, 'GRANTEE TWO', 2, 2)")
        ' Only the type-2 party is found: sort order 2 gives PartyID 2, and sort order 1 has no
        ' such party, so it gives 0.
        Assert.Equal(2, GetPartyID(_con, 5, 2))
        Assert.Equal(0, GetPartyID(_con, 5, 1))
    End Sub

    <Fact>
    Public Sub RacesAndEndReasonsAreFoundOrInsertedOnce()
        ' As ConvertMarriageLicenses does it: look up, insert on a miss, look up again.
        For Each reason As String In {"O'Brien divorce", "O'Brien divorce"}
            ' SqlSafe is what allows the apostrophe in the reason to sit inside the quoted
            ' literal.
            If GetEndReasonID(_con, reason) = 0 Then Exec("INSERT INTO MarriageEndReasons ([Reason], [Active]) VALUES ('" & SqlSafe(reason) & "', 1)")
        Next
        Assert.Equal(1, GetEndReasonID(_con, "O'Brien divorce"))
        Assert.Equal(1, CInt(Scalar(_db, "SELECT COUNT(*) FROM MarriageEndReasons")))

        If GetRaceID(_con, "White") = 0 Then Exec("INSERT INTO MarriageRaces ([Race], [Active]) VALUES ('" & SqlSafe("White") & "', 1)")
        ' The row inserted as "White" is found when asked for "white".
        Assert.Equal(1, GetRaceID(_con, "white"))
        ' SqlSafe turns Nothing into an empty string.
        Assert.Equal("", SqlSafe(Nothing))
    End Sub

End Class
