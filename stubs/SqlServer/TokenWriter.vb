' Stand-in for SQL Server (not the real product): builds the reply tokens of TDS 7.4.
Public Class TokenWriter

    Private ReadOnly _buffer As New MemoryStream
    Private ReadOnly _out As BinaryWriter
    Private Shared ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34}

    Public Sub New()
        _out = New BinaryWriter(_buffer)
    End Sub

    Public Function ToArray() As Byte()
        _out.Flush()
        Return _buffer.ToArray()
    End Function

    Private Sub BVarchar(ByVal text As String)
        _out.Write(CByte(text.Length))
        _out.Write(Encoding.Unicode.GetBytes(text))
    End Sub

    Private Sub UsVarchar(ByVal text As String)
        _out.Write(CUShort(text.Length))
        _out.Write(Encoding.Unicode.GetBytes(text))
    End Sub

    Public Function EnvChange(ByVal type As Byte, ByVal newValue As String, ByVal oldValue As String) As TokenWriter
        _out.Write(CByte(&HE3))
        _out.Write(CUShort(3 + 2 * (newValue.Length + oldValue.Length)))
        _out.Write(type)
        BVarchar(newValue)
        BVarchar(oldValue)
        Return Me
    End Function

    ''' <summary>
    ''' The server's default collation, which the client uses to send text parameters.
    ''' </summary>
    Public Function CollationChange() As TokenWriter
        _out.Write(CByte(&HE3))
        _out.Write(CUShort(3 + Collation.Length))
        _out.Write(CByte(7))
        _out.Write(CByte(Collation.Length))
        _out.Write(Collation)
        _out.Write(CByte(0))
        Return Me
    End Function

    Public Function LoginAck() As TokenWriter
        Dim name As String = "SQL Server stand-in"
        _out.Write(CByte(&HAD))
        _out.Write(CUShort(1 + 4 + 1 + 2 * name.Length + 4))
        _out.Write(CByte(1))
        ' TDS 7.4 is always acknowledged whatever version the client asked for, unlike SQL Server,
        ' which answers with the version it agrees to.
        _out.Write(New Byte() {&H74, 0, 0, &H4})
        BVarchar(name)
        _out.Write(New Byte() {15, 0, 7, 208})
        Return Me
    End Function

    Public Function Sspi(ByVal token As Byte()) As TokenWriter
        _out.Write(CByte(&HED))
        _out.Write(CUShort(token.Length))
        _out.Write(token)
        Return Me
    End Function

    Public Function Done(ByVal token As Byte, ByVal status As Integer, ByVal count As Long) As TokenWriter
        _out.Write(token)
        _out.Write(CUShort(status))
        _out.Write(CUShort(0))
        _out.Write(count)
        Return Me
    End Function

    Public Function ReturnStatus(ByVal value As Integer) As TokenWriter
        _out.Write(CByte(&H79))
        _out.Write(value)
        Return Me
    End Function

    Public Function [Error](ByVal number As Integer, ByVal message As String) As TokenWriter
        Dim server As String = "standin"
        _out.Write(CByte(&HAA))
        _out.Write(CUShort(4 + 1 + 1 + 2 + 2 * message.Length + 1 + 2 * server.Length + 1 + 4))
        _out.Write(number)
        _out.Write(CByte(1))
        _out.Write(CByte(16))
        UsVarchar(message)
        BVarchar(server)
        BVarchar("")
        _out.Write(1)
        Return Me
    End Function

    Public Function ColumnMetadata(ByVal columns As List(Of ResultColumn)) As TokenWriter
        _out.Write(CByte(&H81))
        _out.Write(CUShort(columns.Count))
        For Each c As ResultColumn In columns
            _out.Write(0)
            ' Every column is flagged nullable, unlike SQL Server, which clears the flag for NOT
            ' NULL columns.
            _out.Write(CUShort(1))
            Select Case c.Kind
                Case ColumnKind.Int : _out.Write(New Byte() {&H26, 4})
                Case ColumnKind.BigInt : _out.Write(New Byte() {&H26, 8})
                Case ColumnKind.Bit : _out.Write(New Byte() {&H68, 1})
                ' Every decimal column is described as precision 38, scale 4, and WriteValue
                ' rounds values to four places, unlike SQL Server, which sends each column's own
                ' precision and scale.
                Case ColumnKind.Decimal : _out.Write(New Byte() {&H6A, 17, 38, 4})
                Case ColumnKind.Float : _out.Write(New Byte() {&H6D, 8})
                Case ColumnKind.DateTime : _out.Write(New Byte() {&H6F, 8})
                ' Binary and text columns are always described as max-length types, unlike SQL
                ' Server, which gives their declared length.
                Case ColumnKind.Binary : _out.Write(New Byte() {&HA5, &HFF, &HFF})
                Case Else
                    _out.Write(New Byte() {&HE7, &HFF, &HFF})
                    _out.Write(Collation)
            End Select
            BVarchar(c.Name)
        Next
        Return Me
    End Function

    Public Function Rows(ByVal columns As List(Of ResultColumn), ByVal values As List(Of Object())) As TokenWriter
        For Each row As Object() In values
            _out.Write(CByte(&HD1))
            For i As Integer = 0 To columns.Count - 1
                WriteValue(columns(i).Kind, row(i))
            Next
        Next
        Return Me
    End Function

    Private Sub WriteValue(ByVal kind As ColumnKind, ByVal value As Object)
        If kind = ColumnKind.Text OrElse kind = ColumnKind.Binary Then
            If value Is Nothing Then
                _out.Write(ULong.MaxValue)
                Return
            End If
            Dim raw As Byte() = If(kind = ColumnKind.Text, Encoding.Unicode.GetBytes(CStr(value)), CType(value, Byte()))
            _out.Write(CULng(raw.Length))
            If raw.Length > 0 Then
                _out.Write(raw.Length)
                _out.Write(raw)
            End If
            _out.Write(0)
            Return
        End If
        If value Is Nothing Then
            _out.Write(CByte(0))
            Return
        End If
        Select Case kind
            Case ColumnKind.Int : _out.Write(CByte(4)) : _out.Write(CInt(value))
            Case ColumnKind.BigInt : _out.Write(CByte(8)) : _out.Write(CLng(value))
            Case ColumnKind.Bit : _out.Write(CByte(1)) : _out.Write(CByte(If(CBool(value), 1, 0)))
            Case ColumnKind.Float : _out.Write(CByte(8)) : _out.Write(CDbl(value))
            Case ColumnKind.Decimal
                Dim scaled As Decimal = Decimal.Truncate(Decimal.Round(CDec(value), 4) * 10000D)
                Dim bits As Integer() = Decimal.GetBits(scaled)
                _out.Write(CByte(17))
                _out.Write(CByte(If(scaled < 0, 0, 1)))
                _out.Write(bits(0)) : _out.Write(bits(1)) : _out.Write(bits(2)) : _out.Write(0)
            Case ColumnKind.DateTime
                Dim d As Date = CDate(value)
                Dim days As Integer = CInt((d.Date - New Date(1900, 1, 1)).TotalDays)
                _out.Write(CByte(8))
                _out.Write(days)
                _out.Write(CUInt(Math.Round(d.TimeOfDay.TotalMilliseconds * 3 / 10)))
        End Select
    End Sub

End Class
