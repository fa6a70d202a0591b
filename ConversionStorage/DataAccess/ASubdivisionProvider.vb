' Abstract base for storing subdivisions singly or in bulk; subclasses implement both, and the
' constructor always builds the base for the Sql provider.
Imports ConversionStorage.Domain

Namespace DataAccess
Public MustInherit Class ASubdivisionProvider : Inherits ADataHelper
    Public MustOverride Sub StoreSubdivisions(ByVal subdivs As IEnumerable(Of Subdivision))
    Public MustOverride Sub StoreSubdivision(ByVal subdiv As Subdivision)

    Public Sub New(ByVal connectionstring As String)
        MyBase.New(connectionstring, ProviderType.Sql)
    End Sub
End Class
End Namespace
