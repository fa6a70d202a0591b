Namespace Domain
    ''' <summary>
    ''' The instrument (book and page) a document is recorded under (DocInstruments).
    ''' </summary>
    Public Class DocumentInstrument

        Public Property Id As Integer
        Public Property DocumentId As Integer
        Public Property InstrumentId As Integer
        Public Property Book As String = String.Empty
        Public Property Page As String = String.Empty
        Public Property IsPrimary As Boolean

    End Class
End Namespace
