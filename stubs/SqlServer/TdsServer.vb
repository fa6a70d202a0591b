' Stand-in for SQL Server (not the real product): speaks enough TDS 7.4 for Mono's
' System.Data.SqlClient. It signs in any Windows (NTLM) or SQL login without checking who it is,
' and runs SQL batches and sp_executesql calls against the SQLite files of DatabaseFolder.
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Public Class TdsServer

    Private ReadOnly _listener As TcpListener
    Private ReadOnly _databases As DatabaseFolder

    Public Sub New(ByVal port As Integer, ByVal dataFolder As String, ByVal schemaScript As String)
        _listener = New TcpListener(IPAddress.Loopback, port)
        _databases = New DatabaseFolder(dataFolder, schemaScript)
    End Sub

    Public ReadOnly Property Port As Integer
        Get
            Return CType(_listener.LocalEndpoint, IPEndPoint).Port
        End Get
    End Property

    Public Sub Start()
        _listener.Start()
        Dim accept As New Thread(AddressOf AcceptClients) With {.IsBackground = True}
        accept.Start()
    End Sub

    Public Sub [Stop]()
        _listener.Stop()
    End Sub

    Private Sub AcceptClients()
        Do
            Dim client As TcpClient
            Try
                client = _listener.AcceptTcpClient()
            Catch ex As SocketException
                Exit Sub
            Catch ex As ObjectDisposedException
                Exit Sub
            End Try
            Dim session As New TdsSession(client, _databases)
            Dim worker As New Thread(AddressOf session.Run) With {.IsBackground = True}
            worker.Start()
        Loop
    End Sub

End Class

''' <summary>
''' One client connection: reads request messages and answers each with a reply message.
''' </summary>
Friend Class TdsSession

    Private Const REPLY As Byte = &H4
    Private ReadOnly _client As TcpClient
    Private ReadOnly _stream As NetworkStream
    Private ReadOnly _databases As DatabaseFolder
    Private _databaseName As String = "master"
    Private _packetSize As Integer = 4096

    Public Sub New(ByVal client As TcpClient, ByVal databases As DatabaseFolder)
        _client = client
        _stream = client.GetStream()
        _databases = databases
    End Sub

    Public Sub Run()
        Try
            Do
                Dim type As Byte
                Dim message As Byte() = ReadMessage(type)
                If message Is Nothing Then Exit Do
                Select Case type
                    Case &H12 : Send(PreLoginReply())
                    Case &H10 : Login(message)
                    ' The client's NTLM AUTHENTICATE is acknowledged without being checked, unlike
                    ' SQL Server, which validates it and fails the login when it does not match.
                    Case &H11 : Send(LoginAck())
                    Case &H1 : Send(Results(AfterHeaders(message, Encoding.Unicode), Nothing, False))
                    Case &H3 : Send(Rpc(message))
                    Case Else : Send(New TokenWriter().Done(&HFD, &H20, 0).ToArray())
                End Select
            Loop
        Catch ex As Exception
            ' A client that goes away, or a request the stand-in cannot read, ends this session only.
        Finally
            _client.Close()
        End Try
    End Sub

#Region "Packets"

    ''' <summary>
    ''' The payload of one message (its packets up to end-of-message), or Nothing when the client
    ''' has gone.
    ''' </summary>
    Private Function ReadMessage(ByRef type As Byte) As Byte()
        Dim message As New MemoryStream
        Do
            Dim header As Byte() = ReadExactly(8)
            If header Is Nothing Then Return Nothing
            type = header(0)
            Dim length As Integer = header(2) * 256 + header(3)
            Dim body As Byte() = ReadExactly(length - 8)
            If body Is Nothing Then Return Nothing
            message.Write(body, 0, body.Length)
            If (header(1) And 1) = 1 Then Return message.ToArray()
        Loop
    End Function

    Private Function ReadExactly(ByVal count As Integer) As Byte()
        Dim buffer(count - 1) As Byte
        Dim done As Integer = 0
        While done < count
            Dim n As Integer = _stream.Read(buffer, done, count - done)
            If n <= 0 Then Return Nothing
            done += n
        End While
        Return buffer
    End Function

    ''' <summary>
    ''' Sends a reply, split into packets no larger than the packet size the client asked for.
    ''' </summary>
    Private Sub Send(ByVal payload As Byte())
        Dim chunk As Integer = _packetSize - 8
        Dim offset As Integer = 0
        Dim packetId As Byte = 1
        Do
            Dim size As Integer = Math.Min(chunk, payload.Length - offset)
            Dim last As Boolean = offset + size >= payload.Length
            Dim header As Byte() = {REPLY, CByte(If(last, 1, 0)), CByte((size + 8) >> 8), CByte((size + 8) And &HFF), 0, 0, packetId, 0}
            _stream.Write(header, 0, 8)
            _stream.Write(payload, offset, size)
            offset += size
            packetId = CByte((packetId + 1) Mod 256)
            If last Then Exit Do
        Loop
        _stream.Flush()
    End Sub

#End Region

#Region "Sign-in"

    Private Shared Function PreLoginReply() As Byte()
        ' Options: VERSION, ENCRYPTION (NOT_SUP, so nothing is encrypted), INSTOPT, THREADID, MARS.
        Dim data As Byte() = {15, 0, 7, 208, 0, 0, 2, 0, 0}
        Dim options As New MemoryStream
        Dim offsets As Integer() = {0, 6, 7, 8, 8}
        Dim lengths As Integer() = {6, 1, 1, 0, 1}
        Dim start As Integer = 5 * 5 + 1
        For token As Integer = 0 To 4
            options.WriteByte(CByte(token))
            options.WriteByte(CByte((start + offsets(token)) >> 8))
            options.WriteByte(CByte((start + offsets(token)) And &HFF))
            options.WriteByte(0)
            options.WriteByte(CByte(lengths(token)))
        Next
        options.WriteByte(&HFF)
        options.Write(data, 0, data.Length)
        Return options.ToArray()
    End Function

    Private Sub Login(ByVal login As Byte())
        Dim requested As Integer = BitConverter.ToInt32(login, 8)
        If requested >= 512 AndAlso requested <= 32767 Then _packetSize = requested
        Dim database As String = LoginText(login, 68)
        If database <> "" Then _databaseName = database
        Dim integrated As Boolean = (login(25) And &H80) <> 0
        ' A SQL login is acknowledged without looking at its name or password, unlike SQL Server,
        ' which rejects an unknown login or a wrong password with error 18456.
        If Not integrated Then
            Send(LoginAck())
            Return
        End If
        Dim sspiOffset As Integer = BitConverter.ToUInt16(login, 78)
        Dim sspiLength As Integer = BitConverter.ToUInt16(login, 80)
        Dim sspi(sspiLength - 1) As Byte
        Array.Copy(login, sspiOffset, sspi, 0, sspiLength)
        Send(New TokenWriter().Sspi(Ntlm.ChallengeFor(sspi)).ToArray())
    End Sub

    Private Shared Function LoginText(ByVal login As Byte(), ByVal at As Integer) As String
        Dim offset As Integer = BitConverter.ToUInt16(login, at)
        Dim chars As Integer = BitConverter.ToUInt16(login, at + 2)
        Return Encoding.Unicode.GetString(login, offset, chars * 2)
    End Function

    Private Function LoginAck() As Byte()
        Try
            _databases.Open(_databaseName)
        Catch ex As Exception
            Return New TokenWriter().[Error](4060, "Cannot open database """ & _databaseName & """ requested by the login. " & ex.Message).Done(&HFD, 2, 0).ToArray()
        End Try
        Dim w As New TokenWriter()
        w.EnvChange(1, _databaseName, "master")
        w.EnvChange(4, _packetSize.ToString(), _packetSize.ToString())
        w.CollationChange()
        w.LoginAck()
        w.Done(&HFD, 0, 0)
        Return w.ToArray()
    End Function

#End Region

#Region "Requests"

    ''' <summary>
    ''' The text of a SQL batch after its ALL_HEADERS.
    ''' </summary>
    Private Shared Function AfterHeaders(ByVal message As Byte(), ByVal encoding As Encoding) As String
        Dim skip As Integer = BitConverter.ToInt32(message, 0)
        Return encoding.GetString(message, skip, message.Length - skip)
    End Function

    ''' <summary>
    ''' Runs a batch and writes its results. Inside an RPC each statement ends with DONEINPROC and
    ''' the call with RETURNSTATUS and DONEPROC.
    ''' </summary>
    Private Function Results(ByVal sql As String, ByVal parameters As Dictionary(Of String, Object), ByVal inProc As Boolean) As Byte()
        Dim w As New TokenWriter()
        Dim doneToken As Byte = If(inProc, CByte(&HFF), CByte(&HFD))
        Try
            Dim statements As List(Of StatementResult) = _databases.Open(_databaseName).Execute(sql, parameters)
            For i As Integer = 0 To statements.Count - 1
                Dim r As StatementResult = statements(i)
                Dim more As Integer = If(inProc OrElse i < statements.Count - 1, 1, 0)
                If r.Columns IsNot Nothing Then w.ColumnMetadata(r.Columns).Rows(r.Columns, r.Rows)
                w.Done(doneToken, more Or &H10, r.RowCount)
            Next
            If statements.Count = 0 AndAlso Not inProc Then w.Done(doneToken, 0, 0)
            If inProc Then w.ReturnStatus(0).Done(&HFE, 0, 0)
        Catch ex As SqlStandInException
            w.[Error](50000, ex.Message)
            If inProc Then w.ReturnStatus(1)
            w.Done(If(inProc, CByte(&HFE), CByte(&HFD)), 2, 0)
        End Try
        Return w.ToArray()
    End Function

    ''' <summary>
    ''' An RPC request: sp_executesql (procedure ID 10, or by name) with the statement, the
    ''' parameter declarations and the parameter values.
    ''' </summary>
    Private Function Rpc(ByVal message As Byte()) As Byte()
        Dim r As New TdsReader(message, BitConverter.ToInt32(message, 0))
        Dim nameLength As Integer = r.ReadUShort()
        Dim procedure As String
        If nameLength = &HFFFF Then
            procedure = If(r.ReadUShort() = 10, "sp_executesql", "")
        Else
            procedure = r.Text(nameLength)
        End If
        r.ReadUShort()
        Dim values As New List(Of Object)
        Dim parameters As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        Try
            While r.HasMore
                Dim name As String = r.Text(r.Byte())
                r.Byte()
                Dim value As Object = r.Value()
                values.Add(value)
                If name <> "" Then parameters(name.TrimStart("@"c)) = value
            End While
        Catch ex As SqlStandInException
            Return New TokenWriter().[Error](50000, ex.Message).ReturnStatus(1).Done(&HFE, 2, 0).ToArray()
        End Try
        ' Only sp_executesql runs, and any other procedure name or ID gets error 2812, unlike SQL
        ' Server, which runs any procedure that exists.
        If Not procedure.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase) OrElse values.Count = 0 Then
            Return New TokenWriter().[Error](2812, "Could not find stored procedure '" & procedure & "'.").ReturnStatus(1).Done(&HFE, 2, 0).ToArray()
        End If
        Return Results(CStr(values(0)), parameters, True)
    End Function

#End Region

End Class
