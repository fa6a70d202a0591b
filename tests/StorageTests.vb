Imports ConversionStorage
Imports ConversionStorage.DataAccess
Imports ConversionStorage.Domain

''' <summary>
''' Each storage job of the library against the stand-in, set up as the program sets it up, with
''' the stored row read back by a command of the test's own.
''' </summary>
Public Class StorageTests

    ''' <summary>
    ''' Connection string for this test's own database.
    ''' </summary>
    Private ReadOnly _db As String

    Public Sub New()
        _db = NewDatabase()
        ' Points DataController at this test's database, so the providers reached through it
        ' (Documents, Instruments, receipt and the rest) write there. The assembly disables
        ' parallel tests, so re-pointing it for each test does not clash. Tests that create
        ' providers directly pass _db themselves.
        DataController.Initialize(_db)
    End Sub

    Private Shared Function NewDocument(ByVal number As String) As Document
        ' Consideration is 0, which StoresADocument expects to read back as NULL.
        Return New Document With {.DocNum = number, .DeptID = 3, .RecDateTime = #3/4/2020 9:30:00 AM#, .Pages = 2,
            .DateCreated = #3/4/2020#, .DateModified = #3/4/2020#, .Consideration = 0D, .Paid = 12.5D, .DocDate = #3/1/2020#}
    End Function

    <Fact>
    Public Sub StoresADocument()
        DataController.Documents.StoreDocument(NewDocument("2020-17"))
        ' Row reads the stored columns by name, ignoring case, and fails the test if the query
        ' returns no row.
        Dim r = Row(_db, "SELECT * FROM Documents WHERE DocNumber = '2020-17'")
        Assert.Equal(3, r("DepartmentID"))
        Assert.Equal(#3/4/2020 9:30:00 AM#, r("RecordDateTime"))
        Assert.Equal(#3/1/2020#, r("DocumentDate"))
        ' A zero consideration is written as NULL while Paid keeps 12.5. A return date that was
        ' never set is also NULL.
        Assert.Equal(DBNull.Value, r("Consideration"))
        Assert.Equal(12.5D, CDec(r("Paid")))
        Assert.Equal(DBNull.Value, r("DateReturned"))
    End Sub

    <Fact>
    Public Sub UpdatesADocument()
        DataController.Documents.StoreDocument(NewDocument("U1"))
        Dim doc = NewDocument("U1")
        ' UpdateDocument targets the row by Id, so the Id is read from the database first. The new
        ' object repeats every other field, with only Pages and the label flag changed.
        doc.Id = CInt(Scalar(_db, "SELECT DocID FROM Documents WHERE DocNumber = 'U1'"))
        doc.Pages = 7
        doc.PrintReturnLabel = True
        DataController.Documents.UpdateDocument(doc)
        Dim r = Row(_db, "SELECT Pages, PrintReturnLabel FROM Documents WHERE DocID = " & doc.Id)
        ' Pages went from 2 to 7, and PrintReturnLabel now reads True.
        Assert.Equal(7, r("Pages"))
        Assert.Equal(True, r("PrintReturnLabel"))
    End Sub

    <Fact>
    Public Sub StoresEventLogs()
        DataController.EventLogProvider.StoreEventLogs(New List(Of EventLog) From {
            New EventLog With {.Title = "Created", .Details = "converted", .ItemType = ItemType.Document, .ItemID = 5, .UserID = 1, .EventDateTime = #1/2/2021#, .WorkStation = "PC1"}})
        Dim r = Row(_db, "SELECT * FROM EventLog")
        ' ItemType.Document is stored as its number, 2.
        Assert.Equal(2, r("ItemType"))
        Assert.Equal("PC1", r("Workstation"))
        Assert.Equal(#1/2/2021#, r("EventDateTime"))
        ' DueDateTime was never set, so it stays NULL.
        Assert.Equal(DBNull.Value, r("DueDateTime"))
    End Sub

    <Fact>
    Public Sub StoresAnInstrument()
        DataController.Instruments.StoreInstrument(New Instrument With {.Name = "DEED", .Code = "D"})
        Dim r = Row(_db, "SELECT * FROM Instruments")
        Assert.Equal("D", r("Code"))
        ' An unset BookTypeID is stored as NULL, and Active comes out True although the object
        ' never set it.
        Assert.Equal(DBNull.Value, r("BookTypeID"))
        Assert.Equal(True, r("Active"))
    End Sub

    <Fact>
    Public Sub StoresADocumentInstrument()
        DataController.DocumentInstruments.StoreDocumentInstrument(New DocumentInstrument With {.DocumentId = 4, .InstrumentId = 9, .Book = "12", .Page = "34"})
        ' The provider writes to the table DocInstruments.
        Dim r = Row(_db, "SELECT * FROM DocInstruments")
        Assert.Equal(9, r("InstrumentID"))
        Assert.Equal("34", r("Page"))
    End Sub

    <Fact>
    Public Sub StoresAReceipt()
        DataController.receipt.StoreReceipt(New Receipt With {.ReceiptNumber = "CO000001", .ReceiptDateTime = #5/6/2019#, .CustomerID = 8, .CustomerName = "ACME"})
        Dim r = Row(_db, "SELECT * FROM Receipts")
        Assert.Equal(8, r("CustomerID"))
        Assert.Equal(#5/6/2019#, r("ReceiptDateTime"))
        ' eVendorID was never set, so it is stored as NULL.
        Assert.Equal(DBNull.Value, r("eVendorID"))
    End Sub

    <Fact>
    Public Sub StoresReceiptItems()
        DataController.receiptitem.StoreReceiptItems(New List(Of ReceiptItem) From {New ReceiptItem With {.ReceiptID = 1, .DocID = 2, .InstrumentID = 3, .ChargeTotal = 17.25D}})
        ' ChargeTotal keeps its two decimal places.
        Assert.Equal(17.25D, CDec(Scalar(_db, "SELECT ChargeTotal FROM ReceiptItems WHERE DocID = 2")))
    End Sub

    <Fact>
    Public Sub StoresTransactions()
        DataController.transaction.StoreTransactions(New List(Of Transaction) From {New Transaction With {.ReceiptID = 1, .DocID = 6, .Amount = -4D, .PaymentType = "Charge", .AccountID = 1}})
        Dim r = Row(_db, "SELECT * FROM Transactions")
        ' The object's DocID lands in the column DocumentID, and the negative Amount is kept as
        ' given.
        Assert.Equal(6, r("DocumentID"))
        Assert.Equal("Charge", r("PaymentType"))
        Assert.Equal(-4D, CDec(r("Amount")))
    End Sub

    <Fact>
    Public Sub StoresLegalsWithZeroCompareAsNull()
        ' LegalCompare 0 and Page 0 are both stored as NULL, while the second legal's -5 and 3 are
        ' kept.
        DataController.legals.StoreLegal(New Legal With {.DocID = 1, .Legal = "NWSE", .LegalCompare = 0, .Page = 0, .AbstractNumber = 0})
        DataController.legals.StoreLegal(New Legal With {.DocID = 2, .Legal = "", .LegalCompare = -5, .Page = 3, .AbstractNumber = 0})
        Dim first = Row(_db, "SELECT * FROM Legals WHERE DocID = 1")
        Assert.Equal("NWSE", first("Legal"))
        Assert.Equal(DBNull.Value, first("LegalCompare"))
        Assert.Equal(DBNull.Value, first("Page"))
        Dim second = Row(_db, "SELECT * FROM Legals WHERE DocID = 2")
        ' LegalCompare reads back as a Long, so the expected value is written -5L for Assert.Equal
        ' to compare matching types.
        Assert.Equal(-5L, second("LegalCompare"))
        Assert.Equal(3, second("Page"))
    End Sub

    <Fact>
    Public Sub StoresParties()
        DataController.Parties.StoreParty(New Party With {.DocumentID = 1, .PartyName = "SMITH JOHN", .PartyType = PartyType.Grantor, .SortOrder = 1})
        ' StoreParty stores one party and StoreParties a list. Both write to the same table,
        ' giving two rows for document 1.
        DataController.Parties.StoreParties(New List(Of Party) From {New Party With {.DocumentID = 1, .PartyName = "DOE JANE", .PartyType = PartyType.Grantee, .SortOrder = 1}})
        ' PartyType.Grantee is stored as 2.
        Assert.Equal("DOE JANE", Scalar(_db, "SELECT PartyName FROM Parties WHERE PartyType = 2"))
        Assert.Equal(2, Scalar(_db, "SELECT COUNT(*) FROM Parties WHERE DocID = 1"))
    End Sub

    <Fact>
    Public Sub StoresPartyAddresses()
        ' Providers from here on are built directly with the connection string rather than reached
        ' through DataController.
        Dim provider As New PartyAddressProvider(_db)
        provider.StorePartyAddress(New PartyAddress With {.PartyID = 4, .Address1 = "1 Main St", .City = "Helena", .State = "MT", .Zip = "59601"})
        Assert.Equal("Helena", Scalar(_db, "SELECT City FROM PartyAddresses WHERE PartyID = 4"))
    End Sub

    <Fact>
    Public Sub StoresPartyLookups()
        Dim provider As New PartyLookupProvider(_db)
        provider.StorePartyLookups(New List(Of PartyLookup) From {New PartyLookup With {.PartyName = "ACME", .Address1 = "", .Address2 = "", .City = "Butte", .State = "MT", .Zip = "", .PartyCode = "C7"}})
        Assert.Equal("ACME", Scalar(_db, "SELECT PartyName FROM PartyLookups WHERE PartyCode = 'C7'"))
    End Sub

    <Fact>
    Public Sub StoresRelatedDocs()
        Dim provider As New RelatedDocProvider(_db)
        provider.StoreRelatedDoc(New RelatedDocument With {.DocID = 2, .RelatedDocNumber = "99", .PartialRelease = True})
        Dim r = Row(_db, "SELECT * FROM RelatedDocs")
        ' RelatedDocID was never set, so it is NULL and only the related document's number is
        ' stored.
        Assert.Equal(DBNull.Value, r("RelatedDocID"))
        Assert.Equal(True, r("PartialRelease"))
    End Sub

    <Fact>
    Public Sub StoresSubdivisionsWithNoCityAsNull()
        Dim provider As New SubdivisionProvider(_db)
        provider.StoreSubdivision(New Subdivision With {.Name = "Hillside", .Code = "HS", .CityID = 0, .JurisdictionID = 4})
        Dim r = Row(_db, "SELECT * FROM Subdivisions")
        Assert.Equal("HS", r("SubCode"))
        ' CityID 0 is stored as NULL, while JurisdictionID 4 is kept.
        Assert.Equal(DBNull.Value, r("CityID"))
        Assert.Equal(4, r("JurisdictionID"))
    End Sub

    <Fact>
    Public Sub StoresUsers()
        Dim provider As New UserProvider(_db)
        provider.StoreUser(New User With {.UserName = "docupro", .Active = True})
        ' The bit column reads back as True.
        Assert.Equal(True, Scalar(_db, "SELECT Active FROM Users WHERE UserName = 'docupro'"))
    End Sub

    <Fact>
    Public Sub StoresCustomers()
        Dim provider As New CustomerProvider(_db)
        provider.StoreCustomer(New Customer With {.CustName = "ACME", .ExternalID = "C7", .Limit = 100D, .CustPrintReturnLabels = True})
        Dim r = Row(_db, "SELECT * FROM Customers")
        Assert.Equal("C7", r("ExternalID"))
        Assert.Equal(100D, CDec(r("Limit")))
        ' CustPrintReturnLabels lands in the column PrintReturnLabels, and Limit keeps 100.
        Assert.Equal(True, r("PrintReturnLabels"))
    End Sub

    <Fact>
    Public Sub StoresCities()
        Dim provider As New CityProvider(_db)
        provider.StoreCities(New List(Of City) From {New City With {.CityName = "Helena"}, New City With {.CityName = "Butte"}})
        ' StoreCities writes each city in the list, giving 2 rows.
        Assert.Equal(2, Scalar(_db, "SELECT COUNT(*) FROM Cities"))
    End Sub

    <Fact>
    Public Sub StoresCollateral()
        Dim provider As New CollateralProvider(_db)
        provider.StoreCollateral(New Collateral With {.DocID = 3, .Yr = 1998, .Make = "FORD", .VIN = "1FA"})
        ' Yr is stored in the bracketed Year column.
        Assert.Equal(1998, Scalar(_db, "SELECT [Year] FROM Collateral WHERE DocID = 3"))
    End Sub

    <Fact>
    Public Sub StoresAssessorNumbers()
        Dim provider As New AssessorNumberProvider(_db)
        provider.StoreAssessorNumbers(New List(Of AssessorNumber) From {New AssessorNumber With {.DocID = 3, .Number = "12-345"}})
        Assert.Equal("12-345", Scalar(_db, "SELECT AssessorNumber FROM AssessorNumbers WHERE DocID = 3"))
    End Sub

    <Fact>
    Public Sub StoresImages()
        DataController.Images.StoreImage(New Image With {.DocID = 3, .RelativePath = "Rec\2020\Jan\05", .FileName = "3-0001.tif", .PageNumber = 1})
        Assert.Equal("3-0001.tif", Scalar(_db, "SELECT FileName FROM Images WHERE DocID = 3"))
    End Sub

    <Fact>
    Public Sub StoresMarriageLicensesPartiesAndParents()
        DataController.MarriageLicense.StoreLicenses(New List(Of MarriageLicense) From {New MarriageLicense With {
            .LicenseNumber = "ML1", .ApplicationDate = #2/3/2010#, .IssuedByTitle = "", .IssuedByCounty = "Lewis", .CeremonyType = "Civil", .HowRelated = "",
            .CeremonyCounty = "Lewis", .MarriageLocation = "", .CeremonyCity = "Helena", .RecordedByTitle = "", .ResidenceStreet = "", .ResidenceCity = "",
            .ResidenceState = 26, .ResidenceZip = ""}})
        ' The license ID is not taken from the store call, so it is read with IDENT_CURRENT, the
        ' last identity value made for MarriageLicenses. That value is this license's because the
        ' database belongs to this test alone and tests run one at a time.
        Dim licenseID As Integer = CInt(Scalar(_db, "SELECT IDENT_CURRENT('MarriageLicenses')"))
        Assert.Equal("ML1", Scalar(_db, "SELECT LicenseNumber FROM MarriageLicenses WHERE LicenseID = " & licenseID))

        DataController.MarriageParty.StoreMarriageParties(New List(Of MarriageParty) From {New MarriageParty With {
            .LicenseID = licenseID, .Type = 2, .FirstName = "Ann", .MiddleName = "", .LastName = "Lee", .MaidenName = "", .SSN = "", .Street = "", .City = "",
            .Zip = "", .BirthPlace = "", .CourtType = "", .PreviousMarriageLocation = "", .ProofDescription = "", .BirthName = "", .ResidenceCounty = "Lewis",
            .AltFirstName = "", .AltMiddleName = "", .AltLastName = "", .FelonyLocation = "", .HasFelonyConviction = True, .MarriageCount = 2}})
        ' The party row is found by the license ID it was stored under, and MarriageCount and the
        ' felony flag read back as set.
        Dim r = Row(_db, "SELECT * FROM MarriageParties WHERE LicenseID = " & licenseID)
        Assert.Equal(2, r("MarriageCount"))
        Assert.Equal(True, r("HasFelonyConviction"))

        Dim parents As New MarriagePartyParentProvider(_db)
        ' The parent is linked to the party by the MarriagePartyID the database assigned it, read
        ' from the row above.
        parents.StoreMarriagePartyParents(New List(Of MarriagePartyParent) From {New MarriagePartyParent With {.PartyID = CInt(r("MarriagePartyID")), .FirstName = "Bob", .Type = 1}})
        Assert.Equal("Bob", Scalar(_db, "SELECT FirstName FROM MarriagePartyParents WHERE PartyID = " & CInt(r("MarriagePartyID"))))
    End Sub

End Class
