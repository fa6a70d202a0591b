Imports System.Net
Imports System.Net.Sockets
Imports SqlServerStandIn

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts the SQL Server stand-in once, in this process, on a free port of 127.0.0.1, and gives
''' each test a database of its own. Windows sign-in goes through NTLM with the stand-in's user file.
''' </summary>
Public Module StandIn

    Private ReadOnly _server As Lazy(Of TdsServer) = New Lazy(Of TdsServer)(AddressOf StartServer)

    Private Function StartServer() As TdsServer
        Dim here As String = AppDomain.CurrentDomain.BaseDirectory
        Environment.SetEnvironmentVariable("NTLM_USER_FILE", Path.Combine(here, "ntlm_user_file"))
        Dim server As New TdsServer(0, Path.Combine(Path.GetTempPath(), "pelnevan-tests-" & Guid.NewGuid().ToString("N")), Path.Combine(here, "Schema.sql"))
        server.Start()
        Return server
    End Function

    ''' <summary>
    ''' The server name as the program's connection template takes it.
    ''' </summary>
    Public ReadOnly Property ServerName As String
        Get
            Return "127.0.0.1," & _server.Value.Port
        End Get
    End Property

    ''' <summary>
    ''' A new empty database, as a SqlClient connection string in the program's form.
    ''' </summary>
    Public Function NewDatabase(ByRef name As String) As String
        name = "T" & Guid.NewGuid().ToString("N")
        Return "Data Source=" & ServerName & ";Initial Catalog=" & name & ";Integrated Security=SSPI;"
    End Function

    Public Function NewDatabase() As String
        Return NewDatabase("")
    End Function

    ''' <summary>
    ''' Runs one statement with its own connection and gives the first column of the first row.
    ''' </summary>
    Public Function Scalar(ByVal connectionString As String, ByVal sql As String, ByVal ParamArray values() As Object) As Object
        Using con As New SqlConnection(connectionString)
            con.Open()
            Using cmd As New SqlCommand(sql, con)
                For i As Integer = 0 To values.Length - 1
                    cmd.Parameters.AddWithValue("@p" & i, values(i))
                Next
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    ''' <summary>
    ''' The first row of a query, by column name.
    ''' </summary>
    Public Function Row(ByVal connectionString As String, ByVal sql As String) As Dictionary(Of String, Object)
        Using con As New SqlConnection(connectionString)
            con.Open()
            Using cmd As New SqlCommand(sql, con), reader As SqlDataReader = cmd.ExecuteReader()
                Assert.True(reader.Read(), "no row for " & sql)
                Dim values As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
                For i As Integer = 0 To reader.FieldCount - 1
                    values(reader.GetName(i)) = reader.GetValue(i)
                Next
                Return values
            End Using
        End Using
    End Function

End Module
