Namespace Domain
    ''' <summary>
    ''' One piece of collateral named by a document (Collateral). Yr is stored as [Year].
    ''' </summary>
    Public Class Collateral

        Public Property DocID As Integer
        Public Property Yr As Integer
        Public Property Make As String = String.Empty
        Public Property VIN As String = String.Empty
        Public Property Notes As String = String.Empty

    End Class
End Namespace
