' Writes collateral rows (year, make, VIN, notes per document) to the Collateral table, one INSERT
' per item. StoreCollateral goes through a private single-item routine, while StoreCollaterals
' repeats the same statement text inline. A column change must therefore be made in both strings
' and in the parameter builder.
Imports ConversionStorage.Domain
Imports System.Collections.Generic
Imports System.Data

Namespace DataAccess
Public Class CollateralProvider : Inherits ACollateralProvider

    Public Sub New(ByVal connectionstring As String)
        MyBase.New(connectionstring)
    End Sub

    Private Sub StoreSingleCollateral(ByVal collateral As Collateral)
        ' Year is written in brackets so it is read as a column identifier; its value is bound
        ' from the Yr property in the builder below.
        Me.Insert(Of Integer)("INSERT INTO Collateral (DocID, [Year], Make, VIN, Notes) VALUES (@DocID, @Year, @Make, @VIN, @Notes)", parameters(collateral))
    End Sub

    Public Overrides Sub StoreCollateral(ByVal collateral As Domain.Collateral)
        storeSingleCollateral(collateral)
    End Sub

    Public Overrides Sub StoreCollaterals(ByVal collaterals As System.Collections.Generic.IEnumerable(Of Domain.Collateral))
        For Each c As Collateral In collaterals
            Me.Insert(Of Integer)("INSERT INTO Collateral (DocID, [Year], Make, VIN, Notes) VALUES (@DocID, @Year, @Make, @VIN, @Notes)", parameters(c))
        Next
    End Sub

    Private Function parameters(ByVal collateral As Collateral) As List(Of IDbDataParameter)
        Dim params As New List(Of IDbDataParameter)
        params.Add(New Parameter("@DocID", collateral.DocID))
        params.Add(New Parameter("@Year", collateral.Yr))
        params.Add(New Parameter("@Make", collateral.Make))
        params.Add(New Parameter("@VIN", collateral.VIN))
        params.Add(New Parameter("@Notes", collateral.Notes))
        Return params
    End Function
End Class
End Namespace
