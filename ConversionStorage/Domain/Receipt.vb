Namespace Domain
    ''' <summary>
    ''' One receipt (Receipts). Amount is the receipt's total as the program adds it up; it has no column.
    ''' </summary>
    Public Class Receipt

        ''' <summary>
        ''' The ids default to 0 when unset, except eVendorID and ePackageID below, which are
        ''' nullable and stay Nothing until given.
        ''' </summary>
        Public Property ReceiptID As Integer
        Public Property CashDrawerID As Integer
        Public Property ReceiptNumber As String = String.Empty
        Public Property ReceiptType As Integer
        Public Property UserID As Integer
        ''' <summary>
        ''' ReceiptDateTime and CreateDateTime are nullable, so an unknown time stays Nothing rather
        ''' than becoming Date.MinValue.
        ''' </summary>
        Public Property ReceiptDateTime As Date?
        Public Property Memo As String = String.Empty
        Public Property CustomerID As Integer
        ''' <summary>
        ''' The Customer and Return groups are two addresses of the same shape (a name, two address
        ''' lines, city, state and zip), each starting as empty text.
        ''' </summary>
        Public Property CustomerName As String = String.Empty
        Public Property CustomerAdd1 As String = String.Empty
        Public Property CustomerAdd2 As String = String.Empty
        Public Property CustomerCity As String = String.Empty
        Public Property CustomerState As String = String.Empty
        Public Property CustomerZip As String = String.Empty
        Public Property ReturnName As String = String.Empty
        Public Property ReturnAdd1 As String = String.Empty
        Public Property ReturnAdd2 As String = String.Empty
        Public Property ReturnCity As String = String.Empty
        Public Property ReturnState As String = String.Empty
        Public Property ReturnZip As String = String.Empty
        Public Property Void As Boolean
        Public Property Printed As Boolean
        Public Property Changed As Boolean
        Public Property CreateDateTime As Date?
        Public Property eRecorded As Boolean
        Public Property eVendorID As Integer?
        Public Property ePackageID As Integer?
        ''' <summary>
        ''' As a plain Decimal, Amount starts at 0 on each new receipt, so a total added up into it
        ''' begins from zero.
        ''' </summary>
        Public Property Amount As Decimal

    End Class
End Namespace
