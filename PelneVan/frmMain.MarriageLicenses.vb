' Converts marriage licenses from an OLE DB source into a SQL Server destination, one source row
' at a time. For each row of the joined custom, license and document tables, raw column text is
' gathered into DirtyFieldData lists, turned into typed values by MarriageLicenseTextCleaner and
' MarriagePartyTextCleaner, mapped onto domain objects and written through the DataController
' store methods. The identity of each stored license and party is then read back and used as the
' foreign key for the rows written after it. The order license, bride, bride's parents, groom,
' groom's parents, witnesses, official therefore has to be kept. Race and end-reason lookup rows
' are added to the destination whenever a cleaned value has no ID yet.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports ConversionStorage.DataController
Imports ConversionStorage.Domain

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Marriage"

    ''' <summary>
    ''' Both connections are expected to be open on entry, since commands are executed on them
    ''' directly without opening them, and the method closes neither. Each source row produces one
    ''' MarriageLicenses row and two MarriageParties rows. It also produces zero or more parent,
    ''' witness and official rows, depending on which source values are present. Progress is
    ''' reported per license through UpdateStatus.
    ''' </summary>
    Public Sub ConvertMarriageLicenses(ByVal conSrc As OleDbConnection, ByVal conDest As SqlConnection)
        Dim cmdSrc As New OleDbCommand
        ' Separate source command for the parent lookups: cmdSrc stays bound to the reader that is
        ' open for the whole loop, so the per-row VS_PARTY_PARENTS queries run through this
        ' command on the same source connection.
        Dim cmdSrcPar As New OleDbCommand
        Dim cmdDest As New SqlCommand
        ' One adapter is reused for all four parent queries of each row; each time its
        ' SelectCommand is pointed at cmdSrcPar after the command text has been replaced.
        Dim daSrc As New OleDbDataAdapter
        Dim rdrSrc As OleDbDataReader
        ' Replaced with a fresh DataTable before every Fill, because Fill appends to whatever rows
        ' a table already holds.
        Dim dtPar As New DataTable
        ' Numeric form of the source doc_no, used to select this document's rows from
        ' VS_PARTY_PARENTS.
        Dim iDocNumSrc As Integer
        ' Identity of the MarriageLicenses row just written for the current source row; it becomes
        ' LicenseID on both parties and on every witness and official row.
        Dim iNewLicenseID As Integer
        ' Destination end-reason ID for the bride's previous marriage; the groom uses his own
        ' variable so the two never mix.
        Dim iPreviousMaritalStatusID As Integer
        Dim iCurrentMaritalStatusID As Integer
        Dim iRaceID As Integer
        Dim iPreviousMarriageCount As Integer = 0
        ' Loop variable for the parent rows, declared outside the loop body and reused by all four
        ' parent loops.
        Dim drTemp As DataRow

        ' All three commands are wired once and reused for every source row; only their
        ' CommandText changes.
        cmdSrc.Connection = conSrc
        cmdSrcPar.Connection = conSrc
        ' cmdDest carries every raw SQL statement sent to the destination here: identity reads,
        ' lookup inserts, and parent, witness and official inserts.
        cmdDest.Connection = conDest

        Dim sSQL As String
        ' The LEFT JOINs keep every VS_Marriage_Custom row even when no matching VS_Marriage or
        ' DOC row exists. The joined columns, such as ApplDate or user_doc_no, then arrive as
        ' DBNull and end up as empty strings below. VS_Marriage_Custom.* supplies the long
        ' descriptive column names, like "Bride: Race", that are read by exact name further down.
        sSQL = "SELECT VS_Marriage_Custom.*, VS_Marriage.ApplDate, VS_Marriage.IssueDate, VS_Marriage.ExpireDate, VS_Marriage.EffectDate, user_doc_no, recorded_date " _
        & "FROM VS_Marriage_Custom " _
        & "LEFT JOIN VS_Marriage ON VS_Marriage_Custom.doc_no = VS_Marriage.doc_no " _
        & "LEFT JOIN DOC ON VS_Marriage_Custom.doc_no = DOC.doc_no"

        cmdSrc.CommandText = sSQL
        ' The reader stays open until after the loop, so nothing inside the loop may execute
        ' cmdSrc again.
        rdrSrc = cmdSrc.ExecuteReader()

        ' One iteration converts one source document completely, license, parties, parents,
        ' witnesses and official, before the next row is read.
        Do While rdrSrc.Read

            'reset all the fields
            Dim iFemalePartyID As Integer
            ' In Visual Basic a local declared inside a loop body without an initializer keeps its
            ' value from the previous iteration. Only the lists created with New here start fresh
            ' each row; the bare declarations are each assigned before they are read.
            Dim FemaleParty As ConversionStorage.Domain.MarriageParty
            Dim drCleanedUpFemale As CleanedUpMarriageParty
            Dim drCleanedUpData As CleanedUpMarriageLicense
            ' Collects the license-level raw values in the order they are read; the whole list is
            ' handed to MarriageLicenseTextCleaner once every license field has been added.
            Dim lstLicenseDirtyData As New List(Of DirtyFieldData)
            Dim dfdTemp As DirtyFieldData
            Dim lstPartyDirtyData As List(Of DirtyFieldData)

            'Get the old doc id (numeric form)
            iDocNumSrc = Val(rdrSrc("doc_no") & "")

            ' These start empty each row because they are declared with an initializer. A DBNull
            ' column therefore reaches the cleaner as an empty string, not as DBNull or as the
            ' previous row's value.
            Dim sDocNumber As String = String.Empty
            Dim sApplicationDate As String = String.Empty
            Dim sEffectiveDate As String = String.Empty
            Dim sMarriageDate As String = String.Empty
            Dim sIssueDate As String = String.Empty

            ' A DBNull column leaves the value empty; otherwise its text is kept with leading and
            ' trailing spaces removed by Trim. The same read-and-trim pattern is used for every
            ' descriptive column below.
            If Not String.IsNullOrEmpty("user_doc_no") Then
                If Not IsDBNull(rdrSrc("user_doc_no")) Then
                    sDocNumber = Trim(rdrSrc("user_doc_no"))
                End If
            End If

            ' Each DirtyFieldData carries the raw text, the FieldName under which it is handed to
            ' the cleaner, and a ConvertedDataType telling the cleaner how the value is to be
            ' interpreted.
            dfdTemp = New DirtyFieldData
            dfdTemp.DataType = ConvertedDataType.String
            dfdTemp.FieldName = "DocNumber"
            dfdTemp.SingleValue = sDocNumber
            lstLicenseDirtyData.Add(dfdTemp)

            If Not String.IsNullOrEmpty("ApplDate") Then
                If Not IsDBNull(rdrSrc("ApplDate")) Then
                    ' Whatever type ApplDate has in the source, it is converted to text by the
                    ' implicit string conversion before Trim; the Date type on the entry below
                    ' tells the cleaner to read it back as a date.
                    sApplicationDate = Trim(rdrSrc("ApplDate"))
                End If
            End If

            dfdTemp = New DirtyFieldData
            dfdTemp.DataType = ConvertedDataType.Date
            dfdTemp.FieldName = "ApplicationDate"
            dfdTemp.SingleValue = sApplicationDate
            lstLicenseDirtyData.Add(dfdTemp)

            ' The source EffectDate is the value passed under the name MarriageDate; no separate
            ' marriage-date column is read from the source.
            If Not String.IsNullOrEmpty("EffectDate") Then
                If Not IsDBNull(rdrSrc("EffectDate")) Then
                    sEffectiveDate = Trim(rdrSrc("EffectDate"))
                End If
            End If

            dfdTemp = New DirtyFieldData
            dfdTemp.DataType = ConvertedDataType.Date
            dfdTemp.FieldName = "MarriageDate"
            dfdTemp.SingleValue = sEffectiveDate
            lstLicenseDirtyData.Add(dfdTemp)

            If Not String.IsNullOrEmpty("IssueDate") Then
                If Not IsDBNull(rdrSrc("IssueDate")) Then
                    sIssueDate = Trim(rdrSrc("IssueDate"))
                End If
            End If

            dfdTemp = New DirtyFieldData
            dfdTemp.DataType = ConvertedDataType.Date
            dfdTemp.FieldName = "IssueDate"
            dfdTemp.SingleValue = sIssueDate
            lstLicenseDirtyData.Add(dfdTemp)

            Dim sRecorded As String = String.Empty
            ' recorded_date comes from the DOC table through the second LEFT JOIN, so a document
            ' without a DOC row gives an empty RecordedDate.
            If Not String.IsNullOrEmpty("recorded_date") Then
                If Not IsDBNull(rdrSrc("recorded_date")) Then
                    sRecorded = Trim(rdrSrc("recorded_date"))
                End If
            End If

            dfdTemp = New DirtyFieldData
            dfdTemp.DataType = ConvertedDataType.Date
            dfdTemp.FieldName = "RecordedDate"
            dfdTemp.SingleValue = sRecorded
            lstLicenseDirtyData.Add(dfdTemp)

            Dim sCeremonyType As String = String.Empty
            If Not String.IsNullOrEmpty("Ceremony: Type (Religious or Civil)") Then
                ' Columns are read by their exact source names, punctuation included; a name that
                ' does not match a column in the result set makes the reader indexer throw instead
                ' of returning DBNull.
                If Not IsDBNull(rdrSrc("Ceremony: Type (Religious or Civil)")) Then
                    sCeremonyType = Trim(rdrSrc("Ceremony: Type (Religious or Civil)"))
                End If
            End If

            dfdTemp = New DirtyFieldData
            dfdTemp.DataType = ConvertedDataType.String
            dfdTemp.FieldName = "CeremonyType"
            dfdTemp.SingleValue = sCeremonyType
            lstLicenseDirtyData.Add(dfdTemp)


            Dim sRelationship As String = String.Empty
            If Not String.IsNullOrEmpty("Relationship") Then
                If Not IsDBNull(rdrSrc("Relationship")) Then
                    sRelationship = Trim(rdrSrc("Relationship"))
                End If
            End If
            ' A literal NONE is treated the same as a missing value, so both a DBNull Relationship
            ' and the text NONE reach the cleaner as an empty HowRelated.
            If String.IsNullOrEmpty(sRelationship) Or sRelationship = "NONE" Then
                sRelationship = String.Empty
            End If

            dfdTemp = New DirtyFieldData
            dfdTemp.DataType = ConvertedDataType.String
            dfdTemp.FieldName = "HowRelated"
            dfdTemp.SingleValue = sRelationship
            lstLicenseDirtyData.Add(dfdTemp)

            Dim sCeremonyCounty As String = String.Empty
            If Not String.IsNullOrEmpty("Ceremony: County") Then
                If Not IsDBNull(rdrSrc("Ceremony: County")) Then
                    sCeremonyCounty = Trim(rdrSrc("Ceremony: County"))
                End If
            End If

            dfdTemp = New DirtyFieldData
            dfdTemp.DataType = ConvertedDataType.String
            dfdTemp.FieldName = "CeremonyCounty"
            dfdTemp.SingleValue = sCeremonyCounty
            lstLicenseDirtyData.Add(dfdTemp)

            Dim sCeremonyCity As String = String.Empty
            If Not String.IsNullOrEmpty("Ceremony: City, Village, or Town") Then
                If Not IsDBNull(rdrSrc("Ceremony: City, Village, or Town")) Then
                    sCeremonyCity = Trim(rdrSrc("Ceremony: City, Village, or Town"))
                End If
            End If

            dfdTemp = New DirtyFieldData
            dfdTemp.DataType = ConvertedDataType.String
            dfdTemp.FieldName = "CeremonyCity"
            dfdTemp.SingleValue = sCeremonyCity
            lstLicenseDirtyData.Add(dfdTemp)

            Dim sResidenceStreet As String = String.Empty
            ' The four Post Marriage address columns become the license's residence street, city,
            ' state and zip after cleaning.
            If Not String.IsNullOrEmpty("Post Marriage: Street Address") Then
                If Not IsDBNull(rdrSrc("Post Marriage: Street Address")) Then
                    sResidenceStreet = Trim(rdrSrc("Post Marriage: Street Address"))
                End If
            End If

            dfdTemp = New DirtyFieldData
            dfdTemp.DataType = ConvertedDataType.String
            dfdTemp.FieldName = "ResidenceStreet"
            dfdTemp.SingleValue = sResidenceStreet
            lstLicenseDirtyData.Add(dfdTemp)

            Dim sResidenceCity As String = String.Empty
            If Not String.IsNullOrEmpty("Post Marriage: City") Then
                If Not IsDBNull(rdrSrc("Post Marriage: City")) Then
                    sResidenceCity = Trim(rdrSrc("Post Marriage: City"))
                End If
            End If

            dfdTemp = New DirtyFieldData
            dfdTemp.DataType = ConvertedDataType.String
            dfdTemp.FieldName = "ResidenceCity"
            dfdTemp.SingleValue = sResidenceCity
            lstLicenseDirtyData.Add(dfdTemp)


            Dim sResidenceState As String = String.Empty
            If Not String.IsNullOrEmpty("Post Marriage: State") Then
                If Not IsDBNull(rdrSrc("Post Marriage: State")) Then
                    sResidenceState = Trim(rdrSrc("Post Marriage: State"))
                End If
            End If


            dfdTemp = New DirtyFieldData
            dfdTemp.DataType = ConvertedDataType.String
            dfdTemp.FieldName = "ResidenceState"
            dfdTemp.SingleValue = sResidenceState
            lstLicenseDirtyData.Add(dfdTemp)

            Dim sResidenceZip As String = String.Empty
            If Not String.IsNullOrEmpty("Post Marriage: Zipcode") Then
                If Not IsDBNull(rdrSrc("Post Marriage: Zipcode")) Then
                    sResidenceZip = Trim(rdrSrc("Post Marriage: Zipcode"))
                End If
            End If

            dfdTemp = New DirtyFieldData
            dfdTemp.DataType = ConvertedDataType.String
            dfdTemp.FieldName = "ResidenceZip"
            dfdTemp.SingleValue = sResidenceZip
            lstLicenseDirtyData.Add(dfdTemp)

            ' The progress text shows the raw user document number, before any cleaning.
            UpdateStatus("Converting marriage license " & sDocNumber, False)

            ' The cleaner returns the typed license values used below; nothing has been written to
            ' the destination for the current row before this point.
            drCleanedUpData = MarriageLicenseTextCleaner.Clean(lstLicenseDirtyData)

            ' Reset per row so a value from the previous license cannot leak into this one before
            ' it is looked up again.
            iPreviousMaritalStatusID = 0
            iCurrentMaritalStatusID = 0

            '-----------------------------
            'Create the new marriage application
            '-----------------------------
            Dim lMarriageLicenses As New List(Of ConversionStorage.Domain.MarriageLicense)

            ' Fields this source does not supply are set explicitly: ReceiptID, IssuedBy and
            ' RecordedDocID to 0, and the title and location texts to empty strings.
            Dim NewMarriageLicense As New ConversionStorage.Domain.MarriageLicense

            ' The destination document ID is looked up through GetDocID by the cleaned license
            ' number. The cleaned number, not the raw doc_no, links the new license to its
            ' document.
            NewMarriageLicense.DocID = GetDocID(conDest, drCleanedUpData.LicenseNumber)
            NewMarriageLicense.ReceiptID = 0
            NewMarriageLicense.LicenseNumber = drCleanedUpData.LicenseNumber
            NewMarriageLicense.IssuedBy = 0
            NewMarriageLicense.ApplicationDate = drCleanedUpData.ApplicationDate
            NewMarriageLicense.IssuedByCounty = drCleanedUpData.IssuedByCounty
            NewMarriageLicense.CeremonyCounty = drCleanedUpData.IssuedByCounty
            NewMarriageLicense.CeremonyType = drCleanedUpData.CeremonyType
            NewMarriageLicense.RecordedDocID = 0
            NewMarriageLicense.AreApplicantsRelated = drCleanedUpData.AreApplicantsRelated
            NewMarriageLicense.HowRelated = drCleanedUpData.HowRelated
            NewMarriageLicense.IssuedByTitle = String.Empty
            NewMarriageLicense.MarriageLocation = String.Empty
            NewMarriageLicense.CeremonyCity = drCleanedUpData.CeremonyCity
            NewMarriageLicense.CeremonyState = drCleanedUpData.CeremonyState
            NewMarriageLicense.RecordedByTitle = String.Empty
            NewMarriageLicense.MarriageDate = drCleanedUpData.MarriageDate
            NewMarriageLicense.ResidenceStreet = drCleanedUpData.ResidenceStreet
            NewMarriageLicense.ResidenceCity = drCleanedUpData.ResidenceCity
            ' The residence state is stored as an ID obtained from GetStateID, while street, city
            ' and zip stay as text.
            NewMarriageLicense.ResidenceState = GetStateID(conDest, drCleanedUpData.ResidenceState)
            NewMarriageLicense.ResidenceZip = drCleanedUpData.ResidenceZip
            NewMarriageLicense.RecordedDate = drCleanedUpData.RecordedDate

            ' StoreLicenses takes a list, so the single license is wrapped in a one-element list
            ' that is built anew for every row.
            lMarriageLicenses.Add(NewMarriageLicense)

            ' StoreLicenses is not given conDest and no return value is used; the new key is read
            ' back afterwards by table name.
            ConversionStorage.DataController.MarriageLicense.StoreLicenses(lMarriageLicenses)


            'get the new license ID
            sSQL = "SELECT IDENT_CURRENT('MarriageLicenses')"
            ' IDENT_CURRENT returns the last identity value generated for MarriageLicenses in any
            ' session, so it reports the row written by StoreLicenses whichever connection that
            ' call used. Val on the result joined with an empty string turns a null result into 0.
            cmdDest.CommandText = sSQL
            iNewLicenseID = Val(cmdDest.ExecuteScalar & "")

            Dim sPrevLastName As String
            Dim sPrevFirstName As String
            Dim sPrevMiddleName As String

            sPrevLastName = String.Empty
            sPrevFirstName = String.Empty
            sPrevMiddleName = String.Empty

            Dim sRace As String
            Dim iMarriageCount As Integer


            ' Fresh list for the bride. Its entries mirror the groom's list built later and differ
            ' only in the source column names and in the Type value.
            lstPartyDirtyData = New List(Of DirtyFieldData)

            Dim sResidenceCounty As String = String.Empty
            ' Bride residence county; the cleaned County property is what ends up as the party's
            ' ResidenceCounty.
            If Not String.IsNullOrEmpty("Bride: Residence County") Then
                If Not IsDBNull(rdrSrc("Bride: Residence County")) Then
                    sResidenceCounty = Trim(rdrSrc("Bride: Residence County"))
                End If
            End If

            dfdTemp = New DirtyFieldData
            dfdTemp.DataType = ConvertedDataType.String
            dfdTemp.FieldName = "ResidenceCounty"
            dfdTemp.SingleValue = sResidenceCounty
            lstPartyDirtyData.Add(dfdTemp)

            Dim sBirthCity As String = String.Empty
            If Not String.IsNullOrEmpty("Bride: Birth City") Then
                If Not IsDBNull(rdrSrc("Bride: Birth City")) Then
                    sBirthCity = Trim(rdrSrc("Bride: Birth City"))
                End If
            End If

            dfdTemp = New DirtyFieldData
            dfdTemp.DataType = ConvertedDataType.String
            dfdTemp.FieldName = "BirthPlace"
            dfdTemp.SingleValue = sBirthCity
            lstPartyDirtyData.Add(dfdTemp)

            'RACE
            sRace = String.Empty
            If Not String.IsNullOrEmpty("Bride: Race") Then
                If Not IsDBNull(rdrSrc("Bride: Race")) Then
                    sRace = Trim(rdrSrc("Bride: Race"))
                End If
            End If

            dfdTemp = New DirtyFieldData
            dfdTemp.DataType = ConvertedDataType.String
            dfdTemp.FieldName = "Race"
            dfdTemp.SingleValue = sRace
            lstPartyDirtyData.Add(dfdTemp)

            'Marriage Count
            iMarriageCount = 0
            If Not String.IsNullOrEmpty("Bride: Number of Previous Marriages (1,2,3,...)") Then
                If Not IsDBNull(rdrSrc("Bride: Number of Previous Marriages (1,2,3,...)")) Then
                    ' Val reads the leading numeric part of the text, so a value such as 2nd gives
                    ' 2 and text with no leading digits gives 0.
                    iMarriageCount = Val(rdrSrc("Bride: Number of Previous Marriages (1,2,3,...)") & "")
                End If
            End If

            ' One is added so the stored count includes this marriage: a null or 0 previous count
            ' gives 1, and a source value of 2 gives 3.
            iMarriageCount = iMarriageCount + 1

            dfdTemp = New DirtyFieldData
            dfdTemp.DataType = ConvertedDataType.Numeric
            dfdTemp.FieldName = "MarriageCount"
            ' Passed as a number with the Numeric type, unlike the other party fields, which are
            ' strings or dates.
            dfdTemp.SingleValue = iMarriageCount
            lstPartyDirtyData.Add(dfdTemp)

            Dim sDateEnded As String = String.Empty
            ' The end date is kept as raw text here; parsing it into a date is left to the cleaner
            ' through the Date type.
            If Not String.IsNullOrEmpty("Bride: Last Marriage: End Date (MM/DD/YYYY)") Then
                If Not IsDBNull(rdrSrc("Bride: Last Marriage: End Date (MM/DD/YYYY)")) Then
                    sDateEnded = Trim(rdrSrc("Bride: Last Marriage: End Date (MM/DD/YYYY)"))
                End If
            End If

            dfdTemp = New DirtyFieldData
            dfdTemp.DataType = ConvertedDataType.Date
            dfdTemp.FieldName = "DateEnded"
            dfdTemp.SingleValue = sDateEnded
            lstPartyDirtyData.Add(dfdTemp)

            Dim sEndReason As String = String.Empty
            If Not String.IsNullOrEmpty("Bride: Last Marriage: Death, Dissolution or Invalidity") Then
                If Not IsDBNull(rdrSrc("Bride: Last Marriage: Death, Dissolution or Invalidity")) Then
                    sEndReason = Trim(rdrSrc("Bride: Last Marriage: Death, Dissolution or Invalidity"))
                End If
            End If

            dfdTemp = New DirtyFieldData
            dfdTemp.DataType = ConvertedDataType.String
            dfdTemp.FieldName = "EndReason"
            dfdTemp.SingleValue = sEndReason
            lstPartyDirtyData.Add(dfdTemp)

            Dim sPreviousMarriageLocation As String = String.Empty
            If Not String.IsNullOrEmpty("Bride: Last Marriage: County") Then
                If Not IsDBNull(rdrSrc("Bride: Last Marriage: County")) Then
                    sPreviousMarriageLocation = Trim(rdrSrc("Bride: Last Marriage: County"))
                End If
            End If

            dfdTemp = New DirtyFieldData
            dfdTemp.DataType = ConvertedDataType.String
            dfdTemp.FieldName = "PreviousMarriageLocation"
            dfdTemp.SingleValue = sPreviousMarriageLocation
            lstPartyDirtyData.Add(dfdTemp)


            'PREVIOUS NAMES

            Dim sPrevName = String.Empty
            ' The Previous name columns are sent as PreviousLastName, PreviousFirstName and
            ' PreviousMiddleName; their cleaned versions take priority for the party's main name
            ' fields below.
            If Not String.IsNullOrEmpty("Bride: Previous Last Name") Then
                If Not IsDBNull(rdrSrc("Bride: Previous Last Name")) Then
                    sPrevName = Trim(rdrSrc("Bride: Previous Last Name"))
                End If
            End If

            dfdTemp = New DirtyFieldData
            dfdTemp.DataType = ConvertedDataType.String
            dfdTemp.FieldName = "PreviousLastName"
            dfdTemp.SingleValue = sPrevName
            lstPartyDirtyData.Add(dfdTemp)

            'PREVIOUS NAMES

            Dim sPrevFName = String.Empty
            If Not String.IsNullOrEmpty("Bride: Previous First Name") Then
                If Not IsDBNull(rdrSrc("Bride: Previous First Name")) Then
                    sPrevFName = Trim(rdrSrc("Bride: Previous First Name"))
                End If
            End If

            dfdTemp = New DirtyFieldData
            dfdTemp.DataType = ConvertedDataType.String
            dfdTemp.FieldName = "PreviousFirstName"
            dfdTemp.SingleValue = sPrevFName
            lstPartyDirtyData.Add(dfdTemp)

            'PREVIOUS NAMES

            Dim sPrevMName = String.Empty
            If Not String.IsNullOrEmpty("Bride: Previous Middle Name") Then
                If Not IsDBNull(rdrSrc("Bride: Previous Middle Name")) Then
                    sPrevMName = Trim(rdrSrc("Bride: Previous Middle Name"))
                End If
            End If

            dfdTemp = New DirtyFieldData
            dfdTemp.DataType = ConvertedDataType.String
            dfdTemp.FieldName = "PreviousMiddleName"
            dfdTemp.SingleValue = sPrevMName
            lstPartyDirtyData.Add(dfdTemp)

            'POST-MARRIAgE
            Dim sBLastName As String = String.Empty
            ' The Post Marriage name columns are sent as the Alt name fields. They are stored as
            ' the party's Alt names and also serve as the fallback main name when no previous name
            ' is present.
            If Not String.IsNullOrEmpty("Post Marriage: Bride: Last Name") Then
                If Not IsDBNull(rdrSrc("Post Marriage: Bride: Last Name")) Then
                    sBLastName = Trim(rdrSrc("Post Marriage: Bride: Last Name"))
                End If
            End If

            dfdTemp = New DirtyFieldData
            dfdTemp.DataType = ConvertedDataType.String
            dfdTemp.FieldName = "AltLastName"
            dfdTemp.SingleValue = sBLastName
            lstPartyDirtyData.Add(dfdTemp)

            Dim sBFirstName As String = String.Empty
            If Not String.IsNullOrEmpty("Post Marriage: Bride: First Name") Then
                If Not IsDBNull(rdrSrc("Post Marriage: Bride: First Name")) Then
                    sBFirstName = Trim(rdrSrc("Post Marriage: Bride: First Name"))
                End If
            End If

            dfdTemp = New DirtyFieldData
            dfdTemp.DataType = ConvertedDataType.String
            dfdTemp.FieldName = "AltFirstName"
            dfdTemp.SingleValue = sBFirstName
            lstPartyDirtyData.Add(dfdTemp)

            Dim sBMName As String = String.Empty
            If Not String.IsNullOrEmpty("Post Marriage: Bride: Middle Name") Then
                If Not IsDBNull(rdrSrc("Post Marriage: Bride: Middle Name")) Then
                    sBMName = Trim(rdrSrc("Post Marriage: Bride: Middle Name"))
                End If
            End If

            dfdTemp = New DirtyFieldData
            dfdTemp.DataType = ConvertedDataType.String
            dfdTemp.FieldName = "AltMiddleName"
            dfdTemp.SingleValue = sBMName
            lstPartyDirtyData.Add(dfdTemp)

            Dim sFelon As String = String.Empty
            ' The Y/N indicator is passed as text; turning it into the HasFelonyConviction value
            ' is left to the cleaner.
            If Not String.IsNullOrEmpty("Bride: Felon Indicator (Y/N)") Then
                If Not IsDBNull(rdrSrc("Bride: Felon Indicator (Y/N)")) Then
                    sFelon = Trim(rdrSrc("Bride: Felon Indicator (Y/N)"))
                End If
            End If

            dfdTemp = New DirtyFieldData
            dfdTemp.DataType = ConvertedDataType.String
            dfdTemp.FieldName = "HasFelonyConviction"
            dfdTemp.SingleValue = sFelon
            lstPartyDirtyData.Add(dfdTemp)

            Dim sFelonLoc As String = String.Empty
            If Not String.IsNullOrEmpty("Bride: Felony Jurisdiction") Then
                If Not IsDBNull(rdrSrc("Bride: Felony Jurisdiction")) Then
                    sFelonLoc = Trim(rdrSrc("Bride: Felony Jurisdiction"))
                End If
            End If

            dfdTemp = New DirtyFieldData
            dfdTemp.DataType = ConvertedDataType.String
            dfdTemp.FieldName = "FelonyLocation"
            dfdTemp.SingleValue = sFelonLoc
            lstPartyDirtyData.Add(dfdTemp)

            ' Type 2 marks this party as the bride, and the groom's list carries 1; the cleaned
            ' PartyType is what is stored on the party.
            dfdTemp = New DirtyFieldData
            dfdTemp.DataType = ConvertedDataType.Numeric
            dfdTemp.FieldName = "Type"
            dfdTemp.SingleValue = 2
            lstPartyDirtyData.Add(dfdTemp)

            '-----------------------------
            'Create the female party
            '-----------------------------
            Dim lParties As New List(Of ConversionStorage.Domain.MarriageParty)

            ' The bride's cleaned values supply the end-reason and race lookups and every mapped
            ' party field below.
            drCleanedUpFemale = MarriagePartyTextCleaner.Clean(lstPartyDirtyData)

            ' A result of 0 is treated as no matching MarriageEndReasons row. In that case the
            ' reason is inserted as active and looked up again, so the new row's ID is used.
            iPreviousMaritalStatusID = GetEndReasonID(conDest, drCleanedUpFemale.PreviousEndReason)

            If iPreviousMaritalStatusID = 0 Then
                'create new ID
                sSQL = "INSERT INTO MarriageEndReasons ([Reason], [Active]) VALUES ('" & SqlSafe(drCleanedUpFemale.PreviousEndReason) & "', 1)"
                cmdDest.CommandText = sSQL
                cmdDest.ExecuteNonQuery()
                'Get the newly added ID
                iPreviousMaritalStatusID = GetEndReasonID(conDest, drCleanedUpFemale.PreviousEndReason)
            End If

            '---------------------------------
            'Deal with race
            '---------------------------------
            iRaceID = GetRaceID(conDest, drCleanedUpFemale.Race)
            ' The same find-or-add pattern as for the end reasons, applied to MarriageRaces: a
            ' race text with no ID is inserted as active and then looked up again.
            If iRaceID = 0 Then
                'Need to add this race type
                sSQL = "INSERT INTO MarriageRaces ([Race], [Active]) VALUES ('" & SqlSafe(drCleanedUpFemale.Race) & "', 1)"
                cmdDest.CommandText = sSQL
                cmdDest.ExecuteNonQuery()
                iRaceID = GetRaceID(conDest, drCleanedUpFemale.Race)
            End If

            'Create a female party
            FemaleParty = New ConversionStorage.Domain.MarriageParty
            ' Links the bride to the license whose identity was read back above; this has to
            ' follow StoreLicenses for that key to exist.
            FemaleParty.LicenseID = iNewLicenseID
            FemaleParty.Type = drCleanedUpFemale.PartyType
            ' A previous name wins when the cleaner returns one; otherwise the post-marriage name
            ' is used. For example, previous last name Smith with post-marriage Jones gives
            ' LastName Smith, while an empty previous last name gives Jones. Each of the three
            ' name parts is chosen independently.
            FemaleParty.LastName = If(String.IsNullOrEmpty(drCleanedUpFemale.PrevLastName), drCleanedUpFemale.AltLastName, drCleanedUpFemale.PrevLastName)
            FemaleParty.FirstName = If(String.IsNullOrEmpty(drCleanedUpFemale.PrevFirstName), drCleanedUpFemale.AltFirstName, drCleanedUpFemale.PrevFirstName)
            FemaleParty.MiddleName = If(String.IsNullOrEmpty(drCleanedUpFemale.PrevMiddleName), drCleanedUpFemale.AltMiddleName, drCleanedUpFemale.PrevMiddleName)
            FemaleParty.MarriageCount = drCleanedUpFemale.MarriageCount
            ' Fields this source does not provide are filled with String.Empty or 0, including the
            ' parent names and birthplaces on the party itself. Parent names are written instead
            ' as separate MarriagePartyParents rows below.
            FemaleParty.CourtType = String.Empty
            FemaleParty.ResidenceCounty = drCleanedUpFemale.County
            FemaleParty.BirthPlace = drCleanedUpFemale.BirthPlace
            FemaleParty.RaceID = iRaceID
            FemaleParty.DateEnded = drCleanedUpFemale.DateEnded
            ' EndReasonID and RaceID hold the destination lookup IDs found or created above, not
            ' the raw text.
            FemaleParty.EndReasonID = iPreviousMaritalStatusID
            FemaleParty.MaidenName = String.Empty
            FemaleParty.MaritalStatus = String.Empty
            FemaleParty.ProofDescription = String.Empty
            FemaleParty.MaritalStatusID = 0
            FemaleParty.SSN = String.Empty
            FemaleParty.PreviousMarriageLocation = drCleanedUpFemale.PreviousMarriageLocation
            FemaleParty.FatherBirthLocation = String.Empty
            FemaleParty.FatherName = String.Empty
            FemaleParty.FatherPOB = 0
            FemaleParty.MotherBirthLocation = String.Empty
            FemaleParty.MotherName = String.Empty
            FemaleParty.MotherPOB = 0
            FemaleParty.Street = String.Empty
            FemaleParty.City = String.Empty
            FemaleParty.State = 0
            FemaleParty.Zip = String.Empty
            FemaleParty.AltCity = String.Empty
            FemaleParty.AltCounty = String.Empty
            FemaleParty.BirthName = String.Empty
            FemaleParty.AltFirstName = drCleanedUpFemale.AltFirstName
            FemaleParty.AltMiddleName = drCleanedUpFemale.AltMiddleName
            FemaleParty.AltLastName = drCleanedUpFemale.AltLastName
            FemaleParty.FelonyLocation = drCleanedUpFemale.FelonyLocation
            FemaleParty.HasFelonyConviction = drCleanedUpFemale.HasFelonyConviction

            lParties.Add(FemaleParty)
            ' Stored through the same one-element-list pattern as the license.
            ConversionStorage.DataController.MarriageParty.StoreMarriageParties(lParties)


            ' The bride's new party ID is read back the same way as the license ID and keys her
            ' parent rows.
            sSQL = "SELECT IDENT_CURRENT ('MarriageParties')"
            cmdDest.CommandText = sSQL
            iFemalePartyID = Val(cmdDest.ExecuteScalar & "")


            '-----------------------------
            'Deal with female parents
            '-----------------------------
            'Female father
            dtPar = New DataTable
            ' Section 2 with rec_type F selects the bride's father; the groom's parents use
            ' section 1, and M selects mothers. iDocNumSrc came from Val on doc_no, so a null
            ' doc_no gives 0 and a value such as 123A gives 123 in this filter.
            sSQL = "SELECT * FROM VS_PARTY_PARENTS WHERE doc_no = " & iDocNumSrc & " AND section = 2 and rec_type = 'F'"
            cmdSrcPar.CommandText = sSQL
            daSrc.SelectCommand = cmdSrcPar
            daSrc.Fill(dtPar)

            ' Every matching source row is examined, so more than one father row produces more
            ' than one parent row.
            For Each drTemp In dtPar.Rows
                Dim sTempFN As String = ""
                Dim sTempMN As String = ""
                Dim sTempLN As String = ""

                If Not IsDBNull(drTemp("FirstName")) Then
                    sTempFN = Trim(drTemp("FirstName"))
                End If

                If Not IsDBNull(drTemp("MiddleName")) Then
                    sTempMN = Trim(drTemp("MiddleName"))
                End If

                If Not IsDBNull(drTemp("LastName")) Then
                    sTempLN = Trim(drTemp("LastName"))
                End If

                ' A parent row is written only when its last name is present; missing first or
                ' middle names are stored as empty strings.
                If Not String.IsNullOrEmpty(sTempLN) Then
                    ' Type 1 marks a father and 2 a mother in MarriagePartyParents, matching
                    ' rec_type F and M in the source.
                    sSQL = "INSERT INTO MarriagePartyParents ([PartyID], [FirstName], [MiddleName], [LastName], [Type]) " _
                     & "VALUES (" & iFemalePartyID & ", '" & SqlSafe(sTempFN) & "', '" & SqlSafe(sTempMN) & "', '" & SqlSafe(sTempLN) & "', " & 1 & ")"
                    cmdDest.CommandText = sSQL
                    cmdDest.ExecuteNonQuery()
                End If
            Next

            'Female mother
            dtPar = New DataTable
            ' The table was replaced just before this query, so the father rows from the previous
            ' Fill are not iterated again as mothers.
            sSQL = "SELECT * FROM VS_PARTY_PARENTS WHERE doc_no = " & iDocNumSrc & " AND section = 2 and rec_type = 'M'"
            cmdSrcPar.CommandText = sSQL
            daSrc.SelectCommand = cmdSrcPar
            daSrc.Fill(dtPar)

            For Each drTemp In dtPar.Rows
                Dim sTempFN As String = ""
                Dim sTempMN As String = ""
                Dim sTempLN As String = ""

                If Not IsDBNull(drTemp("FirstName")) Then
                    sTempFN = Trim(drTemp("FirstName"))
                End If

                If Not IsDBNull(drTemp("MiddleName")) Then
                    sTempMN = Trim(drTemp("MiddleName"))
                End If

                If Not IsDBNull(drTemp("LastName")) Then
                    sTempLN = Trim(drTemp("LastName"))
                End If

                If Not String.IsNullOrEmpty(sTempLN) Then
                    ' Type 2 records this parent row as the mother.
                    sSQL = "INSERT INTO MarriagePartyParents ([PartyID], [FirstName], [MiddleName], [LastName], [Type]) " _
                         & "VALUES (" & iFemalePartyID & ", '" & SqlSafe(sTempFN) & "', '" & SqlSafe(sTempMN) & "', '" & SqlSafe(sTempLN) & "', " & 2 & ")"
                    cmdDest.CommandText = sSQL
                    cmdDest.ExecuteNonQuery()
                End If
            Next


            ' The groom is converted with the same steps as the bride, using his own dirty list,
            ' IDs and party object.
            Dim lstPartyDirtyDataMale As New List(Of DirtyFieldData)
            Dim MaleParty As ConversionStorage.Domain.MarriageParty
            Dim iMaleRaceID As Integer
            Dim iMalePartyID As Integer
            Dim iMalePreviousMaritalStatusID As Integer

            ' Variables shared with the bride's section are reset first. Without this, a DBNull
            ' groom column would leave the bride's value in place and send it as the groom's.
            sResidenceCounty = String.Empty
            If Not String.IsNullOrEmpty("Groom: Residence County") Then
                If Not IsDBNull(rdrSrc("Groom: Residence County")) Then
                    sResidenceCounty = Trim(rdrSrc("Groom: Residence County"))
                End If
            End If

            dfdTemp = New DirtyFieldData
            dfdTemp.DataType = ConvertedDataType.String
            dfdTemp.FieldName = "ResidenceCounty"
            dfdTemp.SingleValue = sResidenceCounty
            lstPartyDirtyDataMale.Add(dfdTemp)

            Dim sPlaceOfBirth As String = String.Empty
            If Not String.IsNullOrEmpty("Groom: Birth City") Then
                If Not IsDBNull(rdrSrc("Groom: Birth City")) Then
                    sPlaceOfBirth = Trim(rdrSrc("Groom: Birth City"))
                End If
            End If

            dfdTemp = New DirtyFieldData
            dfdTemp.DataType = ConvertedDataType.String
            dfdTemp.FieldName = "BirthPlace"
            dfdTemp.SingleValue = sPlaceOfBirth
            lstPartyDirtyDataMale.Add(dfdTemp)

            'RACE
            sRace = String.Empty
            If Not String.IsNullOrEmpty("Groom: Race") Then
                If Not IsDBNull(rdrSrc("Groom: Race")) Then
                    sRace = Trim(rdrSrc("Groom: Race"))
                End If
            End If

            dfdTemp = New DirtyFieldData
            dfdTemp.DataType = ConvertedDataType.String
            dfdTemp.FieldName = "Race"
            dfdTemp.SingleValue = sRace
            lstPartyDirtyDataMale.Add(dfdTemp)

            'Marriage Count
            iMarriageCount = 0
            If Not String.IsNullOrEmpty("Groom: Number of Previous Marriages (1,2,3,...)") Then
                If Not IsDBNull(rdrSrc("Groom: Number of Previous Marriages (1,2,3,...)")) Then
                    iMarriageCount = Val(rdrSrc("Groom: Number of Previous Marriages (1,2,3,...)") & "")
                End If
            End If

            ' Same count rule as for the bride: a null or 0 previous count becomes 1, and 1
            ' becomes 2.
            iMarriageCount = iMarriageCount + 1

            dfdTemp = New DirtyFieldData
            dfdTemp.DataType = ConvertedDataType.Numeric
            dfdTemp.FieldName = "MarriageCount"
            dfdTemp.SingleValue = iMarriageCount
            lstPartyDirtyDataMale.Add(dfdTemp)

            sDateEnded = String.Empty
            If Not String.IsNullOrEmpty("Groom: Last Marriage: End Date (MM/DD/YYYY)") Then
                If Not IsDBNull(rdrSrc("Groom: Last Marriage: End Date (MM/DD/YYYY)")) Then
                    sDateEnded = Trim(rdrSrc("Groom: Last Marriage: End Date (MM/DD/YYYY)"))
                End If
            End If

            dfdTemp = New DirtyFieldData
            dfdTemp.DataType = ConvertedDataType.Date
            dfdTemp.FieldName = "DateEnded"
            dfdTemp.SingleValue = sDateEnded
            lstPartyDirtyDataMale.Add(dfdTemp)

            sEndReason = String.Empty
            If Not String.IsNullOrEmpty("Groom: Last Marriage: Death, Dissolution or Invalidity") Then
                If Not IsDBNull(rdrSrc("Groom: Last Marriage: Death, Dissolution or Invalidity")) Then
                    sEndReason = Trim(rdrSrc("Groom: Last Marriage: Death, Dissolution or Invalidity"))
                End If
            End If

            dfdTemp = New DirtyFieldData
            dfdTemp.DataType = ConvertedDataType.String
            dfdTemp.FieldName = "EndReason"
            dfdTemp.SingleValue = sEndReason
            lstPartyDirtyDataMale.Add(dfdTemp)

            sPreviousMarriageLocation = String.Empty
            If Not String.IsNullOrEmpty("Groom: Last Marriage: County") Then
                If Not IsDBNull(rdrSrc("Groom: Last Marriage: County")) Then
                    sPreviousMarriageLocation = Trim(rdrSrc("Groom: Last Marriage: County"))
                End If
            End If

            dfdTemp = New DirtyFieldData
            dfdTemp.DataType = ConvertedDataType.String
            dfdTemp.FieldName = "PreviousMarriageLocation"
            dfdTemp.SingleValue = sPreviousMarriageLocation
            lstPartyDirtyDataMale.Add(dfdTemp)

            'PREVIOUS NAMES

            sPrevName = String.Empty
            If Not String.IsNullOrEmpty("Groom: Previous Last Name") Then
                If Not IsDBNull(rdrSrc("Groom: Previous Last Name")) Then
                    sPrevName = Trim(rdrSrc("Groom: Previous Last Name"))
                End If
            End If

            dfdTemp = New DirtyFieldData
            dfdTemp.DataType = ConvertedDataType.String
            dfdTemp.FieldName = "PreviousLastName"
            dfdTemp.SingleValue = sPrevName
            lstPartyDirtyDataMale.Add(dfdTemp)

            'PREVIOUS NAMES

            sPrevFName = String.Empty
            If Not String.IsNullOrEmpty("Groom: Previous First Name") Then
                If Not IsDBNull(rdrSrc("Groom: Previous First Name")) Then
                    sPrevFName = Trim(rdrSrc("Groom: Previous First Name"))
                End If
            End If

            dfdTemp = New DirtyFieldData
            dfdTemp.DataType = ConvertedDataType.String
            dfdTemp.FieldName = "PreviousFirstName"
            dfdTemp.SingleValue = sPrevFName
            lstPartyDirtyDataMale.Add(dfdTemp)

            'PREVIOUS NAMES

            sPrevMName = String.Empty
            If Not String.IsNullOrEmpty("Groom: Previous Middle Name") Then
                If Not IsDBNull(rdrSrc("Groom: Previous Middle Name")) Then
                    sPrevMName = Trim(rdrSrc("Groom: Previous Middle Name"))
                End If
            End If

            dfdTemp = New DirtyFieldData
            dfdTemp.DataType = ConvertedDataType.String
            dfdTemp.FieldName = "PreviousMiddleName"
            dfdTemp.SingleValue = sPrevMName
            lstPartyDirtyDataMale.Add(dfdTemp)

            'POST-MARRIAgE
            sBLastName = String.Empty
            If Not String.IsNullOrEmpty("Post Marriage: Groom: Last Name") Then
                If Not IsDBNull(rdrSrc("Post Marriage: Groom: Last Name")) Then
                    sBLastName = Trim(rdrSrc("Post Marriage: Groom: Last Name"))
                End If
            End If

            dfdTemp = New DirtyFieldData
            dfdTemp.DataType = ConvertedDataType.String
            dfdTemp.FieldName = "AltLastName"
            dfdTemp.SingleValue = sBLastName
            lstPartyDirtyDataMale.Add(dfdTemp)

            sBFirstName = String.Empty
            If Not String.IsNullOrEmpty("Post Marriage: Groom: First Name") Then
                If Not IsDBNull(rdrSrc("Post Marriage: Groom: First Name")) Then
                    sBFirstName = Trim(rdrSrc("Post Marriage: Groom: First Name"))
                End If
            End If

            dfdTemp = New DirtyFieldData
            dfdTemp.DataType = ConvertedDataType.String
            dfdTemp.FieldName = "AltFirstName"
            dfdTemp.SingleValue = sBFirstName
            lstPartyDirtyDataMale.Add(dfdTemp)

            sBMName = String.Empty
            If Not String.IsNullOrEmpty("Post Marriage: Groom: Middle Name") Then
                If Not IsDBNull(rdrSrc("Post Marriage: Groom: Middle Name")) Then
                    sBMName = Trim(rdrSrc("Post Marriage: Groom: Middle Name"))
                End If
            End If

            dfdTemp = New DirtyFieldData
            dfdTemp.DataType = ConvertedDataType.String
            dfdTemp.FieldName = "AltMiddleName"
            dfdTemp.SingleValue = sBMName
            lstPartyDirtyDataMale.Add(dfdTemp)

            sFelon = String.Empty
            If Not String.IsNullOrEmpty("Groom: Felon Indicator (Y/N)") Then
                If Not IsDBNull(rdrSrc("Groom: Felon Indicator (Y/N)")) Then
                    sFelon = Trim(rdrSrc("Groom: Felon Indicator (Y/N)"))
                End If
            End If

            dfdTemp = New DirtyFieldData
            dfdTemp.DataType = ConvertedDataType.String
            dfdTemp.FieldName = "HasFelonyConviction"
            dfdTemp.SingleValue = sFelon
            lstPartyDirtyDataMale.Add(dfdTemp)

            sFelonLoc = String.Empty
            If Not String.IsNullOrEmpty("Groom: Felony Jurisdiction") Then
                If Not IsDBNull(rdrSrc("Groom: Felony Jurisdiction")) Then
                    sFelonLoc = Trim(rdrSrc("Groom: Felony Jurisdiction"))
                End If
            End If

            dfdTemp = New DirtyFieldData
            dfdTemp.DataType = ConvertedDataType.String
            dfdTemp.FieldName = "FelonyLocation"
            dfdTemp.SingleValue = sFelonLoc
            lstPartyDirtyDataMale.Add(dfdTemp)

            dfdTemp = New DirtyFieldData
            dfdTemp.DataType = ConvertedDataType.Numeric
            dfdTemp.FieldName = "Type"
            ' Type 1 marks the groom.
            dfdTemp.SingleValue = 1
            lstPartyDirtyDataMale.Add(dfdTemp)


            '-----------------------------
            'Create the male party
            '-----------------------------
            Dim lMaleParty As New List(Of ConversionStorage.Domain.MarriageParty)

            ' Cleaned the same way as the bride; its results feed only the groom's lookups and
            ' party.
            Dim drCleanedUpMaleParty As CleanedUpMarriageParty = MarriagePartyTextCleaner.Clean(lstPartyDirtyDataMale)

            ' The same find-or-add pattern on MarriageEndReasons as for the bride, with a separate
            ' ID variable so the bride's value is never reused.
            iMalePreviousMaritalStatusID = GetEndReasonID(conDest, drCleanedUpMaleParty.PreviousEndReason)

            If iMalePreviousMaritalStatusID = 0 Then
                'create new ID
                sSQL = "INSERT INTO MarriageEndReasons ([Reason], [Active]) VALUES ('" & SqlSafe(drCleanedUpMaleParty.PreviousEndReason) & "', 1)"
                cmdDest.CommandText = sSQL
                cmdDest.ExecuteNonQuery()
                'Get the newly added ID
                iMalePreviousMaritalStatusID = GetEndReasonID(conDest, drCleanedUpMaleParty.PreviousEndReason)
            End If

            '---------------------------------
            'Deal with race
            '---------------------------------
            iMaleRaceID = GetRaceID(conDest, drCleanedUpMaleParty.Race)
            If iMaleRaceID = 0 Then
                'Need to add this race type
                sSQL = "INSERT INTO MarriageRaces ([Race], [Active]) VALUES ('" & SqlSafe(drCleanedUpMaleParty.Race) & "', 1)"
                cmdDest.CommandText = sSQL
                cmdDest.ExecuteNonQuery()
                iMaleRaceID = GetRaceID(conDest, drCleanedUpMaleParty.Race)
            End If

            'Male Marriage Party
            MaleParty = New ConversionStorage.Domain.MarriageParty
            ' Both parties share the same LicenseID, which ties the pair to one license.
            MaleParty.LicenseID = iNewLicenseID
            MaleParty.Type = drCleanedUpMaleParty.PartyType
            ' Same name precedence as for the bride: a cleaned previous name beats the
            ' post-marriage name, part by part.
            MaleParty.LastName = If(String.IsNullOrEmpty(drCleanedUpMaleParty.PrevLastName), drCleanedUpMaleParty.AltLastName, drCleanedUpMaleParty.PrevLastName)
            MaleParty.FirstName = If(String.IsNullOrEmpty(drCleanedUpMaleParty.PrevFirstName), drCleanedUpMaleParty.AltFirstName, drCleanedUpMaleParty.PrevFirstName)
            MaleParty.MiddleName = If(String.IsNullOrEmpty(drCleanedUpMaleParty.PrevMiddleName), drCleanedUpMaleParty.AltMiddleName, drCleanedUpMaleParty.PrevMiddleName)
            MaleParty.MarriageCount = drCleanedUpMaleParty.MarriageCount
            MaleParty.CourtType = String.Empty
            MaleParty.ResidenceCounty = drCleanedUpMaleParty.County
            MaleParty.BirthPlace = drCleanedUpMaleParty.BirthPlace
            MaleParty.RaceID = iMaleRaceID
            MaleParty.DateEnded = drCleanedUpMaleParty.DateEnded
            MaleParty.EndReasonID = iMalePreviousMaritalStatusID
            MaleParty.MaidenName = String.Empty
            MaleParty.MaritalStatus = String.Empty
            MaleParty.ProofDescription = String.Empty
            MaleParty.MaritalStatusID = 0
            MaleParty.SSN = String.Empty
            MaleParty.PreviousMarriageLocation = drCleanedUpMaleParty.PreviousMarriageLocation
            MaleParty.FatherBirthLocation = String.Empty
            MaleParty.FatherName = String.Empty
            MaleParty.FatherPOB = 0
            MaleParty.MotherBirthLocation = String.Empty
            MaleParty.MotherName = String.Empty
            MaleParty.MotherPOB = 0
            MaleParty.Street = String.Empty
            MaleParty.City = String.Empty
            MaleParty.State = 0
            MaleParty.Zip = String.Empty
            MaleParty.AltCity = String.Empty
            MaleParty.AltCounty = String.Empty
            MaleParty.BirthName = String.Empty
            MaleParty.AltFirstName = drCleanedUpMaleParty.AltFirstName
            MaleParty.AltMiddleName = drCleanedUpMaleParty.AltMiddleName
            MaleParty.AltLastName = drCleanedUpMaleParty.AltLastName
            MaleParty.FelonyLocation = drCleanedUpMaleParty.FelonyLocation
            MaleParty.HasFelonyConviction = drCleanedUpMaleParty.HasFelonyConviction

            lMaleParty.Add(MaleParty)
            ' Stored separately from the bride and after her parents, so the identity read next
            ' belongs to the groom.
            ConversionStorage.DataController.MarriageParty.StoreMarriageParties(lMaleParty)

            ' Read back right after storing; the groom's parent rows are keyed with this ID.
            sSQL = "SELECT IDENT_CURRENT ('MarriageParties')"
            cmdDest.CommandText = sSQL
            iMalePartyID = Val(cmdDest.ExecuteScalar & "")


            '-----------------------------
            'Deal with male parents
            '-----------------------------
            'Male father
            dtPar = New DataTable
            ' Section 1 holds the groom's parents; F selects the father.
            sSQL = "SELECT * FROM VS_PARTY_PARENTS WHERE doc_no = " & iDocNumSrc & " AND section = 1 and rec_type = 'F'"
            cmdSrcPar.CommandText = sSQL
            daSrc.SelectCommand = cmdSrcPar
            daSrc.Fill(dtPar)

            For Each drTemp In dtPar.Rows
                Dim sTempFN As String = ""
                Dim sTempMN As String = ""
                Dim sTempLN As String = ""

                If Not IsDBNull(drTemp("FirstName")) Then
                    sTempFN = Trim(drTemp("FirstName"))
                End If

                If Not IsDBNull(drTemp("MiddleName")) Then
                    sTempMN = Trim(drTemp("MiddleName"))
                End If

                If Not IsDBNull(drTemp("LastName")) Then
                    sTempLN = Trim(drTemp("LastName"))
                End If

                ' Same rule as for the bride's parents: rows without a last name are skipped.
                If Not String.IsNullOrEmpty(sTempLN) Then
                    sSQL = "INSERT INTO MarriagePartyParents ([PartyID], [FirstName], [MiddleName], [LastName], [Type]) " _
                     & "VALUES (" & iMalePartyID & ", '" & SqlSafe(sTempFN) & "', '" & SqlSafe(sTempMN) & "', '" & SqlSafe(sTempLN) & "', " & 1 & ")"
                    cmdDest.CommandText = sSQL
                    cmdDest.ExecuteNonQuery()
                End If

            Next


            'Male mother
            dtPar = New DataTable
            ' M with section 1 selects the groom's mother; the table was replaced before this Fill
            ' for the same reason as for the bride's mother.
            sSQL = "SELECT * FROM VS_PARTY_PARENTS WHERE doc_no = " & iDocNumSrc & " AND section = 1 and rec_type = 'M'"
            cmdSrcPar.CommandText = sSQL
            daSrc.SelectCommand = cmdSrcPar
            daSrc.Fill(dtPar)

            For Each drTemp In dtPar.Rows
                Dim sTempFN As String = ""
                Dim sTempMN As String = ""
                Dim sTempLN As String = ""

                If Not IsDBNull(drTemp("FirstName")) Then
                    sTempFN = Trim(drTemp("FirstName"))
                End If

                If Not IsDBNull(drTemp("MiddleName")) Then
                    sTempMN = Trim(drTemp("MiddleName"))
                End If

                If Not IsDBNull(drTemp("LastName")) Then
                    sTempLN = Trim(drTemp("LastName"))
                End If

                If Not String.IsNullOrEmpty(sTempLN) Then
                    sSQL = "INSERT INTO MarriagePartyParents ([PartyID], [FirstName], [MiddleName], [LastName], [Type]) " _
                         & "VALUES (" & iMalePartyID & ", '" & SqlSafe(sTempFN) & "', '" & SqlSafe(sTempMN) & "', '" & SqlSafe(sTempLN) & "', " & 2 & ")"
                    cmdDest.CommandText = sSQL
                    cmdDest.ExecuteNonQuery()
                End If
            Next

            'WITNESSES
            Dim sWitness1 As String = String.Empty
            ' Witness names are read directly; DBNull leaves a name empty, and an empty name
            ' writes no row.
            Dim sWitness2 As String = String.Empty

            If Not IsDBNull(rdrSrc("Witness 1")) Then
                sWitness1 = Trim(rdrSrc("Witness 1"))
            End If

            If Not IsDBNull(rdrSrc("Witness 2")) Then
                sWitness2 = Trim(rdrSrc("Witness 2"))
            End If

            ' Each non-empty witness becomes its own MarriageWitnesses row on the new license, so
            ' a license gets zero, one or two witness rows.
            If Not String.IsNullOrEmpty(sWitness1) Then
                sSQL = "INSERT INTO MarriageWitnesses ([Name],[LicenseID], [Type]) VALUES ('" & SqlSafe(sWitness1) & "', " & iNewLicenseID & ", " & 1 & ")"
                cmdDest.CommandText = sSQL
                cmdDest.ExecuteNonQuery()
            End If

            If Not String.IsNullOrEmpty(sWitness2) Then
                sSQL = "INSERT INTO MarriageWitnesses ([Name], [LicenseID], [Type]) VALUES ('" & SqlSafe(sWitness2) & "', " & iNewLicenseID & ", " & 1 & ")"
                cmdDest.CommandText = sSQL
                cmdDest.ExecuteNonQuery()
            End If

            'OFFICIAL/CERT
            Dim sOfficialName As String = String.Empty
            ' Officiant details come from the Official 1 columns; a DBNull column leaves its text
            ' empty.
            Dim sOfficialTitle As String = String.Empty
            Dim sOfficialAddress As String = String.Empty
            Dim sCredStoredAt As String = String.Empty

            If Not IsDBNull(rdrSrc("Official 1: Name")) Then
                sOfficialName = Trim(rdrSrc("Official 1: Name"))
            End If

            If Not IsDBNull(rdrSrc("Official 1: Title")) Then
                sOfficialTitle = Trim(rdrSrc("Official 1: Title"))
            End If

            If Not IsDBNull(rdrSrc("Official 1: Address")) Then
                sOfficialAddress = Trim(rdrSrc("Official 1: Address"))
            End If

            If Not IsDBNull(rdrSrc("Official 1: Credentials Stored At")) Then
                sCredStoredAt = Trim(rdrSrc("Official 1: Credentials Stored At"))
            End If

            ' The officiant is written when any of address, name or title is present; credentials
            ' alone do not create a row. For example, a name with no title or address still gives
            ' one row, with empty Title and Street.
            If (Not String.IsNullOrEmpty(sOfficialAddress)) Or (Not String.IsNullOrEmpty(sOfficialName)) Or (Not String.IsNullOrEmpty(sOfficialTitle)) Then
                ' The officiant shares the MarriageWitnesses table with the witnesses and is told
                ' apart by Type 4; the address goes into Street and the credentials text into
                ' CredentialsRecorded.
                sSQL = "INSERT INTO MarriageWitnesses ([LicenseID], [Name], [Title], [Street], [Type], [CredentialsRecorded]) VALUES (" & iNewLicenseID & ", '" & SqlSafe(sOfficialName) & "', '" & SqlSafe(sOfficialTitle) & "', '" & SqlSafe(sOfficialAddress) & "', " & 4 & ", '" & SqlSafe(sCredStoredAt) & "')"
                cmdDest.CommandText = sSQL
                cmdDest.ExecuteNonQuery()
            End If

        Loop 'rdr

        ' The reader is closed and the commands disposed. The connections belong to the caller and
        ' stay open.
        rdrSrc.Close()
        cmdSrc.Dispose()
        cmdSrcPar.Dispose()

        ' cmdDest was used for every destination statement in the loop, so it is disposed only
        ' after the last row.
        cmdDest.Dispose()

    End Sub


#End Region

End Class
