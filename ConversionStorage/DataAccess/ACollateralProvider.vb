Namespace DataAccess

    ''' <summary>
    ''' Storage contract for collateral. It always uses the SQL Server connection form.
    ''' </summary>
    Public MustInherit Class ACollateralProvider
        Inherits ADataHelper

        Public Sub New(ByVal connectionstring As String)
            MyBase.New(connectionstring, ProviderType.Sql)
        End Sub

        Public MustOverride Sub StoreCollateral(ByVal collateral As Domain.Collateral)
        Public MustOverride Sub StoreCollaterals(ByVal collaterals As IEnumerable(Of Domain.Collateral))
    End Class
End Namespace
