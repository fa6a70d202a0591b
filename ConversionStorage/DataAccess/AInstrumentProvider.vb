' Abstract contract for instrument storage: bulk and single saves plus lookup by code, on
' ADataHelper's SQL Server path, built only from a SQL connection string.
Namespace DataAccess

    Public MustInherit Class AInstrumentProvider
        Inherits ADataHelper

        Public Sub New(ByVal connectionstring As String)
            MyBase.New(connectionstring, ProviderType.Sql)
        End Sub
        Public MustOverride Sub StoreInstruments(ByVal instruments As IEnumerable(Of Domain.Instrument))
        Public MustOverride Sub StoreInstrument(ByVal instrument As Domain.Instrument)
        Public MustOverride Function GetInstrumentByCode(ByVal code As String) As Domain.Instrument
    End Class
End Namespace
