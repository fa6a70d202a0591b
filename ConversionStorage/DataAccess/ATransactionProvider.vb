' Abstract base for storing transactions in bulk; subclasses implement the store, and the
' constructor always builds the base for the Sql provider.
Imports ConversionStorage.Domain
Imports System.Collections.Generic

Namespace DataAccess
Public MustInherit Class ATransactionProvider : Inherits ADataHelper

    Public MustOverride Sub StoreTransactions(ByVal transactions As IEnumerable(Of Transaction))

    Public Sub New(ByVal connectionstring As String)
        MyBase.New(connectionstring, ProviderType.Sql)
    End Sub

End Class
End Namespace
