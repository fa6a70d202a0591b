Namespace DataAccess

    ''' <summary>
    ''' How ADataHelper reads the connection string it is given: Sql uses it as given, OleDb keeps
    ''' only its server and database.
    ''' </summary>
    Public Enum ProviderType
        Sql
        OleDb
    End Enum

End Namespace
