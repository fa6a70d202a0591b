' Holds a postal address tied to an integer PartyID, as plain get/set properties with no logic.
' All five string fields start as String.Empty, so a new instance never reads Nothing from them,
' though a setter given Nothing will store it.
Imports System.Data.SqlClient

Namespace Domain
    Public Class PartyAddress

        ''' <summary>
        ''' _partyID has no initializer and reads 0 until set; nothing here checks it against any
        ''' Party.
        ''' </summary>
        Private _partyID As Integer
        Private _address1 As String = String.Empty
        Private _address2 As String = String.Empty
        Private _city As String = String.Empty
        Private _state As String = String.Empty
        Private _zip As String = String.Empty

		Public Property PartyID() As Integer
			Get
				Return _partyID
			End Get
			Set(ByVal value As Integer)
				_partyID = value
			End Set
		End Property

        Public Property Address1() As String
            Get
                Return _address1
            End Get
            Set(ByVal value As String)
                _address1 = value
            End Set
        End Property

        Public Property Address2() As String
            Get
                Return _address2
            End Get
            Set(ByVal value As String)
                _address2 = value
            End Set
        End Property

        Public Property City() As String
            Get
                Return _city
            End Get
            Set(ByVal value As String)
                _city = value
            End Set
        End Property

        Public Property State() As String
            Get
                Return _state
            End Get
            Set(ByVal value As String)
                _state = value
            End Set
        End Property

        ''' <summary>
        ''' Zip is kept as a string, so leading zeros and any punctuation pass through exactly as
        ''' assigned.
        ''' </summary>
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
