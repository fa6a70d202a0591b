' Stand-in for SQL Server (not the real product): one SQLite file per database name, created from
' the schema script when it does not exist yet. The T-SQL that the project sends is translated
' into SQLite's dialect here.
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

''' <summary>
''' An error that the server reports to the client as an ERROR token.
''' </summary>
Public Class SqlStandInException
    Inherits Exception
    ''' <summary>
    ''' Carries only a message text, while SQL Server errors also report a number, severity and
    ''' state, none of which exist in this stub.
    ''' </summary>
    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
End Class

''' <summary>
''' What one statement gave: a result set (Columns is not Nothing) or a count of changed rows.
''' </summary>
Public Class StatementResult
    Public Columns As List(Of ResultColumn)
    Public Rows As New List(Of Object())
    Public RowCount As Long
End Class

Public Enum ColumnKind
    Int
    BigInt
    Bit
    [Decimal]
    Float
    DateTime
    Text
    Binary
End Enum

Public Class ResultColumn
    Public Name As String
    Public Kind As ColumnKind
End Class

''' <summary>
''' Opens the databases of one data folder. Every session that names the same database shares one
''' SQLite connection, and statements on it run one at a time.
''' </summary>
Public Class DatabaseFolder

    Private ReadOnly _folder As String
    Private ReadOnly _schemaScript As String
    Private ReadOnly _open As New Dictionary(Of String, Database)(StringComparer.OrdinalIgnoreCase)

    Public Sub New(ByVal folder As String, ByVal schemaScript As String)
        _folder = folder
        _schemaScript = schemaScript
    End Sub

    Public Function Open(ByVal name As String) As Database
        SyncLock _open
            Dim db As Database = Nothing
            If Not _open.TryGetValue(name, db) Then
                Directory.CreateDirectory(_folder)
                Dim file As String = Path.Combine(_folder, name & ".sqlite")
                Dim isNew As Boolean = Not IO.File.Exists(file)
                db = New Database(file)
                If isNew AndAlso IO.File.Exists(_schemaScript) Then
                    Try
                        db.Execute(IO.File.ReadAllText(_schemaScript), Nothing)
                    Catch
                        db.Close()
                        IO.File.Delete(file)
                        Throw
                    End Try
                End If
                _open(name) = db
            End If
            Return db
        End SyncLock
    End Function

End Class

Public Class Database

    Private ReadOnly _connection As SqliteConnection

    Public Sub New(ByVal file As String)
        _connection = New SqliteConnection("Data Source=" & file)
        _connection.Open()
    End Sub

    Public Sub Close()
        _connection.Close()
    End Sub

    ''' <summary>
    ''' Runs every statement of the batch in turn. Parameter names match without case.
    ''' </summary>
    Public Function Execute(ByVal sql As String, ByVal parameters As Dictionary(Of String, Object)) As List(Of StatementResult)
        Dim results As New List(Of StatementResult)
        SyncLock _connection
            For Each statement As String In Translate(sql)
                results.Add(Run(statement, parameters))
            Next
        End SyncLock
        Return results
    End Function

    Private Function Run(ByVal statement As String, ByVal parameters As Dictionary(Of String, Object)) As StatementResult
        Dim result As New StatementResult
        Using cmd As New SqliteCommand(statement, _connection)
            For Each m As Match In Regex.Matches(StripLiterals(statement), "@(\w+)")
                Dim name As String = m.Groups(1).Value
                If cmd.Parameters.Contains("@" & name) Then Continue For
                Dim value As Object = Nothing
                If parameters Is Nothing OrElse Not parameters.TryGetValue(name, value) Then
                    Throw New SqlStandInException("The parameterized query expects the parameter '@" & name & "', which was not supplied.")
                End If
                cmd.Parameters.AddWithValue("@" & name, ToSqlite(value))
            Next
            Try
                Using reader As SqliteDataReader = cmd.ExecuteReader()
                    If reader.FieldCount = 0 Then
                        result.RowCount = Math.Max(reader.RecordsAffected, 0)
                        Return result
                    End If
                    Dim raw As New List(Of Object())
                    While reader.Read()
                        Dim row(reader.FieldCount - 1) As Object
                        For i As Integer = 0 To reader.FieldCount - 1
                            row(i) = reader.GetValue(i)
                        Next
                        raw.Add(row)
                    End While
                    result.Columns = New List(Of ResultColumn)
                    For i As Integer = 0 To reader.FieldCount - 1
                        result.Columns.Add(New ResultColumn With {.Name = reader.GetName(i), .Kind = KindOf(reader.GetDataTypeName(i), raw, i)})
                    Next
                    For Each row As Object() In raw
                        For i As Integer = 0 To row.Length - 1
                            row(i) = ToColumn(row(i), result.Columns(i).Kind)
                        Next
                        result.Rows.Add(row)
                    Next
                    result.RowCount = raw.Count
                End Using
            Catch ex As SqliteException
                Throw New SqlStandInException(ex.Message)
            End Try
        End Using
        Return result
    End Function

    ''' <summary>
    ''' The kind of a column from its declared type; a computed column takes the kind of its first
    ''' value.
    ''' </summary>
    Private Shared Function KindOf(ByVal declared As String, ByVal rows As List(Of Object()), ByVal index As Integer) As ColumnKind
        Dim t As String = If(declared, "").ToLowerInvariant()
        If t.Contains("bigint") Then Return ColumnKind.BigInt
        If t.Contains("int") Then Return ColumnKind.Int
        If t.Contains("bit") Then Return ColumnKind.Bit
        If t.Contains("money") OrElse t.Contains("dec") OrElse t.Contains("numeric") Then Return ColumnKind.Decimal
        If t.Contains("float") OrElse t.Contains("real") Then Return ColumnKind.Float
        If t.Contains("date") Then Return ColumnKind.DateTime
        If t.Contains("char") OrElse t.Contains("text") Then Return ColumnKind.Text
        If t.Contains("binary") OrElse t.Contains("blob") OrElse t.Contains("image") Then Return ColumnKind.Binary
        For Each row As Object() In rows
            Dim v As Object = row(index)
            ' Any computed whole number, such as COUNT(*) or last_insert_rowid(), comes back as
            ' BigInt here, whereas SQL Server gives int for COUNT(*) and numeric for
            ' SCOPE_IDENTITY().
            If TypeOf v Is Long OrElse TypeOf v Is Integer Then Return ColumnKind.BigInt
            If TypeOf v Is Double Then Return ColumnKind.Float
            If TypeOf v Is Decimal Then Return ColumnKind.Decimal
            If TypeOf v Is Date Then Return ColumnKind.DateTime
            If TypeOf v Is Byte() Then Return ColumnKind.Binary
            If v IsNot Nothing AndAlso Not IsDBNull(v) Then Return ColumnKind.Text
        Next
        Return ColumnKind.Text
    End Function

    Private Shared Function ToColumn(ByVal value As Object, ByVal kind As ColumnKind) As Object
        If value Is Nothing OrElse IsDBNull(value) Then Return Nothing
        Select Case kind
            Case ColumnKind.Int : Return Convert.ToInt32(value)
            Case ColumnKind.BigInt : Return Convert.ToInt64(value)
            Case ColumnKind.Bit : Return Convert.ToBoolean(value)
            Case ColumnKind.Decimal : Return Convert.ToDecimal(value)
            Case ColumnKind.Float : Return Convert.ToDouble(value)
            Case ColumnKind.DateTime : Return Convert.ToDateTime(value)
            Case ColumnKind.Binary : Return If(TypeOf value Is Byte(), value, Encoding.UTF8.GetBytes(value.ToString()))
            Case Else : Return Convert.ToString(value, Globalization.CultureInfo.InvariantCulture)
        End Select
    End Function

    ''' <summary>
    ''' Values as SQLite keeps them: dates as sortable text, bits as 0 and 1, money as a double.
    ''' </summary>
    Private Shared Function ToSqlite(ByVal value As Object) As Object
        If value Is Nothing Then Return DBNull.Value
        ' Dates are kept as text to the millisecond, while SQL Server's datetime rounds to about a
        ' three-hundredth of a second.
        If TypeOf value Is Date Then Return CDate(value).ToString("yyyy-MM-dd HH:mm:ss.fff", Globalization.CultureInfo.InvariantCulture)
        If TypeOf value Is Boolean Then Return If(CBool(value), 1L, 0L)
        ' Decimal and money values are stored as doubles, so they can lose the exactness that SQL
        ' Server's decimal and money types keep.
        If TypeOf value Is Decimal Then Return Convert.ToDouble(value)
        Return value
    End Function

#Region "T-SQL to SQLite"

    Private Shared ReadOnly CodeRules As KeyValuePair(Of Regex, String)() = {
        Rule("\bdbo\.", ""),
        Rule("@@IDENTITY\b", "last_insert_rowid()"),
        Rule("\bSCOPE_IDENTITY\s*\(\s*\)", "last_insert_rowid()"),
        Rule("\bGETDATE\s*\(\s*\)", "datetime('now','localtime')"),
        Rule("(?<![@\w])Limit\b", "[Limit]"),
        Rule("\bint\s+IDENTITY\s*\(\s*\d+\s*,\s*\d+\s*\)\s+PRIMARY\s+KEY", "INTEGER PRIMARY KEY AUTOINCREMENT"),
        Rule("\(\s*max\s*\)", ""),
        Rule("\b(n?varchar|n?char)\b(\s*\(\s*\d+\s*\))?", "$0 COLLATE NOCASE")}

    Private Shared Function Rule(ByVal pattern As String, ByVal replacement As String) As KeyValuePair(Of Regex, String)
        Return New KeyValuePair(Of Regex, String)(New Regex(pattern, RegexOptions.IgnoreCase), replacement)
    End Function

    ''' <summary>
    ''' Splits a batch into SQLite statements. Text inside quotes and brackets is kept as it is;
    ''' N'...' loses its N; parameter names are lower-cased so that they match without case;
    ''' IDENT_CURRENT('T') reads the last identity issued for T; TOP n becomes LIMIT n.
    ''' </summary>
    Public Shared Function Translate(ByVal sql As String) As List(Of String)
        ' A table that has had no insert yet has no sqlite_sequence row, so this gives NULL where
        ' SQL Server gives the seed.
        sql = Regex.Replace(sql, "\bIDENT_CURRENT\s*\(\s*'([^']*)'\s*\)", "(SELECT seq FROM sqlite_sequence WHERE name = '$1' COLLATE NOCASE)", RegexOptions.IgnoreCase)
        Dim statements As New List(Of String)
        Dim current As New StringBuilder
        Dim code As New StringBuilder
        Dim i As Integer = 0
        While i <= sql.Length
            Dim c As Char = If(i < sql.Length, sql(i), ";"c)
            If c = "-"c AndAlso i + 1 < sql.Length AndAlso sql(i + 1) = "-"c Then
                ' A line comment is dropped.
                Dim lineEnd As Integer = sql.IndexOf(vbLf, i)
                i = If(lineEnd < 0, sql.Length, lineEnd)
            ElseIf c = "'"c OrElse c = "["c OrElse c = ";"c Then
                Dim codeText As String = code.ToString()
                If c = "'"c AndAlso Regex.IsMatch(codeText, "(^|[^\w])N$", RegexOptions.IgnoreCase) Then codeText = codeText.Substring(0, codeText.Length - 1)
                current.Append(TranslateCode(codeText))
                code.Clear()
                If c = ";"c Then
                    Dim statement As String = current.ToString()
                    Dim top As Match = Regex.Match(statement, "\bTOP\s*\(?\s*(\d+)\s*\)?", RegexOptions.IgnoreCase)
                    If top.Success Then statement = statement.Remove(top.Index, top.Length) & " LIMIT " & top.Groups(1).Value
                    If statement.Trim() <> "" Then statements.Add(statement)
                    current.Clear()
                    i += 1
                Else
                    Dim close As Char = If(c = "'"c, "'"c, "]"c)
                    Dim j As Integer = i + 1
                    Do While j < sql.Length
                        If sql(j) = close Then
                            If close = "'"c AndAlso j + 1 < sql.Length AndAlso sql(j + 1) = "'"c Then
                                j += 1
                            Else
                                Exit Do
                            End If
                        End If
                        j += 1
                    Loop
                    j = Math.Min(j, sql.Length - 1)
                    current.Append(sql, i, j - i + 1)
                    i = j + 1
                End If
            Else
                code.Append(c)
                i += 1
            End If
        End While
        Return statements
    End Function

    Private Shared Function TranslateCode(ByVal code As String) As String
        For Each r As KeyValuePair(Of Regex, String) In CodeRules
            code = r.Key.Replace(code, r.Value)
        Next
        Return Regex.Replace(code, "@(\w+)", Function(m) "@" & m.Groups(1).Value.ToLowerInvariant())
    End Function

    Private Shared Function StripLiterals(ByVal statement As String) As String
        Return Regex.Replace(statement, "'([^']|'')*'|\[[^\]]*\]", "''")
    End Function

#End Region

End Class
