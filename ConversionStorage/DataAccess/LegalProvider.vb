' Writes legal-description records into the Legals table through the Insert helper, with one
' INSERT statement per record. StoreLegal and StoreLegals both get their parameter lists from
' parameters. That function copies each field of a Legal and turns placeholder values (a zero
' LegalCompare, or a Page or AbstractNumber that is not positive) into database NULLs. The
' connection string is passed to the base class at construction, and this class never reads back
' or updates a row.
Imports ConversionStorage.Domain
Imports System.Collections.Generic

Namespace DataAccess

    Public Class LegalProvider
        Inherits ALegalProvider

#Region " Methods "

        Public Sub New(ByVal connectionstring As String)
            MyBase.New(connectionstring)
        End Sub

        ''' <summary>
        ''' Runs the INSERT for a single legal. StoreLegals repeats the same column and placeholder
        ''' list inline, so any column change must be made in both statements.
        ''' </summary>
        Private Sub StoreSingleLegal(ByVal legal As Domain.Legal)
            Insert(Of Integer)("INSERT INTO Legals (DocID, CityID, SubdivisionID, Block, Lot, Twp, Rge, Sec, Legal, LegalCompare, Notes, Custom1, Custom2, Custom3, SurveyName, Sort, Page, AbstractNumber) VALUES " & _
                   "(@DocID, @CityID, @SubdivisionID, @Block, @Lot, @Twp, @Rge, @Sec, @Legal, @LegalCompare, @Notes, @Custom1, @Custom2, @Custom3, @SurveyName, @Sort, @Page, @AbstractNumber)", parameters(legal))
        End Sub

        Public Overrides Sub StoreLegal(ByVal legal As Domain.Legal)
            StoreSingleLegal(legal)
        End Sub

        ''' <summary>
        ''' Each item gets its own Insert call, in enumeration order. An empty sequence inserts
        ''' nothing, and a Nothing sequence throws when For Each starts.
        ''' </summary>
        Public Overrides Sub StoreLegals(ByVal legals As System.Collections.Generic.IEnumerable(Of Domain.Legal))
            For Each legal As Legal In legals
                Insert(Of Integer)("INSERT INTO Legals (DocID,CityID, SubdivisionID, Block, Lot, Twp, Rge, Sec, Legal, LegalCompare, Notes, Custom1, Custom2, Custom3, SurveyName, Sort, Page, AbstractNumber) VALUES " & _
                       "(@DocID, @CityID, @SubdivisionID, @Block, @Lot, @Twp, @Rge, @Sec, @Legal, @LegalCompare, @Notes, @Custom1, @Custom2, @Custom3, @SurveyName, @Sort, @Page, @AbstractNumber)", parameters(legal))
            Next
        End Sub

        Private Function parameters(ByVal legal As Domain.Legal) As System.Collections.Generic.List(Of IDbDataParameter)
            Dim pars As New List(Of IDbDataParameter)
            pars.Add(New Parameter("@DocID", legal.DocID))
            pars.Add(New Parameter("@SubdivisionID", legal.SubdivisionID))
            pars.Add(New Parameter("@CityID", legal.CityID))
            pars.Add(New Parameter("@Block", legal.Block))
            pars.Add(New Parameter("@Lot", legal.Lot))
            pars.Add(New Parameter("@Twp", legal.Twp))
            pars.Add(New Parameter("@Rge", legal.Rge))
            pars.Add(New Parameter("@Sec", legal.Sec))
            ' @Sort is filled from LegalSort.
            pars.Add(New Parameter("@Legal", legal.Legal))
            ' A LegalCompare of 0 means there is no comparison value, so it is sent as
            ' SqlInt64.Null. Any other value, including a negative one, is stored as it is.
            pars.Add(New Parameter("@LegalCompare", If(legal.LegalCompare <> 0, legal.LegalCompare, System.Data.SqlTypes.SqlInt64.Null)))
            pars.Add(New Parameter("@Notes", legal.Notes))
            pars.Add(New Parameter("@Custom1", legal.Custom1))
            pars.Add(New Parameter("@Custom2", legal.Custom2))
            pars.Add(New Parameter("@Custom3", legal.Custom3))
            pars.Add(New Parameter("@SurveyName", legal.SurveyName))
            pars.Add(New Parameter("@Sort", legal.LegalSort))
            ' Page and AbstractNumber keep only positive numbers. For example, a Page of 0 or -3
            ' becomes SqlInt32.Null, while 14 is stored as 14.
            pars.Add(New Parameter("@Page", If(legal.Page.Value <= 0, System.Data.SqlTypes.SqlInt32.Null, legal.Page.Value)))
            pars.Add(New Parameter("@AbstractNumber", If(legal.AbstractNumber.Value <= 0, System.Data.SqlTypes.SqlInt32.Null, legal.AbstractNumber.Value)))

            Return pars
        End Function

#End Region

    End Class

End Namespace
