' Stores marriage-license records in the MarriageLicenses table, with one Insert call per license,
' in the order the caller enumerates them. StoreLicenses pairs a fixed 23-column INSERT with the
' list from parameters. That list copies each license field under a named placeholder and replaces
' missing dates with SqlDateTime.Null. Keys such as DocID, ReceiptID and RecordedDocID are taken
' from the license as given, and the rows they refer to are not checked or created here.
Imports System.Data
Imports System.Collections.Generic
Imports ConversionStorage.Domain

Namespace DataAccess

    Public Class MarriageLicenseProvider

        Inherits AMarriageLicenseProvider

        Public Sub New(ByVal connectionString As String)
            MyBase.New(connectionString)
        End Sub

        ''' <summary>
        ''' Each license is inserted on its own, and an empty sequence inserts nothing. The column
        ''' list and the VALUES list are paired by position, so they must stay in the same order
        ''' whenever a column is added or removed.
        ''' </summary>
        Public Overrides Sub StoreLicenses(ByVal marriagelicenses As System.Collections.Generic.IEnumerable(Of Domain.MarriageLicense))
            For Each marriagelicense As MarriageLicense In marriagelicenses
            Insert(Of Integer)("INSERT INTO MarriageLicenses (LicenseNumber, ApplicationDate, MarriageDate, IssuedBy, IssuedByTitle, IssuedByCounty, IssueDate, CeremonyCounty, MarriageLocation, " & _
                   "CeremonyCity, RecordedDate, RecordedByTitle, ResidenceStreet, ResidenceCity, ResidenceState, ResidenceZip, PrintStats, DocID, ReceiptID, CeremonyType, AreApplicantsRelated, HowRelated, RecordedDocID" & _
                   ") VALUES (@LicenseNumber, @ApplicationDate, @MarriageDate, @IssuedBy, @IssuedByTitle, @IssuedByCounty, @IssueDate, @CeremonyCounty, @MarriageLocation, @CeremonyCity, @RecordedDate, @RecordedByTitle, @ResidenceStreet, @ResidenceCity, @ResidenceState, @ResidenceZip, @PrintStats, @DocID, @ReceiptID, @CeremonyType, @AreApplicantsRelated, @HowRelated, @RecordedDocID)", parameters(marriagelicense))
            Next
        End Sub

        ''' <summary>
        ''' Builds the named parameters for one license. Every placeholder used by the INSERT in
        ''' StoreLicenses needs a matching entry here, while the order of the entries plays no part
        ''' in the SQL text.
        ''' </summary>
        Private Function parameters(ByVal marriagelicense As MarriageLicense) As System.Collections.Generic.List(Of IDbDataParameter)
            Dim pars As New List(Of IDbDataParameter)
            pars.Add(New Parameter("@LicenseID", marriagelicense.ID))
            pars.Add(New Parameter("@LicenseNumber", marriagelicense.LicenseNumber))
            pars.Add(New Parameter("@ApplicationDate", marriagelicense.ApplicationDate))
            ' A MarriageDate with no value is sent as SqlDateTime.Null so the column receives
            ' NULL, and a set date is passed through. IIf evaluates both branches and returns an
            ' Object, unlike the If operator used for the other dates.
            pars.Add(New Parameter("@MarriageDate", IIf(marriagelicense.MarriageDate.HasValue, marriagelicense.MarriageDate, System.Data.SqlTypes.SqlDateTime.Null)))
            pars.Add(New Parameter("@IssuedBy", marriagelicense.IssuedBy))
            pars.Add(New Parameter("@IssuedByTitle", marriagelicense.IssuedByTitle))
            pars.Add(New Parameter("@IssuedByCounty", marriagelicense.IssuedByCounty))
            pars.Add(New Parameter("@PrintStats", marriagelicense.PrintStats))
            pars.Add(New Parameter("@DocID", marriagelicense.DocID))
            pars.Add(New Parameter("@ReceiptID", marriagelicense.ReceiptID))
            pars.Add(New Parameter("@CeremonyType", marriagelicense.CeremonyType))
            pars.Add(New Parameter("@AreApplicantsRelated", marriagelicense.AreApplicantsRelated))
            pars.Add(New Parameter("@HowRelated", marriagelicense.HowRelated))
            pars.Add(New Parameter("@RecordedDocID", marriagelicense.RecordedDocID))
            ' Follows the same rule as MarriageDate: an IssueDate of Nothing becomes
            ' SqlDateTime.Null and a set date goes through unchanged. RecordedDate below is
            ' handled the same way.
            pars.Add(New Parameter("@IssueDate", If(marriagelicense.IssueDate.HasValue, marriagelicense.IssueDate, System.Data.SqlTypes.SqlDateTime.Null)))
            pars.Add(New Parameter("@CeremonyCounty", marriagelicense.CeremonyCounty))
            pars.Add(New Parameter("@MarriageLocation", marriagelicense.MarriageLocation))
            pars.Add(New Parameter("@CeremonyCity", marriagelicense.CeremonyCity))
            pars.Add(New Parameter("@RecordedDate", If(marriagelicense.RecordedDate.HasValue, marriagelicense.RecordedDate, System.Data.SqlTypes.SqlDateTime.Null)))
            pars.Add(New Parameter("@RecordedByTitle", marriagelicense.RecordedByTitle))
            pars.Add(New Parameter("@ResidenceStreet", marriagelicense.ResidenceStreet))
            pars.Add(New Parameter("@ResidenceCity", marriagelicense.ResidenceCity))
            pars.Add(New Parameter("@ResidenceState", marriagelicense.ResidenceState))
            pars.Add(New Parameter("@ResidenceZip", marriagelicense.ResidenceZip))
            
            Return pars
        End Function

    End Class

End Namespace
