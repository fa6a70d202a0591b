' Inserts marriage-party records into MarriageParties, with one Insert call per party.
' StoreMarriageParties pairs a 30-column INSERT with the list built by parameters. Several
' placeholders have names that differ from both their column and their property, so that mapping
' is set in parameters. LicenseID is copied from the party as given, and the license it refers to
' is not checked or created here. A DOB or DateEnded without a value becomes SqlDateTime.Null.
Imports System.Data
Imports ConversionStorage.Domain
Imports System.Collections.Generic

Namespace DataAccess

    Public Class MarriagePartyProvider

        Inherits AMarriagePartyProvider

        Public Sub New(ByVal connectionString As String)
            MyBase.New(connectionString)
        End Sub

        Public Overrides Sub StoreMarriageParties(ByVal marriageparties As System.Collections.Generic.IEnumerable(Of Domain.MarriageParty))
            For Each party As MarriageParty In marriageparties
                Insert(Of Integer)("INSERT INTO MarriageParties (LicenseID, Type, FirstName, MiddleName, LastName, MaidenName, SSN, Street, City, State, Zip, POB, DOB, DateEnded, " &
                        "Education, ProofTypeID, BirthPlace, CourtType, PrevEndReasonID, PrevMarriageLocation, ProofDescription, BirthName, " &
                        "County, RaceID, MarriageCount, AltFirstName, AltMiddleName, AltLastName, HasFelonyConviction, FelonyLocation) " &
                        "VALUES (@LicenseID, @Type, @FirstName, @MiddleName, @LastName, @MaidenName, @SSN, @Street, @City, @State, @Zip, @POB, @DOB, @DateEnded, " &
                        "@Education, @ProofTypeID, @BirthPlace, @CourtType, @PrevEndReasonID, @PreviousMarriageLocation, @ProofDescription, @BirthName, " &
                        "@County, @RaceID, @MarriageCount, @AltFirstName, @AltMiddleName, @AltLastName, @HasFelony, @FelonyLocation)", parameters(party))
            Next
        End Sub

        ''' <summary>
        ''' Builds the named parameters for one party. The placeholder names follow the SQL text
        ''' rather than the property names, so renaming either side means editing both this list and
        ''' the INSERT.
        ''' </summary>
        Private Function parameters(ByVal marriageparty As MarriageParty) As List(Of IDbDataParameter)
            Dim pars As New List(Of IDbDataParameter)
            pars.Add(New Parameter("@MarriagePartyID", marriageparty.ID))
            pars.Add(New Parameter("@LicenseID", marriageparty.LicenseID))
            pars.Add(New Parameter("@Type", marriageparty.Type))
            pars.Add(New Parameter("@FirstName", marriageparty.FirstName))
            pars.Add(New Parameter("@MiddleName", marriageparty.MiddleName))
            pars.Add(New Parameter("@LastName", marriageparty.LastName))
            pars.Add(New Parameter("@MaidenName", marriageparty.MaidenName))
            pars.Add(New Parameter("@SSN", marriageparty.SSN))
            pars.Add(New Parameter("@Street", marriageparty.Street))
            pars.Add(New Parameter("@City", marriageparty.City))
            pars.Add(New Parameter("@State", marriageparty.State))
            pars.Add(New Parameter("@Zip", marriageparty.Zip))
            pars.Add(New Parameter("@POB", marriageparty.POB))
            ' A DOB with no value is sent as SqlDateTime.Null so the column stores NULL, and a set
            ' date is passed through. DateEnded on the next line follows the same rule.
            pars.Add(New Parameter("@DOB", IIf(marriageparty.DOB.HasValue, marriageparty.DOB, System.Data.SqlTypes.SqlDateTime.Null)))
            pars.Add(New Parameter("@DateEnded", IIf(marriageparty.DateEnded.HasValue, marriageparty.DateEnded, System.Data.SqlTypes.SqlDateTime.Null)))
            pars.Add(New Parameter("@Education", marriageparty.Education))
            pars.Add(New Parameter("@ProofTypeID", marriageparty.ProofTypeID))
            pars.Add(New Parameter("@BirthPlace", marriageparty.BirthPlace))
            pars.Add(New Parameter("@CourtType", marriageparty.CourtType))
            ' The @PrevEndReasonID placeholder takes its value from EndReasonID and fills the
            ' PrevEndReasonID column.
            pars.Add(New Parameter("@PrevEndReasonID", marriageparty.EndReasonID))
            pars.Add(New Parameter("@PreviousMarriageLocation", marriageparty.PreviousMarriageLocation))
            pars.Add(New Parameter("@ProofDescription", marriageparty.ProofDescription))
            pars.Add(New Parameter("@BirthName", marriageparty.BirthName))
            ' The County column is filled from ResidenceCounty through the @County placeholder.
            pars.Add(New Parameter("@County", marriageparty.ResidenceCounty))
            pars.Add(New Parameter("@RaceID", marriageparty.RaceID))
            pars.Add(New Parameter("@MarriageCount", marriageparty.MarriageCount))
            pars.Add(New Parameter("@AltFirstName", marriageparty.AltFirstName))
            pars.Add(New Parameter("@AltMiddleName", marriageparty.AltMiddleName))
            pars.Add(New Parameter("@AltLastName", marriageparty.AltLastName))
            ' @HasFelony carries HasFelonyConviction into the HasFelonyConviction column.
            pars.Add(New Parameter("@HasFelony", marriageparty.HasFelonyConviction))
            pars.Add(New Parameter("@FelonyLocation", marriageparty.FelonyLocation))

            Return pars
        End Function

    End Class

End Namespace
