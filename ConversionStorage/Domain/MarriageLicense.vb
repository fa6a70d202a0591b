Namespace Domain
    ''' <summary>
    ''' Holds one marriage license. No field here has an initializer, so strings start as Nothing
    ''' rather than empty and integers start at 0. Code reading text from this class must allow for
    ''' Nothing.
    ''' </summary>
    Public Class MarriageLicense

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
        ''' LicenseNumber starts as Nothing and is stored exactly as assigned, with no trimming or
        ''' format check.
        ''' </summary>
        Private _licenseNumber As String
        Public Property LicenseNumber() As String
            Get
                Return _licenseNumber
            End Get
            Set(ByVal value As String)
                _licenseNumber = value
            End Set
        End Property

        ''' <summary>
        ''' Not nullable. An unset application date reads DateTime.MinValue rather than Nothing,
        ''' unlike the other dates on this class.
        ''' </summary>
        Private _applicationDate As DateTime
        ''' <summary>
        ''' Any DateTime assigned is stored without a range check. A caller testing for a missing
        ''' application date has to compare against DateTime.MinValue, not Nothing.
        ''' </summary>
        Public Property ApplicationDate() As DateTime
            Get
                Return _applicationDate
            End Get
            Set(ByVal value As DateTime)
                _applicationDate = value
            End Set
        End Property

        ''' <summary>
        ''' Starts as Nothing because the field has no initializer, unlike the nullable IDs on
        ''' Instrument, which start at 0.
        ''' </summary>
        Private _marriageDate As DateTime?
        Public Property MarriageDate() As DateTime?
            Get
                ' The getter returns the field when it has a value and Nothing otherwise, which is
                ' exactly what the field holds, so reading never puts a default in place.
                If _marriageDate.HasValue Then
                    Return _marriageDate
                End If
                Return Nothing
            End Get
            Set(ByVal value As DateTime?)
                ' As in every nullable property here, a Nothing assignment is skipped. Once a date
                ' is set, assigning Nothing cannot clear it.
                If value.HasValue Then
                    _marriageDate = value
                End If
            End Set
        End Property

        ''' <summary>
        ''' IssuedBy and ReturnedBy are plain Integers and read 0 when unset. RecordedBy is nullable
        ''' and reads Nothing instead.
        ''' </summary>
        Private _issuedBy As Integer
        Public Property IssuedBy() As Integer
            Get
                Return _issuedBy
            End Get
            Set(ByVal value As Integer)
                _issuedBy = value
            End Set
        End Property

        ''' <summary>
        ''' IssuedByTitle and IssuedByCounty are text held beside the numeric IssuedBy. Nothing here
        ''' fills or checks one from the other.
        ''' </summary>
        Private _issuedByTitle As String
        Public Property IssuedByTitle() As String
            Get
                Return _issuedByTitle
            End Get
            Set(ByVal value As String)
                _issuedByTitle = value
            End Set
        End Property

        Private _issuedByCounty As String
        Public Property IssuedByCounty() As String
            Get
                Return _issuedByCounty
            End Get
            Set(ByVal value As String)
                _issuedByCounty = value
            End Set
        End Property

        ''' <summary>
        ''' Always False. There is no setter and no backing field.
        ''' </summary>
        Public ReadOnly Property PrintStats() As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' DocID and ReceiptID are plain Integers and read 0 when unset. This class does not check
        ''' that they refer to anything.
        ''' </summary>
        Private _docID As Integer
        Public Property DocID() As Integer
            Get
                Return _docID
            End Get
            Set(ByVal value As Integer)
                _docID = value
            End Set
        End Property

        Private _receiptID As Integer
        Public Property ReceiptID() As Integer
            Get
                Return _receiptID
            End Get
            Set(ByVal value As Integer)
                _receiptID = value
            End Set
        End Property

        ''' <summary>
        ''' Free text with no check against a fixed list of ceremony types.
        ''' </summary>
        Private _ceremonyType As String
        Public Property CeremonyType() As String
            Get
                Return _ceremonyType
            End Get
            Set(ByVal value As String)
                _ceremonyType = value
            End Set
        End Property

        ''' <summary>
        ''' The flag and HowRelated are set separately. HowRelated can hold text while
        ''' AreApplicantsRelated is False, or be Nothing while it is True.
        ''' </summary>
        Private _areApplicantsRelated As Boolean
        Public Property AreApplicantsRelated() As Boolean
            Get
                Return _areApplicantsRelated
            End Get
            Set(ByVal value As Boolean)
                _areApplicantsRelated = value
            End Set
        End Property

        Private _howRelated As String
        Public Property HowRelated() As String
            Get
                Return _howRelated
            End Get
            Set(ByVal value As String)
                _howRelated = value
            End Set
        End Property

        ''' <summary>
        ''' RecordedDocID is a separate field from DocID, and neither is set from the other.
        ''' </summary>
        Private _recordedDocID As Integer
        Public Property RecordedDocID() As Integer
            Get
                Return _recordedDocID
            End Get
            Set(ByVal value As Integer)
                _recordedDocID = value
            End Set
        End Property

        ''' <summary>
        ''' This class holds no party records, so this value is stored as given and not taken from
        ''' any party.
        ''' </summary>
        Private _maritalStatus As String
        Public Property MaritalStatus() As String
            Get
                Return _maritalStatus
            End Get
            Set(ByVal value As String)
                _maritalStatus = value
            End Set
        End Property

        ''' <summary>
        ''' CeremonyCity and CeremonyCounty are text, while CeremonyState is a number, so a ceremony
        ''' place mixes free text with a numeric state code.
        ''' </summary>
        Private _ceremonyCity As String
        Public Property CeremonyCity() As String
            Get
                Return _ceremonyCity
            End Get
            Set(ByVal value As String)
                _ceremonyCity = value
            End Set
        End Property

        Private _ceremonyCounty As String
        Public Property CeremonyCounty() As String
            Get
                Return _ceremonyCounty
            End Get
            Set(ByVal value As String)
                _ceremonyCounty = value
            End Set
        End Property

        ''' <summary>
        ''' CeremonyState is a plain Integer and reads 0 when unset. ResidenceState below is
        ''' nullable and reads Nothing. A check for a missing state must handle both forms.
        ''' </summary>
        Private _ceremonyState As Integer
        Public Property CeremonyState() As Integer
            Get
                Return _ceremonyState
            End Get
            Set(ByVal value As Integer)
                _ceremonyState = value
            End Set
        End Property

        ''' <summary>
        ''' Starts as Nothing. The setter below skips Nothing the same way MarriageDate's does.
        ''' </summary>
        Private _returnedDate As DateTime?
        Public Property ReturnedDate() As DateTime?
            Get
                If _returnedDate.HasValue Then
                    Return _returnedDate
                End If
                Return Nothing
            End Get
            Set(ByVal value As DateTime?)
                ' Example: set ReturnedDate to a date, then assign Nothing. This check skips the
                ' write, and the date stays.
                If value.HasValue Then
                    _returnedDate = value
                End If
            End Set
        End Property

        ''' <summary>
        ''' ReturnedBy and ReturnedByTitle mirror IssuedBy and IssuedByTitle: a number that reads 0
        ''' when unset, plus separate text.
        ''' </summary>
        Private _returnedBy As Integer
        Public Property ReturnedBy() As Integer
            Get
                Return _returnedBy
            End Get
            Set(ByVal value As Integer)
                _returnedBy = value
            End Set
        End Property

        Private _returnedByTitle As String
        Public Property ReturnedByTitle() As String
            Get
                Return _returnedByTitle
            End Get
            Set(ByVal value As String)
                _returnedByTitle = value
            End Set
        End Property

        ''' <summary>
        ''' The residence address is split into strings for street, city and zip and a nullable
        ''' number for state. All of the strings start as Nothing.
        ''' </summary>
        Private _residenceStreet As String
        Public Property ResidenceStreet() As String
            Get
                Return _residenceStreet
            End Get
            Set(ByVal value As String)
                _residenceStreet = value
            End Set
        End Property

        Private _residenceCity As String
        Public Property ResidenceCity() As String
            Get
                Return _residenceCity
            End Get
            Set(ByVal value As String)
                _residenceCity = value
            End Set
        End Property

        Private _residenceState As Integer?
        Public Property ResidenceState() As Integer?
            Get
                If _residenceState.HasValue Then
                    Return _residenceState
                End If
                Return Nothing
            End Get
            Set(ByVal value As Integer?)
                ' ResidenceState keeps its last number when Nothing is assigned.
                If value.HasValue Then
                    _residenceState = value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Held as text, so any characters given, such as leading zeros or a zip extension, are
        ''' kept as written.
        ''' </summary>
        Private _residenceZip As String
        Public Property ResidenceZip() As String
            Get
                Return _residenceZip
            End Get
            Set(ByVal value As String)
                _residenceZip = value
            End Set
        End Property

        ''' <summary>
        ''' Starts False, so an unset license and one with no counseling look the same.
        ''' </summary>
        Private _hadCounseling As Boolean
        Public Property HadCounseling() As Boolean
            Get
                Return _hadCounseling
            End Get
            Set(ByVal value As Boolean)
                _hadCounseling = value
            End Set
        End Property

        ''' <summary>
        ''' Nullable like MarriageDate, so an unset issue date reads Nothing. ApplicationDate reads
        ''' DateTime.MinValue in the same state.
        ''' </summary>
        Private _issueDate As DateTime?
        Public Property IssueDate() As DateTime?
            Get
                If _issueDate.HasValue Then
                    Return _issueDate
                End If
                Return Nothing
            End Get
            Set(ByVal value As DateTime?)
                If value.HasValue Then
                    _issueDate = value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Stored apart from CeremonyCity, CeremonyCounty and CeremonyState. None of them is built
        ''' from this text, and this text is not built from them.
        ''' </summary>
        Private _marriageLocation As String
        Public Property MarriageLocation() As String
            Get
                Return _marriageLocation
            End Get
            Set(ByVal value As String)
                _marriageLocation = value
            End Set
        End Property

        ''' <summary>
        ''' RecordedDate, RecordedBy and RecordedByTitle form a third group like the Issued and
        ''' Returned ones. Here, though, the person field is nullable.
        ''' </summary>
        Private _recordedDate As DateTime?
        Public Property RecordedDate() As DateTime?
            Get
                If _recordedDate.HasValue Then
                    Return _recordedDate
                End If
                Return Nothing
            End Get
            Set(ByVal value As DateTime?)
                ' Once a recorded date is stored, this check keeps it when Nothing is assigned
                ' later.
                If value.HasValue Then
                    _recordedDate = value
                End If
            End Set
        End Property

        Private _recordedBy As Integer?
        Public Property RecordedBy() As Integer?
            Get
                If _recordedBy.HasValue Then
                    Return _recordedBy
                End If
                Return Nothing
            End Get
            Set(ByVal value As Integer?)
                ' RecordedBy follows the same rule: a Nothing assignment keeps the current value.
                If value.HasValue Then
                    _recordedBy = value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Text stored beside RecordedBy. It starts as Nothing and is not filled when RecordedBy is
        ''' set.
        ''' </summary>
        Private _recordedByTitle As String
        Public Property RecordedByTitle() As String
            Get
                Return _recordedByTitle
            End Get
            Set(ByVal value As String)
                _recordedByTitle = value
            End Set
        End Property

    End Class
End Namespace
