Namespace Domain
    ''' <summary>
    ''' One recorded document (Documents). Text starts empty so that a member the program never sets is stored as empty text.
    ''' </summary>
    Public Class Document

        Public Property Id As Integer
        Public Property DocNum As String = String.Empty
        Public Property DeptID As Integer
        ''' <summary>
        ''' DocDate is nullable so an unknown document date stays Nothing, while RecDateTime below
        ''' is a plain Date and reads as Date.MinValue when never set.
        ''' </summary>
        Public Property DocDate As Date?
        Public Property RecDateTime As Date
        Public Property Pages As Integer
        Public Property CustID As Integer
        Public Property Notes As String = String.Empty
        ''' <summary>
        ''' Consideration and Paid are nullable, so a missing amount stays Nothing instead of
        ''' reading as 0.
        ''' </summary>
        Public Property Consideration As Decimal?
        Public Property UCCDesc As String = String.Empty
        Public Property ReturnTo As String = String.Empty
        Public Property ReturnAddress1 As String = String.Empty
        Public Property ReturnAddress2 As String = String.Empty
        Public Property ReturnCity As String = String.Empty
        Public Property ReturnState As String = String.Empty
        Public Property ReturnZip As String = String.Empty
        Public Property DateReturned As Date?
        Public Property FileNumber As String = String.Empty
        ''' <summary>
        ''' DateCreated and DateModified are plain Date and fall back to Date.MinValue when unset;
        ''' CreatorID and LastModID default to 0.
        ''' </summary>
        Public Property DateCreated As Date
        Public Property CreatorID As Integer
        Public Property DateModified As Date
        Public Property LastModID As Integer
        Public Property ReceiptID As Integer
        Public Property eRecorded As Boolean
        Public Property PrintReturnLabel As Boolean
        Public Property OldDocNumber As String = String.Empty
        Public Property ReceivedFrom As String = String.Empty
        Public Property Paid As Decimal?
        Public Property DateValidated As Date?
        ''' <summary>
        ''' eVendorID is the only nullable id; Id, DeptID, CustID, ReceiptID and the others read as
        ''' 0 when no value is given.
        ''' </summary>
        Public Property eVendorID As Integer?
        Public Property Exempt As Boolean
        Public Property Charged As Boolean
        Public Property ReleasedBy As String = String.Empty
        Public Property TitleNumber As String = String.Empty

    End Class
End Namespace
