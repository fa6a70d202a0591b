' Stand-in for SQL Server (not the real product): the server's half of an NTLM sign-in. It answers
' a NEGOTIATE with a CHALLENGE, wrapped in SPNEGO when the client's token was, and does not check
' the AUTHENTICATE that follows: every Windows login is accepted.
Public Module Ntlm

    Private ReadOnly Signature As Byte() = Encoding.ASCII.GetBytes("NTLMSSP" & ChrW(0))
    ' 1.3.6.1.4.1.311.2.2.10, the NTLM mechanism.
    Private ReadOnly NtlmOid As Byte() = {&H6, &HA, &H2B, &H6, &H1, &H4, &H1, &H82, &H37, &H2, &H2, &HA}

    Public Function ChallengeFor(ByVal clientToken As Byte()) As Byte()
        Dim at As Integer = IndexOf(clientToken, Signature)
        Dim clientFlags As UInteger = If(at >= 0 AndAlso at + 16 <= clientToken.Length, BitConverter.ToUInt32(clientToken, at + 12), 0UI)
        Dim challenge As Byte() = NtlmChallenge(clientFlags)
        If at = 0 Then Return challenge
        ' NegTokenResp: negState accept-incomplete, supportedMech NTLM, responseToken.
        Dim body As New List(Of Byte)
        body.AddRange(New Byte() {&HA0, 3, &HA, 1, 1})
        body.AddRange(Der(&HA1, NtlmOid))
        body.AddRange(Der(&HA2, Der(&H4, challenge)))
        Return Der(&HA1, Der(&H30, body.ToArray()))
    End Function

    Private Function NtlmChallenge(ByVal clientFlags As UInteger) As Byte()
        ' UNICODE, REQUEST_TARGET, NTLM, ALWAYS_SIGN, TARGET_TYPE_DOMAIN, TARGET_INFO and VERSION are
        ' set; OEM is cleared; what else the client asked for is granted.
        Dim flags As UInteger = (clientFlags And Not 2UI) Or &H1UI Or &H4UI Or &H200UI Or &H8000UI Or &H10000UI Or &H800000UI Or &H2000000UI
        Dim domain As Byte() = Encoding.Unicode.GetBytes("STANDIN")
        Dim info As New MemoryStream
        Dim w As New BinaryWriter(info)
        For Each pair As KeyValuePair(Of UShort, String) In {New KeyValuePair(Of UShort, String)(2, "STANDIN"), New KeyValuePair(Of UShort, String)(1, "SQLSERVER"),
                                                           New KeyValuePair(Of UShort, String)(4, "standin.local"), New KeyValuePair(Of UShort, String)(3, "sqlserver.standin.local")}
            Dim value As Byte() = Encoding.Unicode.GetBytes(pair.Value)
            w.Write(pair.Key) : w.Write(CUShort(value.Length)) : w.Write(value)
        Next
        w.Write(7US) : w.Write(8US) : w.Write(Date.UtcNow.ToFileTimeUtc())
        w.Write(0US) : w.Write(0US)
        w.Flush()
        Dim targetInfo As Byte() = info.ToArray()

        Dim message As New MemoryStream
        Dim m As New BinaryWriter(message)
        Dim payload As Integer = 56
        m.Write(Signature)
        m.Write(2)
        m.Write(CUShort(domain.Length)) : m.Write(CUShort(domain.Length)) : m.Write(payload)
        m.Write(flags)
        Dim serverChallenge(7) As Byte
        Dim random As New Random()
        random.NextBytes(serverChallenge)
        m.Write(serverChallenge)
        m.Write(0L)
        m.Write(CUShort(targetInfo.Length)) : m.Write(CUShort(targetInfo.Length)) : m.Write(payload + domain.Length)
        m.Write(New Byte() {10, 0, &H5D, &H58, 0, 0, 0, 15})
        m.Write(domain)
        m.Write(targetInfo)
        m.Flush()
        Return message.ToArray()
    End Function

    ''' <summary>
    ''' A DER element: tag, definite length, contents.
    ''' </summary>
    Private Function Der(ByVal tag As Byte, ByVal contents As Byte()) As Byte()
        Dim result As New List(Of Byte) From {tag}
        If contents.Length < 128 Then
            result.Add(CByte(contents.Length))
        ElseIf contents.Length < 256 Then
            result.Add(&H81) : result.Add(CByte(contents.Length))
        Else
            result.Add(&H82) : result.Add(CByte(contents.Length >> 8)) : result.Add(CByte(contents.Length And &HFF))
        End If
        result.AddRange(contents)
        Return result.ToArray()
    End Function

    Private Function IndexOf(ByVal data As Byte(), ByVal pattern As Byte()) As Integer
        For i As Integer = 0 To data.Length - pattern.Length
            Dim found As Boolean = True
            For j As Integer = 0 To pattern.Length - 1
                If data(i + j) <> pattern(j) Then found = False : Exit For
            Next
            If found Then Return i
        Next
        Return -1
    End Function

End Module
