Namespace Domain
    ''' <summary>
    ''' One person named on a marriage license, carried with its LicenseID. There is no constructor
    ''' and no field initializer. Strings start as Nothing, Integers at 0, Booleans at False, and
    ''' nullable fields at Nothing.
    ''' </summary>
    Public Class MarriageParty

        ''' <summary>
        ''' Reads 0 until assigned. It is separate from LicenseID, which is carried as its own
        ''' number.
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
        ''' Plain Integer with no check. It reads 0 when unset, so a party not yet tied to a license
        ''' has LicenseID 0.
        ''' </summary>
        Private _licenseID As Integer
        Public Property LicenseID() As Integer
            Get
                Return _licenseID
            End Get
            Set(ByVal value As Integer)
                _licenseID = value
            End Set
        End Property

        ''' <summary>
        ''' Plain Integer, whose values are not defined in this class. An unset party also reads 0.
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
        ''' FirstName, MiddleName and LastName start as Nothing and are stored as given, with no
        ''' trimming. Code that joins them must allow for any of them being Nothing.
        ''' </summary>
        Private _firstName As String
        Public Property FirstName() As String
            Get
                Return _firstName
            End Get
            Set(ByVal value As String)
                _firstName = value
            End Set
        End Property

        Private _middleName As String
        Public Property MiddleName() As String
            Get
                Return _middleName
            End Get
            Set(ByVal value As String)
                _middleName = value
            End Set
        End Property

        Private _lastName As String
        Public Property LastName() As String
            Get
                Return _lastName
            End Get
            Set(ByVal value As String)
                _lastName = value
            End Set
        End Property

        ''' <summary>
        ''' MaidenName is a separate field and is not filled from LastName or BirthName.
        ''' </summary>
        Private _maidenName As String
        Public Property MaidenName() As String
            Get
                Return _maidenName
            End Get
            Set(ByVal value As String)
                _maidenName = value
            End Set
        End Property

        ''' <summary>
        ''' Held as given text. This class applies no format to it.
        ''' </summary>
        Private _ssn As String
        Public Property SSN() As String
            Get
                Return _ssn
            End Get
            Set(ByVal value As String)
                _ssn = value
            End Set
        End Property

        ''' <summary>
        ''' Street and City start as Nothing. Together with State, Zip and InCityLimits they make up
        ''' the main address.
        ''' </summary>
        Private _street As String
        Public Property Street() As String
            Get
                Return _street
            End Get
            Set(ByVal value As String)
                _street = value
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

        ''' <summary>
        ''' State, POB and AltState are plain Integers, so 0 means both unset and any real code of
        ''' 0. FatherPOB and MotherPOB further down are nullable and read Nothing instead.
        ''' </summary>
        Private _state As Integer
        Public Property State() As Integer
            Get
                Return _state
            End Get
            Set(ByVal value As Integer)
                _state = value
            End Set
        End Property

        ''' <summary>
        ''' Held as text, so leading zeros or an extension are kept exactly as given.
        ''' </summary>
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
        ''' POB is a numeric code kept apart from the text BirthPlace and the numeric BirthPlaceID.
        ''' Setting one does not set the others.
        ''' </summary>
        Private _pob As Integer
        Public Property POB() As Integer
            Get
                Return _pob
            End Get
            Set(ByVal value As Integer)
                _pob = value
            End Set
        End Property

        ''' <summary>
        ''' Starts as Nothing, since the field has no initializer.
        ''' </summary>
        Private _dob As DateTime?
        Public Property DOB() As DateTime?
            Get
                If _dob.HasValue Then
                    Return _dob
                End If
                Return Nothing
            End Get
            Set(ByVal value As DateTime?)
                ' A Nothing assignment is skipped, so DOB keeps its last value. DateEnded,
                ' FatherPOB and MotherPOB follow the same rule.
                If value.HasValue Then
                    ' Example: set DOB to a date and later assign Nothing. This line is skipped
                    ' and DOB still holds the date. Age is not touched in either case.
                    _dob = value
                End If
            End Set
        End Property

        ''' <summary>
        ''' DateEnded is a real date, while ApproximateEndDate holds text and EndReasonID holds a
        ''' number. The three are stored apart.
        ''' </summary>
        Private _dateEnded As DateTime?
        Public Property DateEnded() As DateTime?
            Get
                If _dateEnded.HasValue Then
                    Return _dateEnded
                End If
                Return Nothing
            End Get
            Set(ByVal value As DateTime?)
                If value.HasValue Then
                    _dateEnded = value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Education and College are separate Integers, each 0 when unset. Neither is derived from
        ''' the other.
        ''' </summary>
        Private _education As Integer
        Public Property Education() As Integer
            Get
                Return _education
            End Get
            Set(ByVal value As Integer)
                _education = value
            End Set
        End Property

        ''' <summary>
        ''' ProofTypeID is numeric and ProofDescription is text. They are stored apart and not
        ''' checked against each other.
        ''' </summary>
        Private _proofTypeID As Integer
        Public Property ProofTypeID() As Integer
            Get
                Return _proofTypeID
            End Get
            Set(ByVal value As Integer)
                _proofTypeID = value
            End Set
        End Property

        Private _birthPlace As String
        Public Property BirthPlace() As String
            Get
                Return _birthPlace
            End Get
            Set(ByVal value As String)
                _birthPlace = value
            End Set
        End Property

        ''' <summary>
        ''' Free text, with no fixed list of values in this class.
        ''' </summary>
        Private _courtType As String
        Public Property CourtType() As String
            Get
                Return _courtType
            End Get
            Set(ByVal value As String)
                _courtType = value
            End Set
        End Property

        ''' <summary>
        ''' PreviousMarriageLocation and DivorceLocation are separate strings, and neither is copied
        ''' into the other.
        ''' </summary>
        Private _previousMarriageLocation As String
        Public Property PreviousMarriageLocation() As String
            Get
                Return _previousMarriageLocation
            End Get
            Set(ByVal value As String)
                _previousMarriageLocation = value
            End Set
        End Property

        Private _proofDescription As String
        Public Property ProofDescription() As String
            Get
                Return _proofDescription
            End Get
            Set(ByVal value As String)
                _proofDescription = value
            End Set
        End Property

        ''' <summary>
        ''' Plain Integer that reads 0 when unset, whether or not DateEnded or ApproximateEndDate
        ''' holds a value.
        ''' </summary>
        Private _endReasonId As Integer
        Public Property EndReasonID() As Integer
            Get
                Return _endReasonId
            End Get
            Set(ByVal value As Integer)
                _endReasonId = value
            End Set
        End Property

        ''' <summary>
        ''' Starts as Nothing and is stored as given.
        ''' </summary>
        Private _birthName As String
        Public Property BirthName() As String
            Get
                Return _birthName
            End Get
            Set(ByVal value As String)
                _birthName = value
            End Set
        End Property

        ''' <summary>
        ''' County of the main address. The Alt address has its own AltCounty.
        ''' </summary>
        Private _residenceCounty As String
        Public Property ResidenceCounty() As String
            Get
                Return _residenceCounty
            End Get
            Set(ByVal value As String)
                _residenceCounty = value
            End Set
        End Property

        ''' <summary>
        ''' Age is stored as given and is not computed from DOB. Nothing here keeps the two in step,
        ''' so they can disagree.
        ''' </summary>
        Private _age As Integer
        Public Property Age() As Integer
            Get
                Return _age
            End Get
            Set(ByVal value As Integer)
                _age = value
            End Set
        End Property

        ''' <summary>
        ''' Race and RaceID are independent fields, and setting one does not set the other. The same
        ''' holds for MaritalStatus and MaritalStatusID, and for BirthPlace and BirthPlaceID.
        ''' </summary>
        Private _race As String
        ''' <summary>
        ''' Text stored as given. It starts as Nothing.
        ''' </summary>
        Public Property Race() As String
            Get
                Return _race
            End Get
            Set(ByVal value As String)
                _race = value
            End Set
        End Property

        ''' <summary>
        ''' Reads 0 when unset, including when Race holds text.
        ''' </summary>
        Private _raceid As Integer
        Public Property RaceID() As Integer
            Get
                Return _raceid
            End Get
            Set(ByVal value As Integer)
                _raceid = value
            End Set
        End Property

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
        ''' Reads 0 when unset even if MaritalStatus holds text, so code that needs a status must
        ''' check both.
        ''' </summary>
        Private _maritalStatusID As Integer
        Public Property MaritalStatusID() As Integer
            Get
                Return _maritalStatusID
            End Get
            Set(ByVal value As Integer)
                _maritalStatusID = value
            End Set
        End Property

        Private _divorceLocation As String
        Public Property DivorceLocation() As String
            Get
                Return _divorceLocation
            End Get
            Set(ByVal value As String)
                _divorceLocation = value
            End Set
        End Property

        ''' <summary>
        ''' A stored count, not worked out from any other field. It reads 0 when unset.
        ''' </summary>
        Private _marriageCount As Integer
        Public Property MarriageCount() As Integer
            Get
                Return _marriageCount
            End Get
            Set(ByVal value As Integer)
                _marriageCount = value
            End Set
        End Property

        Private _birthPlaceID As Integer
        Public Property BirthPlaceID() As Integer
            Get
                Return _birthPlaceID
            End Get
            Set(ByVal value As Integer)
                _birthPlaceID = value
            End Set
        End Property

        Private _college As Integer
        Public Property College() As Integer
            Get
                Return _college
            End Get
            Set(ByVal value As Integer)
                _college = value
            End Set
        End Property

        ''' <summary>
        ''' Starts False, so an unset party reads as outside city limits.
        ''' </summary>
        Private _inCityLimits As Boolean
        Public Property InCityLimits() As Boolean
            Get
                Return _inCityLimits
            End Get
            Set(ByVal value As Boolean)
                _inCityLimits = value
            End Set
        End Property

        ''' <summary>
        ''' The Alt fields hold a second address beside Street through InCityLimits, with their own
        ''' city-limits flag and county. Nothing copies values between the two addresses.
        ''' </summary>
        Private _altStreet As String
        Public Property AltStreet() As String
            Get
                Return _altStreet
            End Get
            Set(ByVal value As String)
                _altStreet = value
            End Set
        End Property

        Private _altCity As String
        Public Property AltCity() As String
            Get
                Return _altCity
            End Get
            Set(ByVal value As String)
                _altCity = value
            End Set
        End Property

        Private _altState As Integer
        Public Property AltState() As Integer
            Get
                Return _altState
            End Get
            Set(ByVal value As Integer)
                _altState = value
            End Set
        End Property

        ''' <summary>
        ''' Held as text, like Zip, and kept exactly as given.
        ''' </summary>
        Private _altZip As String
        Public Property AltZip() As String
            Get
                Return _altZip
            End Get
            Set(ByVal value As String)
                _altZip = value
            End Set
        End Property

        ''' <summary>
        ''' Starts False and changes independently of InCityLimits.
        ''' </summary>
        Private _altInCityLimits As Boolean
        Public Property AltInCityLimits() As Boolean
            Get
                Return _altInCityLimits
            End Get
            Set(ByVal value As Boolean)
                _altInCityLimits = value
            End Set
        End Property

        Private _altCounty As String
        Public Property AltCounty() As String
            Get
                Return _altCounty
            End Get
            Set(ByVal value As String)
                _altCounty = value
            End Set
        End Property

        ''' <summary>
        ''' Alt and Prev names, BirthName and MaidenName are stored side by side. None of them is
        ''' derived from FirstName, MiddleName or LastName.
        ''' </summary>
        Private _altFirstName As String
        ''' <summary>
        ''' The Alt name fields start as Nothing and are only changed by assigning them directly.
        ''' </summary>
        Public Property AltFirstName() As String
            Get
                Return _altFirstName
            End Get
            Set(ByVal value As String)
                _altFirstName = value
            End Set
        End Property

        Private _altMiddleName As String
        Public Property AltMiddleName() As String
            Get
                Return _altMiddleName
            End Get
            Set(ByVal value As String)
                _altMiddleName = value
            End Set
        End Property

        Private _altLastName As String
        Public Property AltLastName() As String
            Get
                Return _altLastName
            End Get
            Set(ByVal value As String)
                _altLastName = value
            End Set
        End Property

        ''' <summary>
        ''' The Prev name fields start as Nothing and stay that way unless set directly.
        ''' </summary>
        Private _prevFirstName As String
        Public Property PrevFirstName() As String
            Get
                Return _prevFirstName
            End Get
            Set(ByVal value As String)
                _prevFirstName = value
            End Set
        End Property

        Private _prevMiddleName As String
        Public Property PrevMiddleName() As String
            Get
                Return _prevMiddleName
            End Get
            Set(ByVal value As String)
                _prevMiddleName = value
            End Set
        End Property

        Private _prevLastName As String
        Public Property PrevLastName() As String
            Get
                Return _prevLastName
            End Get
            Set(ByVal value As String)
                _prevLastName = value
            End Set
        End Property

        ''' <summary>
        ''' The flag and FelonyLocation are set separately. A location can be present while the flag
        ''' is False.
        ''' </summary>
        Private _hasFelonyConviction As Boolean
        ''' <summary>
        ''' Starts False, so an unset party reads as having no conviction.
        ''' </summary>
        Public Property HasFelonyConviction() As Boolean
            Get
                Return _hasFelonyConviction
            End Get
            Set(ByVal value As Boolean)
                _hasFelonyConviction = value
            End Set
        End Property

        ''' <summary>
        ''' Text stored as given. It starts as Nothing.
        ''' </summary>
        Private _felonyLocation As String
        Public Property FelonyLocation() As String
            Get
                Return _felonyLocation
            End Get
            Set(ByVal value As String)
                _felonyLocation = value
            End Set
        End Property

        ''' <summary>
        ''' FatherName and MotherName are single strings here. MarriagePartyParent holds split name
        ''' fields plus FullName.
        ''' </summary>
        Private _fatherName As String
        Public Property FatherName() As String
            Get
                Return _fatherName
            End Get
            Set(ByVal value As String)
                _fatherName = value
            End Set
        End Property

        ''' <summary>
        ''' The text FatherBirthLocation and the numeric FatherPOB are stored apart. Setting one
        ''' leaves the other as it was.
        ''' </summary>
        Private _fatherBirthLocation As String
        Public Property FatherBirthLocation() As String
            Get
                Return _fatherBirthLocation
            End Get
            Set(ByVal value As String)
                _fatherBirthLocation = value
            End Set
        End Property

        ''' <summary>
        ''' Starts as Nothing, since the field has no initializer.
        ''' </summary>
        Private _fatherPOB As Integer?
        Public Property FatherPOB() As Integer?
            Get
                If _fatherPOB.HasValue Then
                    Return _fatherPOB
                End If
                Return Nothing
            End Get
            Set(ByVal value As Integer?)
                ' Example: set FatherPOB to 5, then assign Nothing. The check skips the write, and
                ' FatherPOB still reads 5.
                If value.HasValue Then
                    _fatherPOB = value
                End If
            End Set
        End Property

        Private _motherName As String
        Public Property MotherName() As String
            Get
                Return _motherName
            End Get
            Set(ByVal value As String)
                _motherName = value
            End Set
        End Property

        ''' <summary>
        ''' Same split as the father fields: the text location and the numeric MotherPOB are
        ''' independent.
        ''' </summary>
        Private _motherBirthLocation As String
        Public Property MotherBirthLocation() As String
            Get
                Return _motherBirthLocation
            End Get
            Set(ByVal value As String)
                _motherBirthLocation = value
            End Set
        End Property

        Private _motherPOB As Integer?
        Public Property MotherPOB() As Integer?
            Get
                If _motherPOB.HasValue Then
                    Return _motherPOB
                End If
                Return Nothing
            End Get
            Set(ByVal value As Integer?)
                ' Once a number is stored, assigning Nothing leaves it in place.
                If value.HasValue Then
                    _motherPOB = value
                End If
            End Set
        End Property

        ''' <summary>
        ''' A String, so it can hold text that DateEnded's DateTime? cannot. The two are not kept in
        ''' step.
        ''' </summary>
        Private _approxEndDate As String
        ''' <summary>
        ''' Text stored as given, so it can hold partial or approximate wording. It starts as
        ''' Nothing.
        ''' </summary>
        Public Property ApproximateEndDate() As String
            Get
                Return _approxEndDate
            End Get
            Set(ByVal value As String)
                _approxEndDate = value
            End Set
        End Property

    End Class
End Namespace
