Namespace CommonUtil

    Public Class CleanedUpParty
        Public Property PartyName As String
        Public Property PartyType As Integer
        Public Property SortOrder As Integer
    End Class

    ''' <summary>
    ''' Cleans one grantor or grantee name with its type and sort order.
    ''' </summary>
    Public Class PartyTextCleaner
        Public Shared Function Clean(ByVal fields As List(Of DirtyFieldData)) As CleanedUpParty
            Dim f As New DirtyFields(fields)
            Dim party As New CleanedUpParty
            party.PartyName = f.Text("PartyName")
            party.PartyType = CInt(f.Number("PartyType"))
            party.SortOrder = CInt(f.Number("SortOrder"))
            Return party
        End Function
    End Class

End Namespace
