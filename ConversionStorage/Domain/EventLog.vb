Namespace Domain
    ''' <summary>
    ''' One history entry for an item (EventLog). ItemType 2 is a document; see Domain.ItemType.
    ''' </summary>
    Public Class EventLog

        Public Property ID As Integer
        Public Property Title As String = String.Empty
        Public Property UserID As Integer
        Public Property EventDateTime As Date?
        Public Property Details As String = String.Empty
        Public Property ItemType As Integer
        Public Property ItemID As Integer
        Public Property WorkStation As String = String.Empty
        Public Property DueDateTime As Date?
        Public Property WorkflowTaskID As Integer
        Public Property EntryDateTime As Date?

    End Class
End Namespace
