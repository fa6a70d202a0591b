' Writes assessor numbers to the AssessorNumbers table, one INSERT per item through the inherited
' Insert helper. The bulk method walks the sequence in order and builds a fresh parameter list for
' each item, so no parameter objects are shared between rows.
Imports ConversionStorage.Domain
Imports System.Collections.Generic
Imports System.Data


Namespace DataAccess
Public Class AssessorNumberProvider : Inherits AAssessorNumberProvider

    Public Sub New(ByVal connectionstring As String)
        MyBase.New(connectionstring)
    End Sub

    Public Overrides Sub StoreAssessorNumbers(ByVal assessornumbers As IEnumerable(Of AssessorNumber))
        ' An empty sequence issues no statements; if one item fails, the loop stops and the
        ' earlier items have already been passed to Insert.
        For Each a As AssessorNumber In assessornumbers
            Me.Insert(Of Integer)("INSERT INTO AssessorNumbers (DocID, AssessorNumber, FromReceipt) VALUES (@DocID, @AssessorNumber, @FromReceipt)", parameters(a))
        Next
    End Sub

    ''' <summary>
    ''' Parameter names must match the placeholders in the INSERT text. The assessor value comes
    ''' from its Number.
    ''' </summary>
    Private Function parameters(ByVal assessorNumber As AssessorNumber) As List(Of IDbDataParameter)
        Dim params As New List(Of IDbDataParameter)
        params.Add(New Parameter("@DocID", assessorNumber.DocID))
        params.Add(New Parameter("@AssessorNumber", assessorNumber.Number))
        params.Add(New Parameter("@FromReceipt", assessorNumber.FromReceipt))
        Return params
    End Function
End Class
End Namespace
