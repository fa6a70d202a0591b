Namespace Domain
    ''' <summary>
    ''' One subdivision (Subdivisions). Name and Code are stored as SubdivisionName and SubCode.
    ''' </summary>
    Public Class Subdivision

        Public Property Name As String = String.Empty
        Public Property Code As String = String.Empty
        Public Property CityID As Integer?
        Public Property Description As String = String.Empty
        Public Property Twp As String = String.Empty
        Public Property Rge As String = String.Empty
        Public Property Sec As String = String.Empty
        Public Property Condo As Boolean
        Public Property JurisdictionID As Integer?

    End Class
End Namespace
