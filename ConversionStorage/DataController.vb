Imports ConversionStorage.DataAccess

''' <summary>
''' The providers the program stores through. Initialize creates them all from one connection
''' string in its SQL Server (SqlClient) form; it must run before any conversion stores a row.
''' It is a Class, not a Module, so that its member names do not capture the untyped loop
''' variables of the providers.
''' </summary>
Public Class DataController

    Public Shared Documents As DocumentProvider
    Public Shared EventLogProvider As DataAccess.EventLogProvider
    Public Shared Instruments As InstrumentProvider
    Public Shared DocumentInstruments As DocumentInstrumentProvider
    Public Shared receipt As ReceiptProvider
    Public Shared receiptitem As ReceiptItemProvider
    Public Shared transaction As TransactionProvider
    Public Shared legals As LegalProvider
    Public Shared Parties As PartyProvider
    Public Shared Images As ImageProvider
    Public Shared MarriageLicense As MarriageLicenseProvider
    Public Shared MarriageParty As MarriagePartyProvider

    Public Shared Sub Initialize(ByVal connectionString As String)
        Documents = New DocumentProvider(connectionString)
        EventLogProvider = New DataAccess.EventLogProvider(connectionString)
        Instruments = New InstrumentProvider(connectionString)
        DocumentInstruments = New DocumentInstrumentProvider(connectionString)
        receipt = New ReceiptProvider(connectionString)
        receiptitem = New ReceiptItemProvider(connectionString)
        transaction = New TransactionProvider(connectionString)
        legals = New LegalProvider(connectionString)
        Parties = New PartyProvider(connectionString)
        Images = New ImageProvider(connectionString)
        MarriageLicense = New MarriageLicenseProvider(connectionString)
        MarriageParty = New MarriagePartyProvider(connectionString)
    End Sub

End Class
