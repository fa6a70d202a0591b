' Inserts marriage-party parent records into MarriageParentParents one Insert call at a time, one
' call per parent. StoreMarriagePartyParents binds each parent with the list built by parameters,
' where an unset State or POB becomes SqlInt32.Null. PartyID is copied from the parent as given,
' so the party it refers to is not looked up or created here.
Imports System.Data
Imports ConversionStorage.Domain
Imports System.Collections.Generic

Namespace DataAccess

    Public Class MarriagePartyParentProvider

        Inherits AMarriagePartyParentProvider

        Public Sub New(ByVal connectionString As String)
            MyBase.New(connectionString)
        End Sub

        ''' <summary>
        ''' Rows are inserted one at a time in enumeration order, and an empty sequence inserts
        ''' nothing.
        ''' </summary>
        Public Overrides Sub StoreMarriagePartyParents(ByVal marriagepartyparents As System.Collections.Generic.IEnumerable(Of Domain.MarriagePartyParent))
            For Each parent As MarriagePartyParent In marriagepartyparents
                Insert(Of Integer)("INSERT INTO MarriagePartyParents (PartyID, FirstName, MiddleName, LastName, FullName, City, State, Type, Location, POB, MaidenName, Address, Zip) VALUES (@PartyID, @FirstName, @MiddleName, @LastName, @FullName, @City, @State, @Type, @Location, @POB, @MaidenName, @Address, @Zip)", parameters(parent))
            Next
        End Sub

        Private Function parameters(ByVal marriagepartyparent As MarriagePartyParent) As List(Of IDbDataParameter)
            Dim pars As New List(Of IDbDataParameter)
            pars.Add(New Parameter("@ParentID", marriagepartyparent.ID))
            pars.Add(New Parameter("@PartyID", marriagepartyparent.PartyID))
            pars.Add(New Parameter("@FirstName", marriagepartyparent.FirstName))
            pars.Add(New Parameter("@MiddleName", marriagepartyparent.MiddleName))
            pars.Add(New Parameter("@LastName", marriagepartyparent.LastName))
            pars.Add(New Parameter("@FullName", marriagepartyparent.FullName))
            pars.Add(New Parameter("@City", marriagepartyparent.City))
            ' State and POB are sent as their value when they have one and as SqlInt32.Null
            ' otherwise. For example, an unset State goes in as NULL, while a State of 0 is stored
            ' as 0.
            pars.Add(New Parameter("@State", If(marriagepartyparent.State.HasValue, marriagepartyparent.State.Value, System.Data.SqlTypes.SqlInt32.Null)))
            pars.Add(New Parameter("@Type", marriagepartyparent.Type))
            pars.Add(New Parameter("@Location", marriagepartyparent.Location))
            pars.Add(New Parameter("@MaidenName", marriagepartyparent.MaidenName))
            pars.Add(New Parameter("@POB", If(marriagepartyparent.POB.HasValue, marriagepartyparent.POB.Value, System.Data.SqlTypes.SqlInt32.Null)))
            pars.Add(New Parameter("@Address", marriagepartyparent.Address))
            pars.Add(New Parameter("@Zip", marriagepartyparent.Zip))
            Return pars
        End Function

    End Class

End Namespace
