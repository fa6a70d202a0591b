' Holds a party's lookup data in one flat object: an integer ID, the name, the same five address
' fields PartyAddress carries, and a string PartyCode. Unlike PartyAddress, none of the string
' fields is initialized, so each reads Nothing until set and callers must allow for that before
' calling string members. No property transforms or validates its value.
Namespace Domain
    Public Class PartyLookup

        ''' <summary>
        ''' _id has no initializer, so ID reads 0 on a new instance.
        ''' </summary>
        Private _id As Integer
		Public Property ID() As Integer
			Get
				Return _id
			End Get
			Set(ByVal value As Integer)
				_id = value
			End Set
		End Property

        Private _partyName As String
        Public Property PartyName() As String
            Get
                Return _partyName
            End Get
            Set(ByVal value As String)
                _partyName = value
            End Set
        End Property

        ''' <summary>
        ''' These address fields default to Nothing while the matching PartyAddress fields default
        ''' to String.Empty, so values copied between the two types can be either.
        ''' </summary>
        Private _address1 As String
        Public Property Address1() As String
            Get
                Return _address1
            End Get
            Set(ByVal value As String)
                _address1 = value
            End Set
        End Property

        Private _address2 As String
        Public Property Address2() As String
            Get
                Return _address2
            End Get
            Set(ByVal value As String)
                _address2 = value
            End Set
        End Property

        Private _city As String
        Public Property City() As String
            Get
                Return _city
            End Get
            Set(ByVal value As String)
                _city = value
            End Set
        End Property

        Private _state As String
        Public Property State() As String
            Get
                Return _state
            End Get
            Set(ByVal value As String)
                _state = value
            End Set
        End Property

        Private _zip As String
        Public Property Zip() As String
            Get
                Return _zip
            End Get
            Set(ByVal value As String)
                _zip = value
            End Set
        End Property

        ''' <summary>
        ''' PartyCode is stored as given; the class keeps no link between it and ID or PartyName.
        ''' </summary>
        Private _partyCode As String
        Public Property PartyCode() As String
            Get
                Return _partyCode
            End Get
            Set(ByVal value As String)
                _partyCode = value
            End Set
        End Property

    End Class
End Namespace
