Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports ConversionStorage
Imports ConversionStorage.Domain
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Converts every row of the source Death table into one Document, with the DEATH instrument,
    ''' one grantor built from the deceased's name, and up to two grantees built from the father's
    ''' and mother's names. Each document also gets "Converted" and "Created" log entries. conSrc
    ''' and conDest must both be open.
    ''' </summary>
    Sub ConvertDeath(ByVal conSrc As OleDbConnection, ByVal conDest As SqlConnection)
        ' Initialize some required queries for the conversion
        Dim cmdCount As New OleDbCommand
        Dim cmdDst As New SqlCommand
        Dim da As New OleDbDataAdapter
        Dim drSrc As OleDbDataReader
        Dim dtSrc As New DataTable
        Dim strQuery As String

        cmdCount.Connection = conSrc
        cmdDst.Connection = conDest

        mWarning = False

        ' Used in populating our status meter
        Dim intTotalRecords As Integer

        ' We don't need to reference from the ID column in the table
        ' The Data Selection combo box is by "DISPLAY NAME" which represents the Department
        ' The ID is intDeptID in the OLD database
        Dim strDeptName As String
        Dim intDeptID As Integer
        ' With no department chosen, the method sets mWarning and returns before any query runs,
        ' so nothing is written for this run.
        If cboDepartments.Text = "" Then
            MessageBox.Show("Please select a department from the list.", "No Department Selected")
            mWarning = True
            Exit Sub
        Else
            strDeptName = cboDepartments.Text
            ' The department is resolved once by its display name, and that ID is used for every
            ' document in the run.
            intDeptID = GetDepartmentID(conDest, strDeptName)
        End If

        strQuery = "SELECT * FROM Death"

        cmdCount.CommandText = strQuery
        da.SelectCommand = cmdCount
        ' The whole table is loaded here only to count its rows. The records themselves are read
        ' again through drSrc.
        da.Fill(dtSrc)
        intTotalRecords = dtSrc.Rows.Count

        ' The reader runs the same SELECT a second time after Fill. ExecuteReader needs conSrc to
        ' be already open, and Fill leaves an open connection open.
        drSrc = cmdCount.ExecuteReader

        ' Current Table Columns in DocPro: [Documents]
        ' (DocNum)
        ' (DocDate)
        ' (RecDateTime) (in old DB, only given a year based on the Death table)
        ' (DeptID) (The Death Document table only references a "Category" that is defined by the Data Selection combobox on the Main form)
        ' (Consideration)
        ' (Notes) (None provided that can't be derived from other columns)
        ' (CreatorID) (Default UserID = 1 (eFile User))
        ' (DateCreated)
        ' (DateModified)
        ' (DateReturned)
        ' (DateValidated)
        ' (Pages)
        ' (CustID)
        ' (UCCDesc) 
        ' (ReturnTo)
        ' (ReturnAddress1)
        ' (ReturnAddress2)
        ' (ReturnCity)
        ' (ReturnState)
        ' (ReturnZip)
        ' (FileNumber)
        ' (OldDocNumber)
        ' (Paid)
        ' (eVendorID)
        ' (ReceivedFrom)
        ' (TitleNumber)
        ' (ReleasedBy)
        ' (ReceiptID)

        While drSrc.Read

            ' Even though it is called the Certificate Number, it has always been associated with the document number so we can append the prefix here.

            Dim strDocNum As String = "CERTIFICATE NUMBER"        ' Text (10)                         
            Dim strDocNumValue As String = String.Empty
            ' Never assigned, so DocDate, DateReturned and DateValidated are all stored as Nothing
            ' for death records.
            Dim dtDocDate As Nullable(Of DateTime)

            If Not IsDBNull(drSrc.Item(strDocNum)) Then
                strDocNumValue = Trim(drSrc.Item(strDocNum))
            End If
            ' The "D" prefix is always added, even when the certificate number is null. A null
            ' number gives the bare key "D", and "  123 " gives "D123".
            strDocNumValue = "D" & strDocNumValue           '<---------- used for primary document key.


            ' Current RecDateTime
            Dim strDateOfDeath As String = "DATE OF DEATH"        ' YYYY-MM-DD hh:mm:ss (DateTime)
            Dim strDateOfDeathValue As String = "1/1/1900"      'underlying assumption is if there is no date provided for the Document's Record Date, default to 1/1/1900 to identify it.
            Dim strRecDateTime As String = String.Empty ' Text (9)
            ' The date-of-death column is read only through IsDate below. A null or non-date value
            ' falls through to the MONTH/DAY/YEAR columns.
            If Not IsDBNull(strDateOfDeath) Then
                If IsDate(drSrc.Item(strDateOfDeath)) Then
                    ' DateValue drops the time part. Because strRecDateTime is a String, the date
                    ' is held as text in the current culture's short date format until the
                    ' Document takes it.
                    strRecDateTime = DateValue(Trim(drSrc.Item(strDateOfDeath)))
                Else
                    Dim strMonth As String = String.Empty
                    Dim strDay As String = String.Empty
                    Dim strYear As String = String.Empty
                    If Not IsDBNull(drSrc.Item("MONTH")) Then
                        If drSrc.Item("MONTH") <> "0" Then strMonth = Trim(drSrc.Item("MONTH"))
                    End If
                    If Not IsDBNull(drSrc.Item("DAY")) Then
                        If drSrc.Item("DAY") <> "0" Then strDay = Trim(drSrc.Item("DAY"))
                    End If
                    If Not IsDBNull(drSrc.Item("YEAR")) Then
                        If drSrc.Item("YEAR") <> "0" Then strYear = Trim(drSrc.Item("YEAR"))
                    End If
                    ' All three parts must be present and not "0". Otherwise strRecDateTime stays
                    ' empty and the check further down defaults it to 1/1/1900. For example, MONTH
                    ' 2, DAY 30, YEAR 1950 passes this test but fails IsDate, so it also becomes
                    ' 1/1/1900.
                    If strMonth <> "" And strDay <> "" And strYear <> "" Then
                        If Not IsDate(strMonth & "/" & strDay & "/" & strYear) Then
                            strRecDateTime = DateValue(strDateOfDeathValue)
                        Else
                            strRecDateTime = DateValue(strMonth & "/" & strDay & "/" & strYear)
                        End If
                    End If
                End If
            Else
                strRecDateTime = DateValue(strDateOfDeathValue)
            End If
            If Not String.IsNullOrEmpty(strRecDateTime) Then
                ' Any record date whose year is outside 1753..2013 is logged under its "D"
                ' document number and replaced with the 1/1/1900 marker value.
                If Year(DateValue(strRecDateTime)) < 1753 Or Year(DateValue(strRecDateTime)) > 2013 Then
                    WriteLogEntry(strDocNumValue & "> invalid record date " & strRecDateTime & ", defaulting to 1/1/1900.")
                    strRecDateTime = DateValue(strDateOfDeathValue)
                End If
            Else
                strRecDateTime = DateValue(strDateOfDeathValue)
            End If

            ' Current Notes
            Dim strNotes As String = String.Empty
            Dim strCemetaryName As String = String.Empty
            Dim strCemetaryCity As String = String.Empty
            Dim strCemetaryState As String = String.Empty

            If Not IsDBNull(drSrc.Item("CEMETARY")) Then
                strCemetaryName = Trim(drSrc.Item("CEMETARY"))
            End If

            If Not IsDBNull(drSrc.Item("CEMETARY CITY")) Then
                strCemetaryCity = Trim(drSrc.Item("CEMETARY CITY"))
            End If

            If Not IsDBNull(drSrc.Item("CEMETARY STATE")) Then
                strCemetaryState = Trim(drSrc.Item("CEMETARY STATE"))
            End If

            If Not String.IsNullOrEmpty(strCemetaryName) Or Not String.IsNullOrEmpty(strCemetaryCity) Or Not String.IsNullOrEmpty(strCemetaryState) Then
                ' The three parts are joined with single spaces whether or not they are blank. A
                ' cemetery name of "OAK" alone gives "BURIAL LOCATION: OAK" followed by two
                ' trailing spaces.
                strNotes = "BURIAL LOCATION: " & strCemetaryName & " " & strCemetaryCity & " " & strCemetaryState
            End If

            ' Current DateCreated
            Dim dtmDateCreated As DateTime = Now.Date + Now.TimeOfDay

            ' Current DateModified
            Dim dtmDateModified As DateTime = Now.Date + Now.TimeOfDay

            UpdateStatus("Converting death record " & strDocNumValue, False)

            Dim document As New Document With {
                .DocNum = strDocNumValue,
                .DocDate = dtDocDate,
                .RecDateTime = strRecDateTime,
                .DeptID = intDeptID,
                .Consideration = Decimal.Zero,
                .Notes = strNotes,
                .CreatorID = 1,
                .DateCreated = dtmDateCreated,
                .DateModified = dtmDateModified,
                .DateReturned = dtDocDate,
                .DateValidated = dtDocDate,
                .Pages = 1,
                .CustID = 0,
                .UCCDesc = String.Empty,
                .ReturnTo = String.Empty,
                .ReturnAddress1 = String.Empty,
                .ReturnAddress2 = String.Empty,
                .ReturnCity = String.Empty,
                .ReturnState = String.Empty,
                .ReturnZip = String.Empty,
                .FileNumber = String.Empty,
                .OldDocNumber = String.Empty,
                .Paid = Decimal.Zero,
                .eVendorID = 0,
                .ReceivedFrom = String.Empty,
                .TitleNumber = String.Empty,
                .ReleasedBy = String.Empty,
                .ReceiptID = 0
            }
            ' Store the document.
            DataController.Documents.StoreDocument(document)

            strQuery = "SELECT IDENT_CURRENT('Documents')"
            cmdDst.CommandText = strQuery
            ' IDENT_CURRENT returns the last identity issued for Documents in any session, so this
            ' is the new document's ID only while nothing else inserts into Documents between
            ' StoreDocument and this query. The numeric result is narrowed to Integer.
            Dim intDocID As Integer = cmdDst.ExecuteScalar

            ' Current Event Logs
            Dim logs As New List(Of EventLog)
            Dim converted As New EventLog With {
                .Title = "Converted",
                .Details = "Document " & strDocNumValue & " was converted into Document Pro.",
                .ItemType = ItemType.Document,
                .EventDateTime = CDate(Now.ToLongTimeString & " " & Now.ToShortDateString),
                .UserID = 1,
                .ItemID = intDocID,
                .WorkStation = GetMachineName()
            }
            logs.Add(converted)

            Dim created = New EventLog With {
                .Title = "Created",
                .Details = "Document " & strDocNumValue & " created.",
                .EventDateTime = dtmDateCreated,
                .ItemType = ItemType.Document,
                .ItemID = intDocID,
                .UserID = 1,
                .WorkStation = GetMachineName()
            }
            logs.Add(created)
            ' Store the logs.
            DataController.EventLogProvider.StoreEventLogs(logs)

            ' Find the "DEATH" InstID from the DeptInst table using the Department ID from the Document (DepartmentID should correspond to DepartmentID of DocPro Dept)
            ' Insert the instrument into the DocPro DeptInst table and reference the DepartmentID, InstID, and DocID we've already looked up (or created).
            Dim strDocInstName = "DEATH"
            Dim intDepartmentInstID As Integer
            intDepartmentInstID = GetInstID(conDest, strDocInstName)
            ' GetInstID is looked up by name only and returns 0 when none exists. The first record
            ' creates the instrument and reads its ID back, and every later record finds the
            ' existing one.
            If intDepartmentInstID = 0 Then
                Dim instrument As New Instrument With {
                .BookTypeID = 0,
                .Name = strDocInstName,
                .Code = String.Empty,
                .Party1 = String.Empty,
                .Party2 = String.Empty
            }
                ' Store the instrument
                DataController.Instruments.StoreInstrument(instrument)

                intDepartmentInstID = GetInstID(conDest, strDocInstName)
            End If

            Dim strBook As String = String.Empty
            Dim strPage As String = String.Empty

            Dim docinst As New DocumentInstrument With {
            .DocumentId = intDocID,
                .InstrumentId = intDepartmentInstID,
                .Book = strBook,
                .Page = strPage
        }
            ' Store the docinstrument
            DataController.DocumentInstruments.StoreDocumentInstrument(docinst)


            ' Current Parties


            ' References One Grantor (This Name should be reversed with the way names are listed in other departments. The info we have here is that the last name is the [LAST_NAME] field and the [MIDDLE_NAME] & the [FIRST_NAME] should be together)
            ' Concatenate [LAST_NAME], [FIRST_NAME], [MIDDLE_NAME] fields together to form a grantor name.

            Dim strLastName As String = String.Empty
            Dim strFirstName As String = String.Empty
            Dim strMiddleName As String = String.Empty
            Dim strFullName As String = String.Empty

            If Not IsDBNull(drSrc.Item("LAST_NAME")) Then
                ' The comma is added only when a last name exists. "SMITH", "JOHN", "A" gives
                ' "SMITH, JOHN A". With no last name the outer Trim leaves "JOHN A". A missing
                ' first name leaves a double space, as in "SMITH,  A".
                strLastName = Trim(drSrc.Item("LAST_NAME")) & ","
            End If
            If Not IsDBNull(drSrc.Item("FIRST_NAME")) Then
                strFirstName = Trim(drSrc.Item("FIRST_NAME"))
            End If
            If Not IsDBNull(drSrc.Item("MIDDLE_NAM")) Then
                strMiddleName = Trim(drSrc.Item("MIDDLE_NAM"))
            End If

            strFullName = Trim(strLastName & " " & strFirstName & " " & strMiddleName)

            ' Names are capped at 70 characters. The log entry is written before the cut, so it
            ' keeps the full name.
            If strFullName.Length > 70 Then
                WriteLogEntry(strDocNumValue & "> truncating grantor " & strFullName)
                strFullName = strFullName.Substring(0, 70)
            End If

            ' The grantor is stored on its own right away with SortOrder 1. The grantees are
            ' collected in parties and stored together after both are built.
            If Not String.IsNullOrEmpty(strFullName) Then
                Dim grantor As New Party With {
                    .DocumentID = intDocID,
                    .PartyName = strFullName,
                    .PartyType = PartyType.Grantor,
                    .SortOrder = 1
                }

                ' Store the grantor.
                DataController.Parties.StoreParty(grantor)
            End If

            Dim parties As New List(Of Party)


            ' References One Grantee (This Name should be reversed with the way names are listed in other departments same as the Grantor name). 
            ' These parties should be reversed from the source database. (ie Source DB = [MOTHER'S LAST],[MOTHER'S FIRST],[MOTHER'S MIDDLE] and [FATHER'S LAST],[FATHER'S FIRST],[FATHER'S MIDDLE]
            ' Concatenate [MOTHER'S LAST], [MOTHER'S FIRST], [MOTHER'S MIDDLE] and [FATHER'S LAST],[FATHER'S FIRST],[FATHER'S MIDDLE] fields together to form a grantee names (2)

            Dim strFatherLastName As String = String.Empty
            Dim strFatherFirstName As String = String.Empty
            Dim strFatherMiddleName As String = String.Empty
            Dim strFatherFullName As String = String.Empty
            ' Grantee sort counter. Only the father step advances it, so grantees are numbered 1,
            ' 2 in father-then-mother order with no gaps.
            Dim i As Integer = 1


            If Not IsDBNull(drSrc.Item("FATHER'S LAST")) Then
                strFatherLastName = Trim(drSrc.Item("FATHER'S LAST")) & ","
            End If
            If Not IsDBNull(drSrc.Item("FATHER'S FIRST")) Then
                strFatherFirstName = Trim(drSrc.Item("FATHER'S FIRST"))
            End If
            If Not IsDBNull(drSrc.Item("FATHER'S MIDDLE")) Then
                strFatherMiddleName = Trim(drSrc.Item("FATHER'S MIDDLE"))
            End If
            strFatherFullName = Trim(strFatherLastName & " " & strFatherFirstName & " " & strFatherMiddleName)

            If strFatherFullName.Length > 70 Then
                WriteLogEntry(strDocNumValue & "> truncating grantee " & strFatherFullName)
                strFatherFullName = strFatherFullName.Substring(0, 70)
            End If

            If Not String.IsNullOrEmpty(strFatherFullName) Then
                Dim father As New Party With {
                    .DocumentID = intDocID,
                    .PartyName = strFatherFullName,
                    .PartyType = PartyType.Grantee,
                    .SortOrder = i
                }
                ' Add the grantee to the list.

                parties.Add(father)
                i += 1
            End If

            'Get Mother name fields and construct name.
            Dim strMotherLastName As String = String.Empty
            Dim strMotherFirstName As String = String.Empty
            Dim strMotherMiddleName As String = String.Empty
            Dim strMotherFullName As String = String.Empty

            If Not IsDBNull(drSrc.Item("MOTHER'S LAST")) Then
                strMotherLastName = Trim(drSrc.Item("MOTHER'S LAST")) & ","
            End If
            If Not IsDBNull(drSrc.Item("MOTHER'S FIRST")) Then
                strMotherFirstName = Trim(drSrc.Item("MOTHER'S FIRST"))
            End If
            If Not IsDBNull(drSrc.Item("MOTHER' MIDDLE")) Then
                strMotherMiddleName = Trim(drSrc.Item("MOTHER' MIDDLE"))
            End If
            strMotherFullName = Trim(strMotherLastName & " " & strMotherFirstName & " " & strMotherMiddleName)

            If strMotherFullName.Length > 70 Then
                WriteLogEntry(strDocNumValue & "> truncating grantee " & strMotherFullName)
                strMotherFullName = strMotherFullName.Substring(0, 70)
            End If

            If Not String.IsNullOrEmpty(strMotherFullName) Then
                Dim mother As New Party With {
                    .DocumentID = intDocID,
                    .PartyName = strMotherFullName,
                    .PartyType = PartyType.Grantee,
                    .SortOrder = i
                }

                ' Add the grantee to the list.
                parties.Add(mother)
            End If

            ' Store the grantees.
            If parties.Count > 0 Then
                DataController.Parties.StoreParties(parties)
            End If
        End While

        ' The reader is closed before its command is disposed.
        drSrc.Close()
        cmdDst.Dispose()
        cmdCount.Dispose()
    End Sub

    ''' <summary>
    ''' Converts every row of the source Discharg table into one Document, with the MILITARY
    ''' DISCHARGE instrument carrying BOOK/PAGE and one grantor taken from FULL_NAME. conSrc and
    ''' conDest must both be open.
    ''' </summary>
    Sub ConvertDischarge(ByVal conSrc As OleDbConnection, ByVal conDest As SqlConnection)
        Dim cmdCount As New OleDbCommand
        Dim cmdDst As New SqlCommand
        Dim da As New OleDbDataAdapter
        Dim drSrc As OleDbDataReader
        Dim dtSrc As New DataTable
        Dim strQuery As String

        cmdCount.Connection = conSrc
        cmdDst.Connection = conDest

        mWarning = False
        ' Used in populating our status meter
        Dim intTotalRecords As Integer

        ' We don't need to reference from the ID column in the table
        ' The Data Selection combo box is by "DISPLAY NAME" which represents the Department
        ' The ID is intDeptID in the OLD database
        Dim strDeptName As String
        Dim intDeptID As Integer
        If cboDepartments.Text = "" Then
            MessageBox.Show("Please select a department from the list.", "No Department Selected")
            mWarning = True
            Exit Sub
        Else
            strDeptName = cboDepartments.Text
            intDeptID = GetDepartmentID(conDest, strDeptName)
        End If

        strQuery = "SELECT * FROM Discharg"

        cmdCount.CommandText = strQuery
        da.SelectCommand = cmdCount
        da.Fill(dtSrc)
        intTotalRecords = dtSrc.Rows.Count


        drSrc = cmdCount.ExecuteReader

        ' Current Table Columns in DocPro: [Documents]
        ' (DocNum)
        ' (DocDate)
        ' (RecDateTime) (not provided for Discharge records)
        ' (DeptID) (The Discharge Document table only references a "Category" that is defined by the Data Selection combobox on the Main form)
        ' (Consideration)
        ' (Notes) (None provided that can't be derived from other columns)
        ' (CreatorID) (Default UserID = 1 (eFile User))
        ' (DateCreated)
        ' (DateModified)
        ' (DateReturned)
        ' (DateValidated)
        ' (Pages)
        ' (CustID)
        ' (UCCDesc) 
        ' (ReturnTo)
        ' (ReturnAddress1)
        ' (ReturnAddress2)
        ' (ReturnCity)
        ' (ReturnState)
        ' (ReturnZip)
        ' (FileNumber)
        ' (OldDocNumber)
        ' (Paid)
        ' (eVendorID)
        ' (ReceivedFrom)
        ' (TitleNumber)
        ' (ReleasedBy)
        ' (ReceiptID)

        Dim i As Integer = 0
        While drSrc.Read

            ' Discharge Doc Number
            Dim strDocNumValue As String = String.Empty
            i = i + 1
            strDocNumValue = i.ToString
            ' PadLeft only widens the number and never cuts it: 1 gives "M000001", and 1234567
            ' gives "M1234567".
            strDocNumValue = "M" & strDocNumValue.PadLeft(6, "0"c)           '<---------- fabricating unique document number for primary document key.

            ' Current RecDateTime
            Dim strDateOfDeathValue As String = "1/1/1900"      'underlying assumption is if there is no date provided for the Document's Record Date, default to 1/1/1900 to identify it.
            ' Discharge records have no record date in the source, so every one gets the 1/1/1900
            ' marker.
            Dim strRecDateTime As String = DateValue(strDateOfDeathValue)
            ' Never filled, so Notes is always empty for discharge records.
            Dim strNameValue As String = String.Empty

            Dim dtmDateCreated As DateTime = Now.Date + Now.TimeOfDay

            Dim dtmDateModified As DateTime = Now.Date + Now.TimeOfDay

            UpdateStatus("Converting military discharge record " & strDocNumValue, False)
            Dim document As New Document With {
            .DocNum = strDocNumValue,
            .DocDate = Nothing,
            .RecDateTime = strRecDateTime,
            .DeptID = intDeptID,
            .Consideration = Decimal.Zero,
            .Notes = strNameValue,
            .CreatorID = 1,
            .DateCreated = dtmDateCreated,
            .DateModified = dtmDateModified,
            .DateReturned = Nothing,
            .DateValidated = Nothing,
            .Pages = 1,
            .CustID = 0,
            .UCCDesc = String.Empty,
            .ReturnTo = String.Empty,
            .ReturnAddress1 = String.Empty,
            .ReturnAddress2 = String.Empty,
            .ReturnCity = String.Empty,
            .ReturnState = String.Empty,
            .ReturnZip = String.Empty,
            .FileNumber = String.Empty,
            .OldDocNumber = String.Empty,
            .Paid = Decimal.Zero,
            .eVendorID = 0,
            .ReceivedFrom = String.Empty,
            .TitleNumber = String.Empty,
            .ReleasedBy = String.Empty,
            .ReceiptID = 0
        }
            ' Store the document.
            DataController.Documents.StoreDocument(document)

            strQuery = "SELECT IDENT_CURRENT('Documents')"
            cmdDst.CommandText = strQuery
            Dim intDocID As Integer = cmdDst.ExecuteScalar

            ' Current Event Logs
            Dim logs As New List(Of EventLog)
            Dim converted As New EventLog With {
            .Title = "Converted",
            .Details = "Document " & strDocNumValue & " was converted into Document Pro.",
            .ItemType = ItemType.Document,
            .EventDateTime = CDate(Now.ToLongTimeString & " " & Now.ToShortDateString),
            .UserID = 1,
            .ItemID = intDocID,
            .WorkStation = GetMachineName()
        }
            logs.Add(converted)

            Dim created = New EventLog With {
                .Title = "Created",
                .Details = "Document " & strDocNumValue & " created.",
                .EventDateTime = dtmDateCreated,
                .ItemType = ItemType.Document,
                .ItemID = intDocID,
                .UserID = 1,
                .WorkStation = GetMachineName()
            }
            logs.Add(created)
            ' Store the logs.
            DataController.EventLogProvider.StoreEventLogs(logs)

            ' Find the "MILITARY DISCHARGE" InstID from the DeptInst table using the Department ID from the Document (DepartmentID should correspond to DepartmentID of DocPro Dept)
            ' Insert the instrument into the DocPro DeptInst table and reference the DepartmentID, InstID, and DocID we've already looked up (or created).
            Dim strDocInstName = "MILITARY DISCHARGE"
            Dim intDepartmentInstID As Integer
            intDepartmentInstID = GetInstID(conDest, strDocInstName)
            ' Same as the death conversion: the instrument is created once, on the first record
            ' that finds none, then re-read by name to get its ID.
            If intDepartmentInstID = 0 Then
                Dim instrument As New Instrument With {
                    .BookTypeID = 0,
                    .Name = strDocInstName,
                    .Code = String.Empty,
                    .Party1 = String.Empty,
                    .Party2 = String.Empty
                }
                ' Store the instrument
                DataController.Instruments.StoreInstrument(instrument)

                intDepartmentInstID = GetInstID(conDest, strDocInstName)
            End If

            Dim strBook As String = String.Empty
            Dim strPage As String = String.Empty

            If Not IsDBNull(drSrc.Item("BOOK")) Then
                strBook = Trim(drSrc.Item("BOOK")) & String.Empty
            End If

            If Not IsDBNull(drSrc.Item("PAGE")) Then
                ' PAGE is turned into text without Trim, unlike BOOK, so any padding in the source
                ' value is kept.
                strPage = drSrc.Item("PAGE") & String.Empty
            End If

            Dim docinst As New DocumentInstrument With {
            .DocumentId = intDocID,
            .InstrumentId = intDepartmentInstID,
            .Book = strBook,
            .Page = strPage
        }
            ' Store the docinstrument
            DataController.DocumentInstruments.StoreDocumentInstrument(docinst)

            ' Current Parties
            ' ([Grantor(1)])

            Dim strPartyName As String = String.Empty

            If Not IsDBNull(drSrc.Item("FULL_NAME")) Then
                strPartyName = Trim(drSrc.Item("FULL_NAME"))
            End If
            If strPartyName.Length > 70 Then
                WriteLogEntry(strDocNumValue & "> truncating grantor " & strPartyName)
                strPartyName = strPartyName.Substring(0, 70)
            End If
            If Not String.IsNullOrEmpty(strPartyName) Then
                Dim grantor As New Party With {
                    .DocumentID = intDocID,
                    .PartyName = strPartyName,
                    .PartyType = PartyType.Grantor,
                    .SortOrder = 1
                }
                ' Store the grantor.
                DataController.Parties.StoreParty(grantor)
            End If

        End While

        drSrc.Close()
        cmdDst.Dispose()
        cmdCount.Dispose()
    End Sub

End Class
