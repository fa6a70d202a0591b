Imports PelneVan.CommonUtil
Imports DocuPro.LegalUtil

''' <summary>
''' The cleaners' rules and the LegalCompare pattern, as the conversion routines call them.
''' </summary>
Public Class CleanerTests

    ''' <summary>
    ''' Builds cleaner input from a flat argument list read three at a time as field name, data type
    ''' and raw text, so each test writes one field per line. The argument count must be a multiple
    ''' of three.
    ''' </summary>
    Private Shared Function Fields(ByVal ParamArray items() As Object) As List(Of DirtyFieldData)
        Dim list As New List(Of DirtyFieldData)
        For i As Integer = 0 To items.Length - 1 Step 3
            ' CStr and CType convert each item as given, so the second item of each triple must be
            ' a ConvertedDataType value and the third the raw text.
            list.Add(New DirtyFieldData With {.FieldName = CStr(items(i)), .DataType = CType(items(i + 1), ConvertedDataType), .SingleValue = CStr(items(i + 2))})
        Next
        Return list
    End Function

    <Fact>
    Public Sub DocumentCleanerReadsDatesTimesNumbersAndTrimsText()
        ' Raw strings go in as a source would give them. The asserts show that an impossible date
        ' and an empty date both come out as Nothing, and that a Numeric field holding letters
        ' does not stop the other fields from being read.
        Dim doc = DocumentTextCleaner.Clean(Fields(
            "DocNumber", ConvertedDataType.String, "  2020-17 ",
            "DocumentDate", ConvertedDataType.Date, "02/30/2020",
            "RecordDate", ConvertedDataType.Date, "03/04/2020 14:15:00",
            "UserID", ConvertedDataType.Numeric, "1",
            "InstrumentCode", ConvertedDataType.Numeric, "WD",
            "ReturnDate", ConvertedDataType.Date, ""))
        Assert.Equal("2020-17", doc.DocNumber)
        ' The day in the raw text is out of range for its month, so DocDate is expected to stay
        ' Nothing rather than the call throwing.
        Assert.Null(doc.DocDate)
        ' The time part of the raw text is kept, so the record date carries its time of day.
        Assert.Equal(#3/4/2020 2:15:00 PM#, doc.RecordDateTime)
        Assert.Equal(1, doc.UserID)
        Assert.Null(doc.ReturnDate)
        ' No input field sets ReturnState, yet it is expected as an empty string rather than
        ' Nothing.
        Assert.Equal("", doc.ReturnState)
    End Sub

    <Fact>
    Public Sub LegalCleanerRenamesFieldsAndFoldsQuartersSmallestFirst()
        ' The cleaner maps the source names City and Subdivision onto CityName and SubdivisionName
        ' and trims the trailing space.
        Dim legal = LegalTextCleaner.Clean(Fields(
            "City", ConvertedDataType.String, "Helena ",
            "Subdivision", ConvertedDataType.String, "Hillside",
            "QtrQtrQtr", ConvertedDataType.String, "NE",
            "QtrQtr", ConvertedDataType.String, "NW",
            "Qtr", ConvertedDataType.String, "SE"))
        Assert.Equal("Helena", legal.CityName)
        Assert.Equal("Hillside", legal.SubdivisionName)
        ' With no Legal field, the quarter fields are joined smallest first: QtrQtrQtr, then
        ' QtrQtr, then Qtr, so NE + NW + SE gives "NENWSE".
        Assert.Equal("NENWSE", legal.Legal)

        ' When a Legal field is present, its text is kept as the legal and the Qtr field is not
        ' added to it.
        Dim given = LegalTextCleaner.Clean(Fields("Legal", ConvertedDataType.String, "SWNE", "Qtr", ConvertedDataType.String, "SE"))
        Assert.Equal("SWNE", given.Legal)
    End Sub

    <Fact>
    Public Sub PartyCleanerGivesZeroForTextThatIsNoNumber()
        ' The name is trimmed at both ends. A Numeric field whose text is not a number ("first")
        ' becomes 0 instead of raising.
        Dim party = PartyTextCleaner.Clean(Fields(
            "PartyName", ConvertedDataType.String, " SMITH JOHN ",
            "SortOrder", ConvertedDataType.Numeric, "first",
            "PartyType", ConvertedDataType.Numeric, "2"))
        Assert.Equal("SMITH JOHN", party.PartyName)
        Assert.Equal(0, party.SortOrder)
        Assert.Equal(2, party.PartyType)
    End Sub

    <Fact>
    Public Sub MarriageLicenseCleanerMapsRenamedFields()
        ' DocNumber fills LicenseNumber and CeremonyCounty fills IssuedByCounty. The dash form of
        ' a date is read as well as the slash form.
        Dim license = MarriageLicenseTextCleaner.Clean(Fields(
            "DocNumber", ConvertedDataType.String, "ML-7",
            "ApplicationDate", ConvertedDataType.Date, "2010-02-03",
            "MarriageDate", ConvertedDataType.Date, "",
            "CeremonyCounty", ConvertedDataType.String, "Lewis and Clark",
            "HowRelated", ConvertedDataType.String, "COUSIN"))
        Assert.Equal("ML-7", license.LicenseNumber)
        Assert.Equal(#2/3/2010#, license.ApplicationDate)
        Assert.Null(license.MarriageDate)
        Assert.Equal("Lewis and Clark", license.IssuedByCounty)
        ' AreApplicantsRelated follows HowRelated: text there gives True, and the empty value on
        ' the next line gives False.
        Assert.True(license.AreApplicantsRelated)
        Assert.False(MarriageLicenseTextCleaner.Clean(Fields("HowRelated", ConvertedDataType.String, "")).AreApplicantsRelated)
    End Sub

    <Fact>
    Public Sub MarriagePartyCleanerMapsRenamedFieldsAndFelonFlag()
        ' Source names are renamed: ResidenceCounty to County, EndReason to PreviousEndReason,
        ' PreviousLastName to PrevLastName, and Type to PartyType.
        Dim party = MarriagePartyTextCleaner.Clean(Fields(
            "ResidenceCounty", ConvertedDataType.String, "Cascade",
            "EndReason", ConvertedDataType.String, "Divorce",
            "PreviousLastName", ConvertedDataType.String, "Lee",
            "HasFelonyConviction", ConvertedDataType.String, "Y",
            "FelonyLocation", ConvertedDataType.String, "Idaho",
            "MarriageCount", ConvertedDataType.Numeric, "3",
            "DateEnded", ConvertedDataType.Date, "05/06/2001",
            "Type", ConvertedDataType.Numeric, "2"))
        Assert.Equal("Cascade", party.County)
        Assert.Equal("Divorce", party.PreviousEndReason)
        Assert.Equal("Lee", party.PrevLastName)
        Assert.True(party.HasFelonyConviction)
        Assert.Equal("Idaho", party.FelonyLocation)
        Assert.Equal(3, party.MarriageCount)
        Assert.Equal(#5/6/2001#, party.DateEnded.Value)
        Assert.Equal(2, party.PartyType)
        Assert.False(MarriagePartyTextCleaner.Clean(Fields("HasFelonyConviction", ConvertedDataType.String, "N")).HasFelonyConviction)
    End Sub

    ''' <summary>
    ''' Each legal text goes through PatternProvider in Pattern1 mode, and its pattern is compared
    ''' with the expected 64-bit value.
    ''' </summary>
    <Theory>
    <InlineData("NE", &HF0F0F0F0L)>
    <InlineData("N2", &HFFFFFFFFL)>
    <InlineData("S2", -4294967296L)>
    <InlineData("NWSE", &H303000000000L)>
    <InlineData("nw se", &H303000000000L)>
    <InlineData("E2NWSW", &H20200000000L)>
    <InlineData("", 0L)>
    <InlineData("LOT 4", 0L)>
    <InlineData("NENENENE", 0L)>
    Public Sub PatternMarksThePartsTheLegalCovers(ByVal legal As String, ByVal expected As Long)
        Dim util As New Util()
        Dim p = New PatternProvider(ResolutionModes.Pattern1)
        ' ToInt64 turns the pattern into a Long so it matches the type of the InlineData values.
        Assert.Equal(expected, p.GetPattern(legal).ToInt64())
    End Sub

End Class
