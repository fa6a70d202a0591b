' Writes city names to the Cities table, one INSERT per city. StoreCity goes through a private
' single-city routine, while StoreCities repeats the same statement inline.
Imports ConversionStorage.Domain
Imports System.Collections.Generic
Imports System.Data

Namespace DataAccess
Public Class CityProvider : Inherits ACityProvider

    Public Sub New(ByVal connectionString As String)
        MyBase.New(connectionString)
    End Sub

    Public Overrides Sub StoreCities(ByVal cities As IEnumerable(Of City))
        For Each c As City In cities
            Me.Insert(Of Integer)(" INSERT INTO Cities (CityName) VALUES (@CityName)", parameters(c))
        Next
    End Sub

    Private Sub StoreSingleCity(ByVal city As City)
        Me.Insert(Of Integer)(" INSERT INTO Cities (CityName) VALUES (@CityName)", parameters(city))
    End Sub

    Public Overrides Sub StoreCity(ByVal city As City)
        storeSingleCity(city)
    End Sub

    ''' <summary>
    ''' Only CityName is bound, so this single placeholder is all that ties a City to its row.
    ''' </summary>
    Private Function parameters(ByVal city As City) As List(Of IDbDataParameter)
        Dim params As New List(Of IDbDataParameter)
        params.Add(New Parameter("@CityName", city.CityName))
        Return params
    End Function
End Class
End Namespace
