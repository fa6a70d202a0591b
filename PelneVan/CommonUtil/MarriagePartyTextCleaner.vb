Namespace CommonUtil

    ''' <summary>
    ''' Filled by MarriagePartyTextCleaner.Clean. DateEnded is its only date and stays Nothing when
    ''' the text is empty or no date; the string members are never Nothing.
    ''' </summary>
    Public Class CleanedUpMarriageParty
        Public Property County As String
        Public Property BirthPlace As String
        Public Property Race As String
        Public Property MarriageCount As Integer
        Public Property DateEnded As Date?
        Public Property PreviousEndReason As String
        Public Property PreviousMarriageLocation As String
        Public Property PrevLastName As String
        Public Property PrevFirstName As String
        Public Property PrevMiddleName As String
        Public Property AltLastName As String
        Public Property AltFirstName As String
        Public Property AltMiddleName As String
        Public Property HasFelonyConviction As Boolean
        Public Property FelonyLocation As String
        Public Property PartyType As Integer
    End Class

    ''' <summary>
    ''' Cleans one bride or groom: ResidenceCounty becomes County, EndReason PreviousEndReason,
    ''' the Previous names Prev names and Type PartyType. A felon indicator of "Y" means a felony
    ''' conviction.
    ''' </summary>
    Public Class MarriagePartyTextCleaner
        Public Shared Function Clean(ByVal fields As List(Of DirtyFieldData)) As CleanedUpMarriageParty
            ' Field names match ignoring case, and a name given twice in the list keeps its last
            ' value.
            Dim f As New DirtyFields(fields)
            Dim party As New CleanedUpMarriageParty
            party.County = f.Text("ResidenceCounty")
            party.BirthPlace = f.Text("BirthPlace")
            party.Race = f.Text("Race")
            ' Number gives 0 for text that is no number, and CInt then rounds to even: "2.5" gives
            ' 2 and "3.5" gives 4; a value beyond the Integer range throws.
            party.MarriageCount = CInt(f.Number("MarriageCount"))
            party.DateEnded = f.DateOf("DateEnded")
            party.PreviousEndReason = f.Text("EndReason")
            party.PreviousMarriageLocation = f.Text("PreviousMarriageLocation")
            party.PrevLastName = f.Text("PreviousLastName")
            party.PrevFirstName = f.Text("PreviousFirstName")
            party.PrevMiddleName = f.Text("PreviousMiddleName")
            party.AltLastName = f.Text("AltLastName")
            party.AltFirstName = f.Text("AltFirstName")
            party.AltMiddleName = f.Text("AltMiddleName")
            ' UCase makes the test ignore case and Text has already trimmed, so " y " counts as Y;
            ' "Yes", "1" or a missing field give False.
            party.HasFelonyConviction = UCase(f.Text("HasFelonyConviction")) = "Y"
            party.FelonyLocation = f.Text("FelonyLocation")
            ' A missing or non-numeric Type gives 0; CInt rounds as it does for MarriageCount.
            party.PartyType = CInt(f.Number("Type"))
            Return party
        End Function
    End Class

End Namespace
