' Writes event log entries to the EventLog table, one INSERT per entry in enumeration order. Each
' entry gets its own parameter list, in which the three optional timestamps are turned into SQL
' nulls when unset.
Imports System.Data
Imports ConversionStorage.Domain

Namespace DataAccess
Public Class EventLogProvider : Inherits AEventLogProvider

    Public Sub New(ByVal connectionString As String)
        MyBase.New(connectionString)
    End Sub

    Public Overrides Sub StoreEventLogs(ByVal eventlogs As IEnumerable(Of Domain.EventLog))
        For Each e As EventLog In eventlogs
            Me.Insert(Of Integer)("INSERT INTO EventLog (Title, UserID, EventDateTime, Details, ItemType, ItemID, Workstation, DueDateTime, WorkflowTaskID, EntryDateTime) Values (@Title, @UserID, @EventDateTime, @Details, @ItemType, @ItemID, @Workstation, @DueDateTime, @WorkflowTaskID, @EntryDateTime)", parameters(e))
        Next
    End Sub

    Private Function parameters(ByVal eventlog As EventLog) As List(Of IDbDataParameter)
        Dim params As New List(Of IDbDataParameter)
        params.Add(New Parameter("@EventID", eventlog.ID))
        params.Add(New Parameter("@Title", eventlog.Title))
        params.Add(New Parameter("@UserID", eventlog.UserID))
        ' IIf evaluates both branches and returns Object. A set EventDateTime is passed boxed as
        ' its DateTime value and an unset one as SqlDateTime.Null, so Parameter receives either
        ' type depending on the entry.
        params.Add(New Parameter("@EventDateTime", IIf(eventlog.EventDateTime.HasValue, eventlog.EventDateTime, SqlTypes.SqlDateTime.Null)))

        params.Add(New Parameter("@Details", eventlog.Details))
        params.Add(New Parameter("@ItemType", eventlog.ItemType))
        params.Add(New Parameter("@ItemID", eventlog.ItemID))
        params.Add(New Parameter("@Workstation", eventlog.WorkStation))
        ' DueDateTime and EntryDateTime follow the same null rule, so an entry without a due time
        ' is stored with NULL.
        params.Add(New Parameter("@DueDateTime", IIf(eventlog.DueDateTime.HasValue, eventlog.DueDateTime, SqlTypes.SqlDateTime.Null)))
        params.Add(New Parameter("@WorkflowTaskID", eventlog.WorkflowTaskID))
        params.Add(New Parameter("@EntryDateTime", IIf(eventlog.EntryDateTime.HasValue, eventlog.EntryDateTime, SqlTypes.SqlDateTime.Null)))
        
        Return params
    End Function
End Class
End Namespace
