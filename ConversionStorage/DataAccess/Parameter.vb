' Plain holder that implements IDbDataParameter, so code in this assembly can build parameter
' lists for ADataHelper's query and write methods without touching a provider type. The three
' Friend constructors set a name together with a DbType, a value, or both. When ADataHelper turns
' these objects into SqlParameters it reads back only ParameterName and Value, so those two are
' the only settings that reach the database.
Namespace DataAccess

    Public Class Parameter
        Implements IDbDataParameter

        ''' <summary>
        ''' Defaults for anything a constructor leaves unset: no name, a Nothing value and zero for
        ''' the numeric settings.
        ''' </summary>
        Private _name As String = String.Empty
        Private _value As Object = Nothing
        ''' <summary>
        ''' Has no initialiser, so the name-and-value constructor leaves it at the enum's zero
        ''' value, DbType.AnsiString.
        ''' </summary>
        Private _type As DbType
        Private _size As Integer = 0
        Private _scale As Byte = 0
        Private _precision As Byte = 0
        Private _sourceVersion As DataRowVersion = 0
        Private _sourceColumn As String = String.Empty
        Private _isNullable As Boolean = False

#Region "Name and Type"
        ''' <summary>
        ''' Stored as given, with no conversion. AddWithValue later infers the SQL type from this
        ''' object's .NET type.
        ''' </summary>
        Public Property Value() As Object Implements IDataParameter.Value
            Get
                Return _value
            End Get
            Set(ByVal value As Object)
                _value = value
            End Set
        End Property

        ''' <summary>
        ''' Kept for callers, but not read when ADataHelper builds its SqlCommand.
        ''' </summary>
        Public Property DbType() As System.Data.DbType Implements IDataParameter.DbType
            Get
                Return _type
            End Get
            Set(ByVal value As System.Data.DbType)
                _type = value
            End Set
        End Property

        Public Property ParameterName() As String Implements IDataParameter.ParameterName
            Get
                Return _name
            End Get
            Set(ByVal value As String)
                _name = value
            End Set
        End Property

        ''' <param name="name">Name of the Parameter</param>
        ''' <param name="type">Type of the Parameter</param>
        Friend Sub New(ByVal name As String, ByVal type As DbType)
            ' With this constructor Value stays Nothing until it is assigned through the Value
            ' property.
            _name = name
            _type = type

        End Sub

        ''' <summary>
        ''' Creates a New Instance of a Parameter
        ''' </summary>
        ''' <param name="name">Name of the Parameter</param>
        ''' <param name="type">Type of the Parameter</param>
        ''' <param name="value">Value of the Parameter</param>
        ''' <remarks>This Creates a New Instance of Parameter with a Name, Type and Value</remarks>
        Friend Sub New(ByVal name As String, ByVal type As DbType, ByVal value As Object)
            _name = name
            _type = type
            _value = value
        End Sub

        ''' <summary>
        ''' Creates a New Instance of a Parameter
        ''' </summary>
        ''' <param name="name">Name of the Parameter</param>
        ''' <param name="value">Value of the Parameter</param>
        ''' <remarks>This Creates a New Instance of Parameter with a Name and Value</remarks>
        Friend Sub New(ByVal name As String, ByVal value As Object)
            ' DbType keeps its zero default here. That has no effect on the command, whose
            ' parameter type comes from the value.
            _name = name
            _value = value
        End Sub


#End Region

#Region "Direction"
        Public Property Direction() As ParameterDirection Implements IDataParameter.Direction
            Get
                If _direction > 0 Then
                    Return _direction
                End If
                Throw New NotImplementedException
            End Get
            Set(ByVal value As ParameterDirection)
                _direction = value
            End Set
        End Property
        Dim _direction As ParameterDirection = 0
#End Region

#Region "Misc"
        Public ReadOnly Property IsNullable() As Boolean Implements IDataParameter.IsNullable
            Get
                Throw New NotImplementedException
            End Get
        End Property

        Public Property SourceColumn() As String Implements IDataParameter.SourceColumn
            Get
                If Not String.IsNullOrEmpty(_sourceColumn) Then
                    Return _sourceColumn
                End If
                Throw New NotImplementedException
            End Get
            Set(ByVal value As String)
                _sourceColumn = value
            End Set
        End Property

        Public Property SourceVersion() As System.Data.DataRowVersion Implements IDataParameter.SourceVersion
            Get
                If _sourceVersion > 0 Then
                    Return _sourceVersion
                Else
                    Throw New NotImplementedException
                End If
            End Get
            Set(ByVal value As System.Data.DataRowVersion)
                _sourceVersion = value
            End Set
        End Property

#Region "Precision, Scale and Size"
        Public Property Precision() As Byte Implements IDbDataParameter.Precision
            Get
                If _precision = 0 Then Throw New NotImplementedException
                Return _precision
            End Get
            Set(ByVal value As Byte)
                _precision = value
            End Set
        End Property

        Public Property Scale() As Byte Implements IDbDataParameter.Scale
            Get
                If _scale = 0 Then : Else
                    Return _scale
                End If
            End Get
            Set(ByVal value As Byte)
                _scale = value
            End Set
        End Property

        Public Property Size() As Integer Implements IDbDataParameter.Size
            Get
                If _size < 0 Then Throw New NotImplementedException
                Return _size
            End Get
            Set(ByVal value As Integer)
                Throw New NotImplementedException
            End Set
        End Property

#End Region
#End Region

    End Class

End Namespace
