' Holds one legal-description record as a plain mutable object: an integer key, an integer DocID,
' subdivision and city integers, a set of free-text string fields, and three nullable numbers.
' Every accessor only stores or returns its backing field, so values pass through unchanged, and
' no setter validates, trims or checks another property. String fields start as String.Empty and
' integer fields start as 0, so a freshly built instance never reads Nothing from them. The three
' nullable properties behave differently: their setters store a value only when it HasValue, so
' they can be filled but never cleared.
Namespace Domain
    Public Class Legal

        ''' <summary>
        ''' _id and _docId have no initializer, so an unset instance reports 0 for both, the same as
        ''' the explicit 0 on _subdivId and _cityID.
        ''' </summary>
        Private _id As Integer
		Public Property LegalID() As Integer
			Get
				Return _id
			End Get
			Set(ByVal value As Integer)
				_id = value
			End Set
		End Property

        Private _docId As Integer
        Public Property DocID() As Integer
            Get
                Return _docId
            End Get
            Set(ByVal value As Integer)
                _docId = value
            End Set
        End Property


        Private _subdivId As Integer = 0
		Public Property SubdivisionID() As Integer
			Get
				Return _subdivId
			End Get
			Set(ByVal value As Integer)
				_subdivId = value
			End Set
		End Property

        ''' <summary>
        ''' Every string field below starts as String.Empty rather than Nothing, so callers can
        ''' concatenate or read Length on a new instance without a null check; assigning Nothing
        ''' through a setter still stores Nothing.
        ''' </summary>
        Private _lot As String = String.Empty
        Public Property Lot() As String
            Get
                Return _lot
            End Get
            Set(ByVal value As String)
                _lot = value
            End Set
        End Property

        Private _block As String = String.Empty
        Public Property Block() As String
            Get
                Return _block
            End Get
            Set(ByVal value As String)
                _block = value
            End Set
        End Property

        Private _twp As String = String.Empty
        Public Property Twp() As String
            Get
                Return _twp
            End Get
            Set(ByVal value As String)
                _twp = value
            End Set
        End Property

        Private _rge As String = String.Empty
        Public Property Rge() As String
            Get
                Return _rge
            End Get
            Set(ByVal value As String)
                _rge = value
            End Set
        End Property

        Private _sec As String = String.Empty
        Public Property Sec() As String
            Get
                Return _sec
            End Get
            Set(ByVal value As String)
                _sec = value
            End Set
        End Property

        Private _legal As String = String.Empty
        Public Property Legal() As String
            Get
                Return _legal
            End Get
            Set(ByVal value As String)
                _legal = value
            End Set
        End Property

        ''' <summary>
        ''' Unset reads as Nothing. Because the setter skips values without HasValue, assigning
        ''' Nothing after 42 leaves LegalCompare at 42, and the only way back to Nothing is a new
        ''' instance.
        ''' </summary>
        Private _legalCompare As Long?
        Public Property LegalCompare() As Long?
            Get
                ' The HasValue branch returns the field and the fallback returns Nothing, so the
                ' getter yields exactly what _legalCompare holds.
                If _legalCompare.HasValue Then
                    Return _legalCompare
                End If
                Return Nothing
            End Get
            Set(ByVal value As Long?)
                If value.HasValue Then
                    _legalCompare = value
                End If
            End Set
        End Property

        Private _notes As String = String.Empty
        Public Property Notes() As String
            Get
                Return _notes
            End Get
            Set(ByVal value As String)
                _notes = value
            End Set
        End Property

        ''' <summary>
        ''' _sort has no initializer and so defaults to 0; the class itself never reads it or orders
        ''' anything by it.
        ''' </summary>
        Private _sort As Integer
        Public Property LegalSort() As Integer
            Get
                Return _sort
            End Get
            Set(ByVal value As Integer)
                _sort = value
            End Set
        End Property

        Private _cityID As Integer = 0
        Public Property CityID() As Integer
            Get
                Return _cityID
            End Get
            Set(ByVal value As Integer)
                _cityID = value
            End Set
        End Property

        Private _custom1 As String = String.Empty
        Public Property Custom1() As String
            Get
                Return _custom1
            End Get
            Set(ByVal value As String)
                _custom1 = value
            End Set
        End Property

        Private _custom2 As String = String.Empty
        Public Property Custom2() As String
            Get
                Return _custom2
            End Get
            Set(ByVal value As String)
                _custom2 = value
            End Set
        End Property

        Private _custom3 As String = String.Empty
        Public Property Custom3() As String
            Get
                Return _custom3
            End Get
            Set(ByVal value As String)
                _custom3 = value
            End Set
        End Property

        Private _surveyName As String = String.Empty
        Public Property SurveyName() As String
            Get
                Return _surveyName
            End Get
            Set(ByVal value As String)
                _surveyName = value
            End Set
        End Property

        ''' <summary>
        ''' Page follows the same one-way rule as LegalCompare: setting 3 and then Nothing leaves
        ''' Page at 3.
        ''' </summary>
        Private _page As Integer?
        Public Property Page() As Integer?
            Get
                If _page.HasValue Then
                    Return _page
                End If
                Return Nothing
            End Get
            Set(ByVal value As Integer?)
                If value.HasValue Then
                    _page = value
                End If
            End Set
        End Property

        ''' <summary>
        ''' AbstractNumber keeps the same rule, so once any number is assigned it stays non-Nothing
        ''' for the life of the object.
        ''' </summary>
        Private _abstractNumber As Integer?
        Public Property AbstractNumber() As Integer?
            Get
                If _abstractNumber.HasValue Then
                    Return _abstractNumber
                End If
                Return Nothing
            End Get
            Set(ByVal value As Integer?)
                If value.HasValue Then
                    _abstractNumber = value
                End If
            End Set
        End Property
    End Class
End Namespace
