Namespace CommonUtil

    ''' <summary>
    ''' Filled by MarriageLicenseTextCleaner.Clean. ApplicationDate is a plain Date while the other
    ''' two dates are nullable, and CeremonyState is an Integer, unlike the text ResidenceState.
    ''' </summary>
    Public Class CleanedUpMarriageLicense
        Public Property LicenseNumber As String
        Public Property ApplicationDate As Date
        Public Property MarriageDate As Date?
        Public Property RecordedDate As Date?
        Public Property CeremonyType As String
        Public Property HowRelated As String
        Public Property AreApplicantsRelated As Boolean
        Public Property IssuedByCounty As String
        Public Property CeremonyCity As String
        Public Property CeremonyState As Integer
        Public Property ResidenceStreet As String
        Public Property ResidenceCity As String
        Public Property ResidenceState As String
        Public Property ResidenceZip As String
    End Class

    ''' <summary>
    ''' Cleans one marriage license: DocNumber becomes LicenseNumber, the ceremony county is the
    ''' county that issued the license, and the applicants are related when HowRelated is given.
    ''' No source field gives the ceremony state, so it stays 0.
    ''' </summary>
    Public Class MarriageLicenseTextCleaner
        Public Shared Function Clean(ByVal fields As List(Of DirtyFieldData)) As CleanedUpMarriageLicense
            ' Each field is looked up by name, so the order of the list does not matter, and names
            ' match ignoring case.
            Dim f As New DirtyFields(fields)
            Dim license As New CleanedUpMarriageLicense
            license.LicenseNumber = f.Text("DocNumber")
            ' A missing or unparsable ApplicationDate becomes Date.MinValue through
            ' GetValueOrDefault, while MarriageDate and RecordedDate below stay Nothing.
            license.ApplicationDate = f.DateOf("ApplicationDate").GetValueOrDefault()
            license.MarriageDate = f.DateOf("MarriageDate")
            license.RecordedDate = f.DateOf("RecordedDate")
            license.CeremonyType = f.Text("CeremonyType")
            license.HowRelated = f.Text("HowRelated")
            ' Text has already trimmed the value, so a HowRelated of only spaces counts as not
            ' related, while any other text, even "No", sets the flag True.
            license.AreApplicantsRelated = license.HowRelated <> String.Empty
            license.IssuedByCounty = f.Text("CeremonyCounty")
            license.CeremonyCity = f.Text("CeremonyCity")
            license.ResidenceStreet = f.Text("ResidenceStreet")
            license.ResidenceCity = f.Text("ResidenceCity")
            license.ResidenceState = f.Text("ResidenceState")
            license.ResidenceZip = f.Text("ResidenceZip")
            Return license
        End Function
    End Class

End Namespace
