Namespace Global.DocuPro.LegalUtil

    ''' <summary>
    ''' Legal helpers; ConvertTRSLegals creates one before it computes a LegalCompare value.
    ''' </summary>
    Public Class Util
    End Class

    ''' <summary>
    ''' How finely a section is divided. Pattern1 divides it into 8 x 8 equal parts.
    ''' </summary>
    Public Enum ResolutionModes
        Pattern1
    End Enum

    ''' <summary>
    ''' The parts of a section that a legal covers. Part n lies in row n \ 8 from the north and
    ''' column n Mod 8 from the west.
    ''' </summary>
    Public Class LegalPattern

        Private ReadOnly _parts(63) As Boolean

        Friend Sub Mark(ByVal top As Integer, ByVal left As Integer, ByVal height As Integer, ByVal width As Integer)
            For row As Integer = top To top + height - 1
                For col As Integer = left To left + width - 1
                    _parts(row * 8 + col) = True
                Next
            Next
        End Sub

        ''' <summary>
        ''' Packs the 64 parts into one Int64, part n in bit n. No part marked gives 0.
        ''' </summary>
        Public Function ToInt64() As Long
            Dim value As Long = 0
            For n As Integer = 0 To 63
                If _parts(n) Then value = value Or (1L << n)
            Next
            Return value
        End Function

    End Class

    ''' <summary>
    ''' Reads the aliquot text of a legal, smallest part first as ConvertTRSLegals joins it
    ''' ("NWSE" is the NW quarter of the SE quarter): quarters NE, NW, SE, SW and halves N2, S2, E2,
    ''' W2, up to three levels. Empty text, or text that does not read this way, marks nothing.
    ''' </summary>
    Public Class PatternProvider

        Private ReadOnly _mode As ResolutionModes

        Public Sub New(ByVal mode As ResolutionModes)
            _mode = mode
        End Sub

        Public Function GetPattern(ByVal legal As String) As LegalPattern
            Dim pattern As New LegalPattern
            Dim text As String = UCase(Replace(If(legal, ""), " ", ""))
            If text.Length = 0 OrElse text.Length Mod 2 <> 0 OrElse text.Length > 6 Then Return pattern

            Dim top As Integer = 0, left As Integer = 0, height As Integer = 8, width As Integer = 8
            ' The largest part comes last in the text, so the parts are applied from the end.
            For i As Integer = text.Length - 2 To 0 Step -2
                Select Case text.Substring(i, 2)
                    Case "NE" : height \= 2 : width \= 2 : left += width
                    Case "NW" : height \= 2 : width \= 2
                    Case "SE" : height \= 2 : width \= 2 : top += height : left += width
                    Case "SW" : height \= 2 : width \= 2 : top += height
                    Case "N2" : height \= 2
                    Case "S2" : height \= 2 : top += height
                    Case "E2" : width \= 2 : left += width
                    Case "W2" : width \= 2
                    Case Else : Return pattern
                End Select
            Next
            pattern.Mark(top, left, height, width)
            Return pattern
        End Function

    End Class

End Namespace
