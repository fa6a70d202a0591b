' Abstract contract for bulk-saving event log entries through ADataHelper, always with a SQL
' Server connection string.
Namespace DataAccess

    Public MustInherit Class AEventLogProvider
        Inherits ADataHelper

        Public Sub New(ByVal connectionstring As String)
            MyBase.New(connectionstring, ProviderType.Sql)
        End Sub

        Public MustOverride Sub StoreEventLogs(ByVal eventlog As IEnumerable(Of Domain.EventLog))
    End Class
End Namespace
