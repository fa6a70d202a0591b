Namespace CommonUtil

    Public Class CleanedUpLegal
        Public Property CityName As String
        Public Property SubdivisionName As String
        Public Property Lot As String
        Public Property Block As String
        Public Property Twp As String
        Public Property Rge As String
        Public Property Sec As String
        Public Property Legal As String
        Public Property Notes As String
        Public Property Custom1 As String
        Public Property Custom2 As String
        Public Property Custom3 As String
    End Class

    ''' <summary>
    ''' Cleans one source legal: City and Subdivision become CityName and SubdivisionName. When no
    ''' Legal text is given, the quarter fields become the Legal text, smallest first
    ''' (QtrQtrQtr, QtrQtr, Qtr), as ConvertTRSLegals joins its divisions.
    ''' </summary>
    Public Class LegalTextCleaner
        Public Shared Function Clean(ByVal fields As List(Of DirtyFieldData)) As CleanedUpLegal
            Dim f As New DirtyFields(fields)
            Dim legal As New CleanedUpLegal
            legal.CityName = f.Text("City")
            legal.SubdivisionName = f.Text("Subdivision")
            legal.Lot = f.Text("Lot")
            legal.Block = f.Text("Block")
            legal.Twp = f.Text("Twp")
            legal.Rge = f.Text("Rge")
            legal.Sec = f.Text("Sec")
            legal.Legal = f.Text("Legal")
            If legal.Legal = String.Empty Then
                legal.Legal = f.Text("QtrQtrQtr") & f.Text("QtrQtr") & f.Text("Qtr")
            End If
            legal.Notes = f.Text("Notes")
            legal.Custom1 = f.Text("Custom1")
            legal.Custom2 = f.Text("Custom2")
            legal.Custom3 = f.Text("Custom3")
            Return legal
        End Function
    End Class

End Namespace
