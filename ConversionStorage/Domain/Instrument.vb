Imports System.Data.SqlClient

Namespace Domain
    ''' <summary>
    ''' Carries one recorded document type's settings. Its nullable IDs start at 0, not Nothing. The
    ''' tab and report flags start at the defaults given below.
    ''' </summary>
    Public Class Instrument

        ''' <summary>
        ''' The constructor body is empty, so every starting value comes from the field
        ''' initializers, which run before this body. A new Instrument therefore has empty text, 0
        ''' for each nullable ID, three settable tab flags on and the other settable flags off.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' With no initializer, Id reads 0 on a new Instrument, so an Id of 0 cannot be told apart
        ''' from one that was never assigned.
        ''' </summary>
        Private _id As Integer
		''' <summary>
		''' Accepts any Integer, including negative values, because there is no range check.
		''' </summary>
		Public Property Id() As Integer
			Get
				Return _id
			End Get
			Set(ByVal value As Integer)
				_id = value
			End Set
		End Property

        ''' <summary>
        ''' Code and Name start as empty text, so reading them before assignment does not give
        ''' Nothing. Their setters store whatever they are given, so assigning Nothing does make
        ''' them Nothing afterward.
        ''' </summary>
        Private _code As String = String.Empty
        Private _name As String = String.Empty
        ''' <summary>
        ''' Starts at 0 rather than Nothing. Because the setter ignores Nothing, BookTypeID reads 0
        ''' until a real value is assigned.
        ''' </summary>
        Private _bookTypeId As Integer? = 0

        ''' <summary>
        ''' Party1 and Party2 follow the same rule as Code and Name. They start empty, and their
        ''' setters accept Nothing without putting anything in its place.
        ''' </summary>
        Private _party1 As String = String.Empty
        Private _party2 As String = String.Empty
        Private _isDocType As Boolean

        Private _isActive As Boolean
        Private _canRelease As Boolean
        Private _isRestricted As Boolean
        Private _showMainTab As Boolean
        Private _showFeeTab As Boolean
        Private _showRelatingTab As Boolean
        Private _showLegalsTab As Boolean
        ''' <summary>
        ''' Starts at 0 like _bookTypeId. The setter only stores assignments that have a value, so
        ''' this field never becomes Nothing and FeeStructureID always reads a number.
        ''' </summary>
        Private _feeStructureID As Integer? = 0

        ''' <summary>
        ''' Same rule as _feeStructureID: it starts at 0 and can only be replaced by another number.
        ''' </summary>
        Private _fieldGroupID As Integer? = 0
        ''' <summary>
        ''' These three tabs default to shown. The flags after them default to off.
        ''' </summary>
        Private _showExtendedTab As Boolean = True
        Private _showAssessorTab As Boolean = True
        Private _showCollateralTab As Boolean = True
        ''' <summary>
        ''' DocLabel starts as empty text and is independent of DocLabel2. Neither setter touches
        ''' the other field.
        ''' </summary>
        Private _docLabel As String = String.Empty
        ''' <summary>
        ''' The explicit False values from here through _exportToiDoc match the default every
        ''' Boolean field gets anyway. A new Instrument has LienSearch, SalesReport, eRecord,
        ''' MortgageReg, PT55, HasLabelsDefined and ExportToiDoc all off.
        ''' </summary>
        Private _lienSearch As Boolean = False
        ''' <summary>
        ''' Starts at 0 and, by the setter rule below, can only be replaced by another number, never
        ''' by Nothing.
        ''' </summary>
        Private _workflowSchemaID As Integer? = 0

        Private _docLabel2 As String = String.Empty
        Private _salesReport As Boolean = False
        Private _eRecord As Boolean = False
        Private _mortgageReg As Boolean = False
        Private _pt55 As Boolean = False
        Private _hasLabelsDefined As Boolean = False
        Private _exportToiDoc As Boolean = False
        ''' <summary>
        ''' Both IDs start at 0, so a new Instrument reports 0 for FileNumberGroupID and
        ''' eRecordingSchemaID rather than Nothing.
        ''' </summary>
        Private _fileNumberGroupID As Integer? = 0
        Private _eRecordingSchemaID As Integer? = 0

        Public Property Name() As String
            Get
                Return _name
            End Get
            Set(ByVal value As String)
                _name = value
            End Set
        End Property

        Public Property Code() As String
            Get
                Return _code
            End Get
            Set(ByVal value As String)
                _code = value
            End Set
        End Property


        ''' <summary>
        ''' The getter returns the field when it holds a value and Nothing otherwise. The field
        ''' starts at 0 and the setter only writes values that have one, so the field always holds a
        ''' number. A caller testing HasValue on a fresh Instrument gets True, with the value 0.
        ''' </summary>
        Public Property BookTypeID() As Integer?
            Get
                If _bookTypeId.HasValue Then
                    Return _bookTypeId
                End If
                Return Nothing
            End Get
            Set(ByVal value As Integer?)
                ' A Nothing assignment is skipped and the stored value is kept. Once the property
                ' holds a number, assigning Nothing never clears it.
                If value.HasValue Then
                    ' Example: set BookTypeID to 7, then assign Nothing. The If skips the write,
                    ' and BookTypeID still reads 7.
                    _bookTypeId = value
                End If
            End Set
        End Property

        Public Property Party1() As String
            Get
                Return _party1
            End Get
            Set(ByVal value As String)
                _party1 = value
            End Set
        End Property

        Public Property Party2() As String
            Get
                Return _party2
            End Get
            Set(ByVal value As String)
                _party2 = value
            End Set
        End Property


        ''' <summary>
        ''' This flag and those through ShowLegalsTab have no setter and each returns a constant.
        ''' IsDocumentType, IsActive and the four tab flags are always True. CanRelease and
        ''' IsRestricted are always False.
        ''' </summary>
        Public ReadOnly Property IsDocumentType() As Boolean
            Get
                Return True
            End Get
        End Property

        Public ReadOnly Property IsActive() As Boolean
            Get
                Return True
            End Get
        End Property

        Public ReadOnly Property CanRelease() As Boolean
            Get
                Return False
            End Get
        End Property

        Public ReadOnly Property IsRestricted() As Boolean
            Get
                Return False
            End Get
        End Property

        Public ReadOnly Property ShowMainTab() As Boolean
            Get
                Return True
            End Get
        End Property

        Public ReadOnly Property ShowFeeTab() As Boolean
            Get
                Return True
            End Get
        End Property

        Public ReadOnly Property ShowRelatingTab() As Boolean
            Get
                Return True
            End Get
        End Property

        Public ReadOnly Property ShowLegalsTab() As Boolean
            Get
                Return True
            End Get
        End Property

        ''' <summary>
        ''' Reads 0 on a new Instrument and changes only when a number is assigned. This property
        ''' offers no way to make it read Nothing.
        ''' </summary>
        Public Property FeeStructureID() As Integer?
            Get
                If _feeStructureID.HasValue Then
                    Return _feeStructureID
                End If
                Return Nothing
            End Get
            Set(ByVal value As Integer?)
                ' Same rule as BookTypeID: assigning Nothing leaves the previous value, which
                ' starts at 0.
                If value.HasValue Then
                    _feeStructureID = value
                End If
            End Set
        End Property

        Public Property FieldGroupID() As Integer?
            Get
                If _fieldGroupID.HasValue Then
                    Return _fieldGroupID
                End If
                Return Nothing
            End Get
            Set(ByVal value As Integer?)
                ' Same rule: FieldGroupID reads 0 until set and is never cleared by Nothing.
                If value.HasValue Then
                    _fieldGroupID = value
                End If
            End Set
        End Property


        ''' <summary>
        ''' Unlike the constant tab flags above, this flag and the next two are backed by fields, so
        ''' a caller can switch them off.
        ''' </summary>
        Public Property ShowExtendedTab() As Boolean
            Get
                Return _showExtendedTab
            End Get
            Set(ByVal value As Boolean)
                _showExtendedTab = value
            End Set
        End Property


        Public Property ShowAssessorTab() As Boolean
            Get
                Return _showAssessorTab
            End Get
            Set(ByVal value As Boolean)
                _showAssessorTab = value
            End Set
        End Property


        Public Property ShowCollateralTab() As Boolean
            Get
                Return _showCollateralTab
            End Get
            Set(ByVal value As Boolean)
                _showCollateralTab = value
            End Set
        End Property


        Public Property DocLabel() As String
            Get
                Return _docLabel
            End Get
            Set(ByVal value As String)
                _docLabel = value
            End Set
        End Property


        ''' <summary>
        ''' Plain Boolean with a setter. It starts off and keeps whatever is assigned, with no link
        ''' to any other flag.
        ''' </summary>
        Public Property LienSearch() As Boolean
            Get
                Return _lienSearch
            End Get
            Set(ByVal value As Boolean)
                _lienSearch = value
            End Set
        End Property


        Public Property WorkflowSchemaID() As Integer?
            Get
                If _workflowSchemaID.HasValue Then
                    Return _workflowSchemaID
                End If
                Return Nothing
            End Get
            Set(ByVal value As Integer?)
                ' Same rule: a Nothing assignment keeps the current WorkflowSchemaID.
                If value.HasValue Then
                    _workflowSchemaID = value
                End If
            End Set
        End Property

        ''' <summary>
        ''' A second label stored beside DocLabel. Setting it changes nothing else.
        ''' </summary>
        Public Property DocLabel2() As String
            Get
                Return _docLabel2
            End Get
            Set(ByVal value As String)
                _docLabel2 = value
            End Set
        End Property


        Public Property SalesReport() As Boolean
            Get
                Return _salesReport
            End Get
            Set(ByVal value As Boolean)
                _salesReport = value
            End Set
        End Property


        ''' <summary>
        ''' eRecord is a stored flag with no link to eRecordingSchemaID. Turning it on does not set
        ''' a schema ID, and the schema ID keeps its value, 0 at start, while the flag is off.
        ''' </summary>
        Public Property eRecord() As Boolean
            Get
                Return _eRecord
            End Get
            Set(ByVal value As Boolean)
                _eRecord = value
            End Set
        End Property


        Public Property MortgageReg() As Boolean
            Get
                Return _mortgageReg
            End Get
            Set(ByVal value As Boolean)
                _mortgageReg = value
            End Set
        End Property


        Public Property PT55() As Boolean
            Get
                Return _pt55
            End Get
            Set(ByVal value As Boolean)
                _pt55 = value
            End Set
        End Property


        ''' <summary>
        ''' Stored as given and not worked out from DocLabel or DocLabel2. It can read False while
        ''' the labels hold text, or True while both are empty.
        ''' </summary>
        Public Property HasLabelsDefined() As Boolean
            Get
                Return _hasLabelsDefined
            End Get
            Set(ByVal value As Boolean)
                _hasLabelsDefined = value
            End Set
        End Property


        Public Property ExportToiDoc() As Boolean
            Get
                Return _exportToiDoc
            End Get
            Set(ByVal value As Boolean)
                _exportToiDoc = value
            End Set
        End Property


        Public Property FileNumberGroupID() As Integer?
            Get
                If _fileNumberGroupID.HasValue Then
                    Return _fileNumberGroupID
                End If
                Return Nothing
            End Get
            Set(ByVal value As Integer?)
                ' FileNumberGroupID and eRecordingSchemaID below follow the same rule. Each starts
                ' at 0 and ignores Nothing.
                If value.HasValue Then
                    _fileNumberGroupID = value
                End If
            End Set
        End Property

        Public Property eRecordingSchemaID() As Integer?
            Get
                If _eRecordingSchemaID.HasValue Then
                    Return _eRecordingSchemaID
                End If
                Return Nothing
            End Get
            Set(ByVal value As Integer?)
                ' Example: after eRecordingSchemaID is set to 3, assigning Nothing is skipped and
                ' the property still reads 3. Assigning 0 is stored, because 0 has a value.
                If value.HasValue Then
                    _eRecordingSchemaID = value
                End If
            End Set
        End Property

    End Class
End Namespace
