Namespace Domain
    ''' <summary>
    ''' One user of the destination (Users).
    ''' </summary>
    Public Class User

        ''' <summary>
        ''' Text members start empty, CashDrawerID defaults to 0 and the five flags default to
        ''' False, so a user with only a name set is not Active.
        ''' </summary>
        Public Property UserName As String = String.Empty
        Public Property FullName As String = String.Empty
        Public Property Password As String = String.Empty
        Public Property CashDrawerID As Integer
        Public Property Active As Boolean
        Public Property Internal As Boolean
        Public Property RequireReceiptLogin As Boolean
        Public Property WorkflowEnabled As Boolean
        Public Property LockDeptFilter As Boolean

    End Class
End Namespace
