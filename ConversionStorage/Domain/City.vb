Namespace Domain
    ''' <summary>
    ''' One city (Cities).
    ''' </summary>
    Public Class City

        Public Property CityName As String = String.Empty

    End Class
End Namespace
