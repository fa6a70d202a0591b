Imports ConversionStorage.DataAccess
Imports ConversionStorage.Domain

''' <summary>
''' The library's lookups by code give back the stored row as its domain object.
''' </summary>
Public Class LookupByCodeTests

    ''' <summary>
    ''' Each test instance gets its own empty database.
    ''' </summary>
    Private ReadOnly _db As String = NewDatabase()

    <Fact>
    Public Sub DocumentIsFoundByItsNumber()
        Dim provider As New DocumentProvider(_db)
        ' The document number contains a single quote, so storing it and looking it up by code
        ' must both carry the quote through intact.
        provider.StoreDocument(New Document With {.DocNum = "O'12", .DeptID = 4, .RecDateTime = #3/4/2020 9:30:00 AM#, .Pages = 3,
            .DateCreated = #3/4/2020#, .DateModified = #3/5/2020#, .Paid = 12.5D, .ReturnCity = "Helena", .Exempt = True})
        Dim found As Document = provider.GetDocumentByCode("O'12")
        Assert.Equal("O'12", found.DocNum)
        Assert.Equal(4, found.DeptID)
        Assert.Equal(#3/4/2020 9:30:00 AM#, found.RecDateTime)
        ' DocDate was never set, so it comes back as Nothing rather than a default date.
        Assert.Null(found.DocDate)
        Assert.Equal(12.5D, found.Paid.Value)
        Assert.Equal("Helena", found.ReturnCity)
        Assert.True(found.Exempt)
        Assert.True(found.Id > 0)
        ' An unknown number gives Nothing, not an empty Document.
        Assert.Null(provider.GetDocumentByCode("none"))
    End Sub

    <Fact>
    Public Sub InstrumentIsFoundByItsCode()
        Dim provider As New InstrumentProvider(_db)
        provider.StoreInstrument(New Instrument With {.Name = "WARRANTY DEED", .Code = "WD", .BookTypeID = 2})
        Dim found As Instrument = provider.GetInstrumentByCode("WD")
        Assert.Equal("WARRANTY DEED", found.Name)
        Assert.Equal(2, found.BookTypeID)
        Assert.True(found.Id > 0)
        ' A code containing a quote that matches no row also gives Nothing.
        Assert.Null(provider.GetInstrumentByCode("X'Y"))
    End Sub

    <Fact>
    Public Sub ReceiptIsFoundByItsNumber()
        Dim provider As New ReceiptProvider(_db)
        provider.StoreReceipt(New Receipt With {.ReceiptNumber = "CO'000001", .ReceiptDateTime = #5/6/2019#, .CustomerID = 8, .CustomerName = "ACME", .eVendorID = 3})
        Dim found As Receipt = provider.GetReceiptByCode("CO'000001")
        Assert.Equal(8, found.CustomerID)
        Assert.Equal("ACME", found.CustomerName)
        Assert.Equal(#5/6/2019#, found.ReceiptDateTime.Value)
        Assert.Equal(3, found.eVendorID)
        ' ePackageID was never set and reads back as Nothing, while eVendorID keeps its value.
        Assert.Null(found.ePackageID)
    End Sub

End Class
