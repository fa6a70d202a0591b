' Abstract base for storing users singly or in bulk; subclasses implement both, and the
' constructor always builds the base for the Sql provider type.
Imports ConversionStorage.Domain
Imports System.Collections.Generic

Namespace DataAccess
Public MustInherit Class AUserProvider : Inherits ADataHelper

    Public MustOverride Sub StoreUsers(ByVal users As IEnumerable(Of User))
    Public MustOverride Sub StoreUser(ByVal user As User)

    Public Sub New(ByVal connectionstring As String)
        MyBase.New(connectionstring, ProviderType.Sql)
    End Sub

End Class
End Namespace
