Namespace Domain
    ''' <summary>
    ''' A parent record that carries the PartyID it belongs to. Unlike MarriageParty, its strings
    ''' start empty rather than Nothing.
    ''' </summary>
    Public Class MarriagePartyParent

        ''' <summary>
        ''' The body is empty and the field initializers run first. A new parent has empty strings,
        ''' Nothing for State and POB, and 0 for ID, PartyID and Type.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' No initializer, so ID reads 0 until assigned.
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

        ''' <summary>
        ''' Plain Integer with no check. It reads 0 until set, so a parent not yet tied to a party
        ''' has PartyID 0.
        ''' </summary>
        Private _partyID As Integer
		Public Property PartyID() As Integer
			Get
				Return _partyID
			End Get
			Set(ByVal value As Integer)
				_partyID = value
			End Set
		End Property

        ''' <summary>
        ''' FullName is held apart from FirstName, MiddleName and LastName and is not built from
        ''' them.
        ''' </summary>
        Private _fullName As String = String.Empty
        Public Property FullName() As String
            Get
                Return _fullName
            End Get
            Set(ByVal value As String)
                _fullName = value
            End Set
        End Property

        ''' <summary>
        ''' Starts as empty text, not Nothing. The setter stores whatever is assigned, including
        ''' Nothing.
        ''' </summary>
        Private _city As String = String.Empty
        Public Property City() As String
            Get
                Return _city
            End Get
            Set(ByVal value As String)
                _city = value
            End Set
        End Property

        ''' <summary>
        ''' Explicitly Nothing at start. The setter ignores Nothing, so State reads Nothing until
        ''' given a number and is never cleared afterward.
        ''' </summary>
        Private _state As Integer? = Nothing
        Public Property State() As Integer?
            Get
                ' Returns the field as it is, so this yields Nothing until a number is assigned.
                ' Instrument's IDs, by contrast, start at 0.
                If _state.HasValue Then
                    Return _state
                End If
                Return Nothing
            End Get
            Set(ByVal value As Integer?)
                ' Example: set State to 4, then assign Nothing. This check skips the write, and
                ' State still reads 4.
                If value.HasValue Then
                    _state = value
                End If
            End Set
        End Property

        ''' <summary>
        ''' POB follows the same rule as State.
        ''' </summary>
        Private _pob As Integer? = Nothing
        Public Property POB() As Integer?
            Get
                If _pob.HasValue Then
                    Return _pob
                End If
                Return Nothing
            End Get
            Set(ByVal value As Integer?)
                ' Same skip as State: once POB holds a number, assigning Nothing keeps it.
                If value.HasValue Then
                    _pob = value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Plain Integer, which reads 0 when unset.
        ''' </summary>
        Private _type As Integer
        Public Property Type() As Integer
            Get
                Return _type
            End Get
            Set(ByVal value As Integer)
                _type = value
            End Set
        End Property

        ''' <summary>
        ''' Location is stored apart from City, State, Address and Zip and is not built from them.
        ''' </summary>
        Private _location As String = String.Empty
        Public Property Location() As String
            Get
                Return _location
            End Get
            Set(ByVal value As String)
                _location = value
            End Set
        End Property

        ''' <summary>
        ''' MaidenName is its own field and is not filled from LastName.
        ''' </summary>
        Private _maidenName As String = String.Empty
        Public Property MaidenName() As String
            Get
                Return _maidenName
            End Get
            Set(ByVal value As String)
                _maidenName = value
            End Set
        End Property

        Private _firstName As String = String.Empty
        Public Property FirstName() As String
            Get
                Return _firstName
            End Get
            Set(ByVal value As String)
                _firstName = value
            End Set
        End Property

        Private _middleName As String = String.Empty
        Public Property MiddleName() As String
            Get
                Return _middleName
            End Get
            Set(ByVal value As String)
                _middleName = value
            End Set
        End Property

        Private _lastName As String = String.Empty
        Public Property LastName() As String
            Get
                Return _lastName
            End Get
            Set(ByVal value As String)
                _lastName = value
            End Set
        End Property

        ''' <summary>
        ''' One string for the street address, unlike the Street field on MarriageParty. It starts
        ''' as empty text.
        ''' </summary>
        Private _address As String = String.Empty
        Public Property Address() As String
            Get
                Return _address
            End Get
            Set(ByVal value As String)
                _address = value
            End Set
        End Property

        ''' <summary>
        ''' Held as text, so any characters given are kept as written.
        ''' </summary>
        Private _zip As String = String.Empty
        Public Property Zip() As String
            Get
                Return _zip
            End Get
            Set(ByVal value As String)
                _zip = value
            End Set
        End Property

    End Class
End Namespace
