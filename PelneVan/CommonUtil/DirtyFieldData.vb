Namespace CommonUtil

    ''' <summary>
    ''' What a source value is to become when it is cleaned.
    ''' </summary>
    Public Enum ConvertedDataType
        [String]
        [Date]
        Numeric
    End Enum

    ''' <summary>
    ''' One raw source value, named by the field of the cleaned result it feeds.
    ''' </summary>
    Public Class DirtyFieldData
        Public Property DataType As ConvertedDataType
        Public Property FieldName As String = String.Empty
        Public Property SingleValue As String = String.Empty
    End Class

    ''' <summary>
    ''' Reads the values of a dirty list by field name for the cleaners. Text is trimmed and a
    ''' missing field reads as empty text; a Date field gives Nothing when its text is empty or no
    ''' date; a Numeric field gives 0 when its text is no number.
    ''' </summary>
    Friend Class DirtyFields

        Private ReadOnly _values As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

        Public Sub New(ByVal fields As List(Of DirtyFieldData))
            For Each field As DirtyFieldData In fields
                _values(field.FieldName) = Trim(field.SingleValue)
            Next
        End Sub

        Public Function Text(ByVal fieldName As String) As String
            Dim value As String = Nothing
            If _values.TryGetValue(fieldName, value) Then Return value
            Return String.Empty
        End Function

        Public Function DateOf(ByVal fieldName As String) As Date?
            Dim value As String = Text(fieldName)
            If IsDate(value) Then Return CDate(value)
            Return Nothing
        End Function

        Public Function Number(ByVal fieldName As String) As Decimal
            Dim value As String = Text(fieldName)
            If IsNumeric(value) Then Return CDec(value)
            Return 0D
        End Function

    End Class

End Namespace
