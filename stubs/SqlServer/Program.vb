' Stand-in for SQL Server (not the real product): starts the TDS listener on 127.0.0.1.
'   mono SqlServerStandIn.exe [port] [data folder] [schema script]
' Defaults: port 1433, the folder "data" beside the program, and Schema.sql beside the program.
Public Module Program

    Public Sub Main(ByVal args() As String)
        Dim here As String = AppDomain.CurrentDomain.BaseDirectory
        Dim port As Integer = If(args.Length > 0, CInt(args(0)), 1433)
        Dim dataFolder As String = If(args.Length > 1, args(1), Path.Combine(here, "data"))
        Dim schema As String = If(args.Length > 2, args(2), Path.Combine(here, "Schema.sql"))

        Dim server As New TdsServer(port, dataFolder, schema)
        server.Start()
        Console.WriteLine("SQL Server stand-in listening on 127.0.0.1:" & server.Port & ", databases in " & Path.GetFullPath(dataFolder))
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

End Module
