' Base class for the storage providers. It keeps one shared SQL Server connection string and runs
' raw SQL against it through a set of query helpers. The constructor fills the shared field,
' either straight from a SQL connection string or by translating an OLE DB one. Each later query
' builds a new SqlConnection from that field's string, opens it, runs one command and disposes it.
' Rows come back through a caller-supplied GetObjectFromReader delegate, or without one as the
' first column cast to T. Each failing query goes through recordDataError and is rethrown
' unchanged.
#Region " Imports "

Imports System.Data.Common
Imports System.Data.SqlClient
Imports System.Data.OleDb

#End Region

Namespace DataAccess

    Public MustInherit Class ADataHelper

        ''' <summary>
        ''' One field is shared by every instance of every subclass. Each constructor call
        ''' overwrites it, so all providers use the connection string of the most recently
        ''' constructed helper. The query helpers only read its ConnectionString and never use its
        ''' open state.
        ''' </summary>
        Private Shared _connection As SqlConnection

        Protected Sub New(ByVal connectionString As String, ByVal type As ProviderType)

            ' Any type other than Sql or OleDb leaves the shared field as it was. That is Nothing
            ' if no helper was built before, and then every query throws NullReferenceException
            ' when it reads the connection string.
            If type = ProviderType.Sql Then
                _connection = New SqlConnection(connectionString)
            ElseIf type = ProviderType.OleDb Then
                _connection = getConnection(connectionString)
            End If

        End Sub

        ''' <summary>
        ''' Each read replaces the shared field with a new connection and opens it; a failure to
        ''' open is thrown to the caller. The previous instance is not closed here, so each caller
        ''' owns the connection it gets and must close it.
        ''' </summary>
        Protected Friend Shared ReadOnly Property Connection() As SqlConnection
            Get
                Try
                    _connection = New SqlConnection(_connection.ConnectionString)
                    _connection.Open()
                Catch ex As Exception
                    Throw
                End Try

                Return _connection
            End Get
        End Property

        ''' <summary>
        ''' Turns an OLE DB connection string into a SQL Server one. Only the data source and the
        ''' database name carry over, and Windows integrated security replaces any credentials in
        ''' the OLE DB string. Example: Data Source=srv with Initial Catalog=db becomes a SqlClient
        ''' string for server srv, catalog db, Integrated Security=True. The OleDbConnection is only
        ''' used to parse the string and is never opened.
        ''' </summary>
        Private Shared Function getConnection(ByVal connection As String) As SqlConnection

            Dim con As OleDbConnection = New OleDbConnection(connection)
            Dim sqlCon As SqlConnectionStringBuilder = New SqlConnectionStringBuilder()
            sqlCon.DataSource = con.DataSource
            sqlCon.IntegratedSecurity = True
            sqlCon.InitialCatalog = con.Database

            Return New SqlConnection(sqlCon.ConnectionString)

        End Function


#Region "Reader"
        ''' <summary>
        ''' The reader overloads take a column ordinal. A NULL column gives String.Empty. If the
        ''' reader rejects the column, for example because it is not text, the error is rewrapped
        ''' with the column's name, so a failure inside a mapping delegate points at the column that
        ''' caused it.
        ''' </summary>
        Protected Function GetString(ByRef reader As IDataReader, ByVal index As Integer) As String
            Try
                If reader.IsDBNull(index) Then Return String.Empty
                Return reader.GetString(index)
            Catch ex As Exception
                Throw New Exception("A Data Error occurred on Column: " & reader.GetName(index), ex)
            End Try
        End Function


        ''' <summary>
        ''' NULL reads as 0, so a stored 0 and a NULL come back the same.
        ''' </summary>
        Protected Function GetInt(ByRef reader As IDataReader, ByVal index As Integer) As Integer
            Try
                If reader.IsDBNull(index) Then Return 0
                Return reader.GetInt32(index)
            Catch ex As Exception
                Throw New Exception("A Data Error occurred on Column: " & reader.GetName(index), ex)
            End Try
        End Function


        Protected Function GetDecimal(ByRef reader As IDataReader, ByVal index As Integer) As Decimal
            Try
                If reader.IsDBNull(index) Then Return 0D
                Return reader.GetDecimal(index)
            Catch ex As Exception
                Throw New Exception("A Data Error occurred on Column: " & reader.GetName(index), ex)
            End Try
        End Function


        ''' <summary>
        ''' Behaves exactly like GetDecimal: NULL yields 0D, not Nothing.
        ''' </summary>
        Protected Function GetNullableDecimal(ByRef reader As IDataReader, ByVal index As Integer) As Decimal
            Try
                If reader.IsDBNull(index) Then Return 0D
                Return reader.GetDecimal(index)
            Catch ex As Exception
                Throw New Exception("A Data Error occurred on Column: " & reader.GetName(index), ex)
            End Try

        End Function


        Protected Function GetBoolean(ByRef reader As IDataReader, ByVal index As Integer) As Boolean
            Try
                If reader.IsDBNull(index) Then Return False
                Return reader.GetBoolean(index)
            Catch ex As Exception
                Throw New Exception("A Data Error occurred on Column: " & reader.GetName(index), ex)
            End Try
        End Function


        ''' <summary>
        ''' Behaves exactly like GetBoolean: NULL yields False.
        ''' </summary>
        Protected Function GetNullableBoolean(ByRef reader As IDataReader, ByVal index As Integer) As Boolean
            Try
                If reader.IsDBNull(index) Then Return False
                Return reader.GetBoolean(index)
            Catch ex As Exception
                Throw New Exception("A Data Error occurred on Column: " & reader.GetName(index), ex)
            End Try
        End Function


        Protected Function GetDate(ByRef reader As IDataReader, ByVal index As Integer) As Date
            Try
                ' NULL becomes Date.MinValue. GetNullableDate is the variant that returns Nothing,
                ' so callers can tell an empty date from a real one.
                If reader.IsDBNull(index) Then Return Date.MinValue
                Return reader.GetDateTime(index)
            Catch ex As Exception
                Throw New Exception("A Data Error occurred on Column: " & reader.GetName(index), ex)
            End Try
        End Function


        Protected Function GetNullableDate(ByRef reader As IDataReader, ByVal index As Integer) As Date?
            Try
                If reader.IsDBNull(index) Then Return Nothing
                Return reader.GetDateTime(index)
            Catch ex As Exception
                Throw New Exception("A Data Error occurred on Column: " & reader.GetName(index), ex)
            End Try
        End Function
#End Region

#Region "Prepared Object"
        ''' <summary>
        ''' The object overloads work on a value already taken out of a row. DBNull gives the same
        ''' defaults as the reader versions.
        ''' </summary>
        Protected Function GetString(ByRef item As Object) As String
            Try
                If IsDBNull(item) Then Return String.Empty
                Return item.ToString
            Catch ex As Exception
                Throw New Exception("A Data Error occurred on item: " & item.ToString, ex)
            End Try
        End Function

        Protected Function GetInt(ByRef item As Object) As Integer
            Try
                If IsDBNull(item) Then Return 0
                ' Relies on VB's implicit conversion from Object: 42 or "42" both give 42, Nothing
                ' gives 0, and "abc" throws InvalidCastException into the catch.
                Return item
            Catch ex As Exception
                Throw New Exception("A Data Error occurred on item: " & item.ToString, ex)
            End Try
        End Function

        Protected Function GetBoolean(ByRef item As Object) As Boolean
            Try
                If IsDBNull(item) Then Return False
                ' Implicit conversion again: a nonzero number gives True, 0 gives False, and a
                ' value that cannot convert lands in the catch.
                Return item
            Catch ex As Exception
                Throw New Exception("A Data Error occurred on item: " & item.ToString, ex)
            End Try
        End Function
#End Region

#Region "Enum"

        ''' <summary>
        ''' Reads the column as text and parses it into enum T. A NULL column parses as "0", which
        ''' gives the enum's zero value. A numeric column holding 2 becomes "2" and maps to the
        ''' value 2 even if no member is defined for it; a text column must hold a member name.
        ''' Enum.Parse runs outside the Try, so a parse failure surfaces as its own exception,
        ''' without the column name.
        ''' </summary>
        Protected Function GetEnum(Of T)(ByRef reader As IDataReader, ByVal index As Integer) As T
            Dim value As String = "0"

            Try
                If Not reader.IsDBNull(index) Then
                    value = reader.GetValue(index).ToString
                End If
            Catch ex As Exception
                Throw New Exception("A Data Error occurred while converting " & reader.GetName(index), ex)
            End Try

            Return [Enum].Parse(GetType(T), value)

        End Function

#End Region

#Region "Raw SQL Query"
#Region "GetList(Of T)"
        ''' <summary>
        ''' Mapping callback, called once per row while the reader is positioned on that row. It
        ''' must read everything it needs before returning, because the reader is disposed when the
        ''' query ends.
        ''' </summary>
        Protected Delegate Function GetObjectFromReader(Of T)(ByVal reader As IDataReader) As T

        Protected Overloads Function GetList(Of T)(ByVal query As String, ByVal objectCreator As GetObjectFromReader(Of T), ByVal listOfParameters As List(Of IDbDataParameter)) As IEnumerable(Of T)
            Return getListOfItems(Of T)(query, objectCreator, listOfParameters)
        End Function

        ''' <summary>
        ''' The cast back to List(Of T) succeeds because getListOfItems always builds and returns a
        ''' List(Of T).
        ''' </summary>
        Protected Overloads Function GetList(Of T)(ByVal query As String, ByVal objectCreator As GetObjectFromReader(Of T)) As List(Of T)
            Return CType(getListOfItems(Of T)(query, objectCreator, Nothing), List(Of T))
        End Function

        Protected Overloads Function GetList(Of T)(ByVal query As String, ByVal objectCreator As GetObjectFromReader(Of T), ByVal parameter As IDbDataParameter) As IEnumerable(Of T)
            Dim list As New List(Of IDbDataParameter)
            list.Add(parameter)
            Return getListOfItems(Of T)(query, objectCreator, list)
        End Function

        ''' <summary>
        ''' With no creator, each row contributes its first column cast to T.
        ''' </summary>
        Protected Overloads Function GetList(Of T)(ByVal query As String) As IEnumerable(Of T)
            Return getListOfItems(Of T)(query, Nothing, Nothing)
        End Function

        ''' <summary>
        ''' Opens a new connection, runs the query and reads every row into memory before the
        ''' connection closes, so the returned list holds no reader or connection. With no rows the
        ''' list is empty, never Nothing.
        ''' </summary>
        Private Function getListOfItems(Of T)(ByVal query As String, ByVal objectCreator As GetObjectFromReader(Of T), ByVal listOfParameters As List(Of IDbDataParameter)) As IEnumerable(Of T)

            Dim list As List(Of T) = New List(Of T)

            Try

                Using connection As IDbConnection = createBaseConnection()
                    Using command As DbCommand = createBaseCommand(query, listOfParameters, connection)
                        connection.Open()

                        Using reader As IDataReader = command.ExecuteReader
                            While reader.Read
                                If (Not objectCreator Is Nothing) Then
                                    list.Add(objectCreator.Invoke(reader))
                                Else
                                    ' First-column mode skips NULL values, so the list can be
                                    ' shorter than the number of rows returned.
                                    If (Not IsDBNull(reader(0))) Then
                                        list.Add(CType(reader(0), T))
                                    End If
                                End If
                            End While
                        End Using
                    End Using
                End Using

            Catch ex As Exception
                recordDataError(ex)
                Throw
            End Try

            Return list

        End Function
#End Region

#Region "GetSingleItemQuery(Of T)"
        Protected Overloads Function GetSingleItemQuery(Of T)(ByVal query As String, ByVal objectCreator As GetObjectFromReader(Of T), ByVal parameters As List(Of IDbDataParameter)) As T
            Return getSingleRowQuery(Of T)(query, objectCreator, parameters)
        End Function

        Protected Overloads Function GetSingleItemQuery(Of T)(ByVal query As String, ByVal objectCreator As GetObjectFromReader(Of T), ByVal parameter As IDbDataParameter) As T
            Dim list As List(Of IDbDataParameter) = New List(Of IDbDataParameter)
            list.Add(parameter)
            Return getSingleRowQuery(Of T)(query, objectCreator, list)
        End Function

        Protected Overloads Function GetSingleItemQuery(Of T)(ByVal query As String, ByVal objectCreator As GetObjectFromReader(Of T)) As T
            Return getSingleRowQuery(Of T)(query, objectCreator, Nothing)
        End Function

        Protected Overloads Function GetSingleItemQuery(Of T)(ByVal query As String, ByVal parameters As List(Of IDbDataParameter)) As T
            Return getSingleRowQuery(Of T)(query, Nothing, parameters)
        End Function

        Protected Overloads Function GetSingleItemQuery(Of T)(ByVal query As String, ByVal parameter As IDbDataParameter) As T
            Dim list As List(Of IDbDataParameter) = New List(Of IDbDataParameter)
            list.Add(parameter)
            Return getSingleRowQuery(Of T)(query, Nothing, list)
        End Function

        Protected Overloads Function GetSingleItemQuery(Of T)(ByVal query As String) As T
            Return getSingleRowQuery(Of T)(query, Nothing, Nothing)
        End Function


        ''' <summary>
        ''' Reads at most the first row and ignores the rest. With no row, value is never assigned,
        ''' so the method returns the default of T (0 for Integer, Nothing for reference types).
        ''' </summary>
        Private Function getSingleRowQuery(Of T)(ByVal query As String, ByVal objectCreator As GetObjectFromReader(Of T), ByVal listOfParameters As List(Of IDbDataParameter)) As T

            Dim value As T

            Try
                Using connection As IDbConnection = createBaseConnection()
                    Using command As DbCommand = createBaseCommand(query, listOfParameters, connection)
                        connection.Open()

                        Using reader As IDataReader = command.ExecuteReader
                            If reader.Read Then
                                If (Not objectCreator Is Nothing) Then
                                    value = objectCreator.Invoke(reader)
                                Else
                                    ' Unlike the list path, NULL is not skipped here: a NULL first
                                    ' column reaches CType as DBNull.Value.
                                    value = CType(reader.GetValue(0), T)
                                End If
                            End If
                        End Using
                    End Using
                End Using

            Catch ex As Exception
                recordDataError(ex)
                Throw
            End Try

            Return value

        End Function
#End Region

#Region "GetDataTable"
        ''' <summary>
        ''' Declared without As, so it returns Object; callers cast the result to DataTable.
        ''' </summary>
        Protected Function GetDataTable(ByVal query As String)
            Return getSingleDataTable(query, Nothing)

        End Function

        ''' <summary>
        ''' Fills a new DataTable with the rows and columns the query returns. Any exception is
        ''' passed to recordDataError and rethrown.
        ''' </summary>
        Private Function getSingleDataTable(ByVal query As String, ByVal listOfParameters As List(Of IDbDataParameter)) As DataTable

            Dim data As DataTable

            Try
                data = New DataTable

                Using connection As IDbConnection = createBaseConnection()
                    ' The adapter carries its own connection, built from the shared connection
                    ' string, and DbDataAdapter.Fill opens and closes that connection itself.
                    Using adapter As DbDataAdapter = createBaseAdapter(query)
                        connection.Open()
                        adapter.Fill(data)
                    End Using
                End Using

            Catch ex As Exception
                recordDataError(ex)
                Throw
            End Try
            Return data

        End Function

        Private Function createBaseAdapter(ByVal commandText As String)
            Dim adapter As DbDataAdapter = New SqlDataAdapter(commandText, _connection.ConnectionString)

            Return adapter
        End Function


#End Region

#End Region

#Region "Execute Scalar"
        ''' <summary>
        ''' The scalar overloads return the first column of the first row, converted with CType. No
        ''' rows gives Nothing, which becomes T's default. A NULL value arrives as DBNull.Value and
        ''' cannot be converted to a value type such as Integer.
        ''' </summary>
        Protected Overloads Function GetScalarItemQuery(Of T)(ByVal query As String) As T
            Return CType(executeScalar(query, Nothing), T)
        End Function

        Protected Overloads Function GetScalarItemQuery(Of T)(ByVal query As String, ByVal parameter As IDbDataParameter) As T
            Dim list As List(Of IDbDataParameter) = New List(Of IDbDataParameter)
            list.Add(parameter)
            Return CType(executeScalar(query, list), T)
        End Function

        Protected Overloads Function GetScalarItemQuery(Of T)(ByVal query As String, ByVal listOfParameters As List(Of IDbDataParameter)) As T
            Return CType(executeScalar(query, listOfParameters), T)
        End Function

        ''' <summary>
        ''' Common core of the scalar overloads. It returns the raw object so each overload can
        ''' convert it to its own T.
        ''' </summary>
        Private Function executeScalar(ByVal query As String, ByVal listOfParameters As List(Of IDbDataParameter)) As Object
            Dim value As Object = Nothing

            Try
                Using connection As DbConnection = createBaseConnection()
                    Using command As DbCommand = createBaseCommand(query, listOfParameters, connection)
                        connection.Open()
                        value = command.ExecuteScalar
                    End Using
                End Using

            Catch ex As Exception
                recordDataError(ex)
                Throw
            End Try

            Return value

        End Function
#End Region

#Region "Data Method"
        ''' <summary>
        ''' Runs the statement and returns what ExecuteScalar gives (the first column of the first
        ''' row it produces), converted to T implicitly. A statement that produces no row gives T's
        ''' default. The Return inside the Using blocks still disposes the command and the
        ''' connection.
        ''' </summary>
        Protected Function Insert(Of T)(ByVal query As String, ByVal listOfParameters As List(Of IDbDataParameter)) As T

            Try
                Using connection As DbConnection = createBaseConnection()
                    Using command As DbCommand = createBaseCommand(query, listOfParameters, connection)
                        connection.Open()
                        Return command.ExecuteScalar
                    End Using
                End Using
            Catch ex As Exception
                recordDataError(ex)
                Throw
            End Try

        End Function

        ''' <summary>
        ''' Runs the statement through ExecuteNonQuery and discards the affected-row count, so a
        ''' statement that matches no rows raises no error.
        ''' </summary>
        Protected Sub Update(ByVal query As String, ByVal listOfParameters As List(Of IDbDataParameter))

            Try
                Using connection As DbConnection = createBaseConnection()
                    Using command As DbCommand = createBaseCommand(query, listOfParameters, connection)
                        connection.Open()
                        command.ExecuteNonQuery()
                    End Using
                End Using
            Catch ex As Exception
                recordDataError(ex)
                Throw
            End Try
        End Sub

        ''' <summary>
        ''' Runs the same steps as Update.
        ''' </summary>
        Protected Sub Delete(ByVal query As String, ByVal listOfParameters As List(Of IDbDataParameter))

            Try
                Using connection As DbConnection = createBaseConnection()
                    Using command As DbCommand = createBaseCommand(query, listOfParameters, connection)
                        connection.Open()
                        command.ExecuteNonQuery()
                    End Using
                End Using
            Catch ex As Exception
                recordDataError(ex)
                Throw
            End Try

        End Sub

#Region "Create Base Objects"

        ''' <summary>
        ''' Builds a SqlCommand and copies only each parameter's name and value, through
        ''' AddWithValue. DbType, Size, Direction and the other settings on the incoming objects are
        ''' never read, so the SQL type is inferred from the value's .NET type. A Nothing or empty
        ''' list adds no parameters.
        ''' </summary>
        Private Function createBaseCommand(ByVal query As String, ByVal listOfParameters As List(Of IDbDataParameter), ByVal connection As DbConnection) As DbCommand
            Try
                Dim command As SqlCommand = New SqlCommand(query, connection)
                If (Not listOfParameters Is Nothing AndAlso listOfParameters.Count > 0) Then
                    For Each param In listOfParameters
                        command.Parameters.AddWithValue(param.ParameterName, param.Value)
                    Next
                End If

                Return command
            Catch ex As Exception
                Throw
            End Try

        End Function

        ''' <summary>
        ''' Each query gets its own new, unopened connection built from the shared string. The
        ''' caller opens it and disposes it through Using.
        ''' </summary>
        Private Function createBaseConnection() As DbConnection
            Return New SqlConnection(_connection.ConnectionString)
        End Function

#End Region
#End Region

#Region "Record Data Error"
        Private Sub recordDataError(ByVal ex As Exception)
            Try

            Catch iex As Exception
                Throw
            End Try

        End Sub
#End Region

    End Class

End Namespace
