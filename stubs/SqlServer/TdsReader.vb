' Stand-in for SQL Server (not the real product): reads the typed parameter values of an RPC
' request in the forms that SqlClient sends them.
Public Class TdsReader

    Private ReadOnly _data As Byte()
    Private _at As Integer

    Public Sub New(ByVal data As Byte(), ByVal start As Integer)
        _data = data
        _at = start
    End Sub

    Public ReadOnly Property HasMore As Boolean
        Get
            Return _at < _data.Length
        End Get
    End Property

    Public Function [Byte]() As Byte
        _at += 1
        Return _data(_at - 1)
    End Function

    Public Function ReadUShort() As Integer
        _at += 2
        Return BitConverter.ToUInt16(_data, _at - 2)
    End Function

    Private Function Bytes(ByVal count As Integer) As Byte()
        Dim result(count - 1) As Byte
        Array.Copy(_data, _at, result, 0, count)
        _at += count
        Return result
    End Function

    ''' <summary>
    ''' UCS-2 text of the given number of characters.
    ''' </summary>
    Public Function Text(ByVal chars As Integer) As String
        _at += chars * 2
        Return Encoding.Unicode.GetString(_data, _at - chars * 2, chars * 2)
    End Function

    ''' <summary>
    ''' One TYPE_INFO followed by its value. NULL comes back as Nothing.
    ''' </summary>
    Public Function Value() As Object
        Dim type As Byte = [Byte]()
        Select Case type
            Case &H26, &H68, &H6D, &H6E, &H6F, &H24 ' INTN, BITN, FLTN, MONEYN, DATETIMN, GUID
                [Byte]()
                Dim length As Integer = [Byte]()
                If length = 0 Then Return Nothing
                Dim raw As Byte() = Bytes(length)
                Select Case type
                    Case &H26
                        Select Case length
                            Case 1 : Return CInt(raw(0))
                            Case 2 : Return CInt(BitConverter.ToInt16(raw, 0))
                            Case 4 : Return BitConverter.ToInt32(raw, 0)
                            Case Else : Return BitConverter.ToInt64(raw, 0)
                        End Select
                    Case &H68 : Return raw(0) <> 0
                    Case &H6D : Return If(length = 4, CDbl(BitConverter.ToSingle(raw, 0)), BitConverter.ToDouble(raw, 0))
                    Case &H6E
                        If length = 4 Then Return BitConverter.ToInt32(raw, 0) / 10000D
                        Return (CLng(BitConverter.ToInt32(raw, 0)) << 32 Or BitConverter.ToUInt32(raw, 4)) / 10000D
                    Case &H6F
                        If length = 4 Then Return New Date(1900, 1, 1).AddDays(BitConverter.ToUInt16(raw, 0)).AddMinutes(BitConverter.ToUInt16(raw, 2))
                        Return New Date(1900, 1, 1).AddDays(BitConverter.ToInt32(raw, 0)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(raw, 4) * 10 / 3.0))
                    Case Else : Return New Guid(raw)
                End Select
            Case &H6A, &H6C ' DECIMALN, NUMERICN
                [Byte]()
                [Byte]()
                Dim scale As Byte = [Byte]()
                Dim length As Integer = [Byte]()
                If length = 0 Then Return Nothing
                Dim positive As Boolean = [Byte]() = 1
                Dim magnitude As Byte() = Bytes(length - 1)
                Dim parts(3) As Integer
                ' Only the low 12 bytes of the magnitude are read, so a value needing more than 96
                ' bits loses its high part, unlike SQL Server, which keeps all 38 digits of
                ' precision.
                For i As Integer = 0 To Math.Min(magnitude.Length, 12) \ 4 - 1
                    parts(i) = BitConverter.ToInt32(magnitude, i * 4)
                Next
                Return New Decimal(parts(0), parts(1), parts(2), Not positive, scale)
            Case &H2A, &H28 ' DATETIME2N, DATEN
                Dim scale As Byte = If(type = &H2A, [Byte](), CByte(0))
                Dim length As Integer = [Byte]()
                If length = 0 Then Return Nothing
                Dim raw As Byte() = Bytes(length)
                Dim timeLength As Integer = length - 3
                Dim ticks As Long = 0
                For i As Integer = timeLength - 1 To 0 Step -1
                    ticks = ticks * 256 + raw(i)
                Next
                Dim days As Integer = raw(timeLength) Or raw(timeLength + 1) << 8 Or raw(timeLength + 2) << 16
                Return New Date(1, 1, 1).AddDays(days).AddTicks(ticks * CLng(10 ^ (7 - scale)))
            Case &HE7, &HA7, &HEF, &HAF, &HA5, &HAD ' NVARCHAR, VARCHAR, NCHAR, CHAR, VARBINARY, BINARY
                Dim maxLength As Integer = ReadUShort()
                If type <> &HA5 AndAlso type <> &HAD Then Bytes(5)
                Dim raw As Byte()
                If maxLength = &HFFFF Then
                    raw = PartlyLengthPrefixed()
                Else
                    Dim length As Integer = ReadUShort()
                    raw = If(length = &HFFFF, Nothing, Bytes(length))
                End If
                If raw Is Nothing Then Return Nothing
                Select Case type
                    Case &HE7, &HEF : Return Encoding.Unicode.GetString(raw)
                    ' VARCHAR and CHAR are decoded with the machine's default code page, and the
                    ' collation skipped above is ignored, unlike SQL Server, which uses the
                    ' collation's code page.
                    Case &HA7, &HAF : Return Encoding.Default.GetString(raw)
                    Case Else : Return raw
                End Select
            Case &H63, &H23, &H22 ' NTEXT, TEXT, IMAGE
                Dim maxLength As Integer = BitConverter.ToInt32(Bytes(4), 0)
                If type <> &H22 Then Bytes(5)
                Dim pointerLength As Integer = [Byte]()
                If pointerLength = 0 Then Return Nothing
                Bytes(pointerLength + 8)
                Dim raw As Byte() = Bytes(BitConverter.ToInt32(Bytes(4), 0))
                Select Case type
                    Case &H63 : Return Encoding.Unicode.GetString(raw)
                    Case &H23 : Return Encoding.Default.GetString(raw)
                    Case Else : Return raw
                End Select
            Case Else
                ' Types not listed here, such as time, datetimeoffset, xml or table-valued
                ' parameters, are refused, unlike SQL Server, which accepts them.
                Throw New SqlStandInException("The stand-in does not read parameters of TDS type 0x" & Hex(type) & ".")
        End Select
    End Function

    Private Function PartlyLengthPrefixed() As Byte()
        Dim total As ULong = BitConverter.ToUInt64(Bytes(8), 0)
        If total = ULong.MaxValue Then Return Nothing
        Dim result As New MemoryStream
        Do
            Dim chunk As Integer = BitConverter.ToInt32(Bytes(4), 0)
            If chunk = 0 Then Exit Do
            result.Write(Bytes(chunk), 0, chunk)
        Loop
        Return result.ToArray()
    End Function

End Class
