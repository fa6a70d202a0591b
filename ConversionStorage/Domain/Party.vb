' Carries one party row as five settable properties with no logic: two integer ids, a name, an
' integer type code and a sort position. No field is initialized, so the integers read 0 and
' PartyName reads Nothing until assigned, unlike the String.Empty defaults in PartyAddress.
Imports System.Data.SqlClient

Namespace Domain
    Public Class Party

        Private _partyID As Integer
		Public Property PartyID() As Integer
			Get
				Return _partyID
			End Get
			Set(ByVal value As Integer)
				_partyID = value
			End Set
		End Property

        Private _documentID As Integer
		Public Property DocumentID() As Integer
			Get
				Return _documentID
			End Get
			Set(ByVal value As Integer)
				_documentID = value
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
        ''' PartyType is a bare integer, and nothing limits which values may be stored.
        ''' </summary>
        Private _partyType As Integer
		Public Property PartyType() As Integer
			Get
				Return _partyType
			End Get
			Set(ByVal value As Integer)
				_partyType = value
			End Set
		End Property

        Private _sortOrder As Integer
		Public Property SortOrder() As Integer
			Get
				Return _sortOrder
			End Get
			Set(ByVal value As Integer)
				_sortOrder = value
			End Set
		End Property

    End Class
End Namespace
