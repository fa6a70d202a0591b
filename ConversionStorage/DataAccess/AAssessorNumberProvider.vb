Namespace DataAccess

    ''' <summary>
    ''' Storage contract for assessor numbers. It always uses the SQL Server connection form.
    ''' </summary>
    Public MustInherit Class AAssessorNumberProvider
        Inherits ADataHelper

        Public Sub New(ByVal connectionstring As String)
            MyBase.New(connectionstring, ProviderType.Sql)
        End Sub

        Public MustOverride Sub StoreAssessorNumbers(ByVal assessornumbers As IEnumerable(Of Domain.AssessorNumber))
    End Class
End Namespace
