Namespace Domain
    ''' <summary>
    ''' The kind of item an EventLog entry belongs to (EventLog.ItemType).
    ''' </summary>
    Public Enum ItemType
        Document = 2
    End Enum

    ''' <summary>
    ''' Parties.PartyType: 1 for a grantor, 2 for a grantee.
    ''' </summary>
    Public Enum PartyType
        Grantor = 1
        Grantee = 2
    End Enum
End Namespace
