' Converts each row of the source Birth1 table, read over OLE DB, into destination records for the
' department chosen in cboDepartments. For every row it stores a Document and reads back its new
' identity with IDENT_CURRENT. It then uses that ID to link event logs, the BIRTH instrument, a
' grantor party for the child and grantee parties for the father and mother. The caller supplies
' both connections and keeps them open; mWarning is cleared at the start and set only when no
' department is chosen. Out-of-range dates and over-long names are logged and corrected rather
' than stopping the run.
Imports System
Imports System.Data
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Math
Imports ConversionStorage.DataController
Imports ConversionStorage.Domain
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Birth"

    ''' <summary>
    ''' Both connections must already be open, because the OLE DB reader and the SQL scalar query
    ''' run on them directly without opening them.
    ''' </summary>
    Public Sub ConvertBirth(ByVal conSrc As OleDbConnection, ByVal conDest As SqlClient.SqlConnection)

        Dim cmdSrc As New OleDbCommand
        Dim cmdDest As New SqlClient.SqlCommand
        Dim adpSrc As New OleDbDataAdapter
        Dim lDataRecords As OleDbDataReader
        Dim lRecord As DataTable = New DataTable
        cmdSrc.Connection = conSrc
        cmdDest.Connection = conDest
        mWarning = False

        ' An empty department stops the conversion before any source row is read, and mWarning is
        ' set so the abort is visible outside this method.
        If cboDepartments.Text = "" Then
            System.Windows.Forms.MessageBox.Show("Please select a department from the list.", "No Department Selected")
            mWarning = True
            Exit Sub
        End If

        Dim strDept As String = cboDepartments.Text
        ' The department ID is resolved once from the chosen name and then applied to every
        ' converted document.
        Dim nDeptID As Integer = GetDepartmentID(conDest, strDept)

        Dim nTableRecCount As Integer
        Dim strSQL As String

        ' rows in table 
        strSQL = "SELECT * FROM Birth1"
        cmdSrc.CommandText = strSQL
        adpSrc.SelectCommand = cmdSrc

        ' Fill loads the whole table only to count its rows; the same query then runs again as a
        ' forward-only reader that drives the loop.
        adpSrc.Fill(lRecord)
        nTableRecCount = lRecord.Rows.Count

        lDataRecords = cmdSrc.ExecuteReader

        Dim strDocumentNumber As String
        Dim strGrantor As String
        Dim strDate As String
        Dim dtmCreated As DateTime
        Dim dtmModified As DateTime
        Dim strNotes As String
        Dim eventLogs As List(Of EventLog)
        Dim convertedEvent As EventLog
        Dim createEvent As EventLog
        Dim strBook As String
        Dim strPage As String
        Dim nDocID As Integer
        Dim nInstID As Integer
        Dim docInst As DocumentInstrument
        Dim instStore As Instrument
        Dim party As Party
        Dim parties As List(Of Party)
        Dim partyGrantee As Party

        Do While lDataRecords.Read()

            ' The Document Number is a concatenation of B + NUMBER
            strDocumentNumber = "NUMBER"
            Dim strDocNum As String = String.Empty
            If Not IsDBNull(lDataRecords(strDocumentNumber)) Then
                strDocNum = Trim(lDataRecords(strDocumentNumber))
            End If
            ' A null NUMBER still yields a document number, just "B"; for example, NUMBER " 1234 "
            ' becomes "B1234".
            strDocNum = "B" + strDocNum

            ' The Date is a concatenation of [MONTH] + [DAY] + [YEAR]
            strDate = "BIRTH DATE"
            Dim strNewDate As String = "1/1/1900"
            Dim strRecDate As String = String.Empty

            If Not IsDBNull(strDate) Then
                ' A parseable BIRTH DATE is used as is; otherwise the date is rebuilt as
                ' month/day/year from the separate columns, where a null or "0" part counts as
                ' missing.
                If IsDate(lDataRecords(strDate)) Then
                    strRecDate = DateValue(Trim(lDataRecords(strDate)))
                Else
                    '1898-09
                    Dim sMonth As String = String.Empty
                    Dim sDay As String = String.Empty
                    Dim sYear As String = String.Empty

                    If Not IsDBNull(lDataRecords("MONTH")) Then
                        If lDataRecords("MONTH") <> "0" Then
                            sMonth = Trim(lDataRecords("MONTH"))
                        End If
                    End If
                    If Not IsDBNull(lDataRecords("DAY")) Then
                        If lDataRecords("DAY") <> "0" Then
                            sDay = Trim(lDataRecords("DAY"))
                        End If
                    End If
                    If Not IsDBNull(lDataRecords("YEAR")) Then
                        If lDataRecords("YEAR") <> "0" Then
                            sYear = Trim(lDataRecords("YEAR"))
                        End If
                    End If

                    ' If any part is missing, strRecDate stays empty and the check below sets
                    ' 1/1/1900; MONTH 2, DAY 30, YEAR 1950 has all parts but is not a real date,
                    ' so it becomes 1/1/1900 here.
                    If sMonth <> "" And sDay <> "" And sYear <> "" Then
                        If IsDate(sMonth + "/" + sDay + "/" + sYear) Then
                            strRecDate = DateValue(sMonth + "/" + sDay + "/" + sYear)
                        Else
                            strRecDate = DateValue(strNewDate)
                        End If
                    End If

                End If
            Else
                strRecDate = DateValue(strNewDate)
            End If


            ' 1753 is the earliest year the SQL Server datetime type accepts, so a year such as
            ' 1699 is logged and replaced with 1/1/1900, as is any year after 2013.
            If Not String.IsNullOrEmpty(strRecDate) Then
                'Validate year with valid values between 1753 and 2013
                If Year(DateValue(strRecDate)) < 1753 Or Year(DateValue(strRecDate)) > 2013 Then
                    ' 1898-09
                    WriteLogEntry(strDocNum + "> invalid record date " + strRecDate + ", defaulting to 1/1/1900.")
                    strRecDate = DateValue(strNewDate)
                End If
            Else
                strRecDate = DateValue(strNewDate)
            End If

            ' The Notes are a concatenation of the DECEASED 
            strNotes = String.Empty
            ' Any nonzero DECEASED value sets the note; zero leaves Notes empty.
            If lDataRecords("DECEASED") <> 0 Then
                strNotes = "DECEASED"
            End If

            ' These timestamps are shared by the stored document and the Created event below.
            dtmCreated = Now.Date + Now.TimeOfDay
            dtmModified = Now.Date + Now.TimeOfDay

            UpdateStatus("Converting birth record " + strDocNum, False)

            ' insert the document
            Dim doc = New Document() With _
            {
            .DocNum = strDocNum,
            .DocDate = Nothing,
            .RecDateTime = strRecDate,
            .DeptID = nDeptID,
            .Consideration = 0.0,
            .Notes = strNotes,
            .CreatorID = 1,
            .DateCreated = dtmCreated,
            .DateModified = dtmModified,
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
            .Paid = 0,
            .eVendorID = 0,
            .ReceivedFrom = String.Empty,
            .TitleNumber = String.Empty,
            .ReleasedBy = String.Empty,
            .ReceiptID = 0
            }
            Documents.StoreDocument(doc)

            ' IDENT_CURRENT returns the last identity value generated for Documents in any
            ' session, so it must run right after StoreDocument; nDocID then ties every following
            ' record to this document.
            strSQL = "SELECT IDENT_CURRENT('Documents')"
            cmdDest.CommandText = strSQL
            nDocID = cmdDest.ExecuteScalar

            ' write an event log entry
            eventLogs = New List(Of EventLog)
            convertedEvent = New EventLog()
            convertedEvent.Title = "Converted"
            convertedEvent.Details = "Document " + strDocNum + " was converted into Document Pro."
            convertedEvent.ItemType = ItemType.Document
            ' The Converted event gets text made of the long time followed by the short date,
            ' while the Created event below uses dtmCreated.
            convertedEvent.EventDateTime = Now.ToLongTimeString + " " + Now.ToShortDateString
            convertedEvent.UserID = 1
            convertedEvent.ItemID = nDocID
            convertedEvent.WorkStation = GetMachineName()
            eventLogs.Add(convertedEvent)

            createEvent = New EventLog()
            createEvent.Title = "Created"
            createEvent.Details = "Document " + strDocNum + " created."
            createEvent.ItemType = ItemType.Document
            createEvent.EventDateTime = dtmCreated
            createEvent.ItemID = nDocID
            createEvent.UserID = 1
            createEvent.WorkStation = GetMachineName()
            eventLogs.Add(createEvent)
            ' Both events are stored in a single call.
            EventLogProvider.StoreEventLogs(eventLogs)

            strBook = String.Empty
            strPage = String.Empty

            ' A result of 0 is treated as no BIRTH instrument yet; it is created and looked up
            ' again so the new ID is used, and later rows find it on the first lookup.
            nInstID = GetInstID(conDest, "BIRTH")
            If nInstID = 0 Then
                instStore = New Instrument()
                instStore.BookTypeID = 0
                instStore.Name = "BIRTH"
                instStore.Code = String.Empty
                instStore.Party1 = String.Empty
                instStore.Party2 = String.Empty
                Instruments.StoreInstrument(instStore)
                nInstID = GetInstID(conDest, "BIRTH")
            End If


            ' Book and Page are empty for every birth record.
            docInst = New DocumentInstrument()
            docInst.DocumentId = nDocID
            docInst.InstrumentId = nInstID
            docInst.Book = strBook
            docInst.Page = strPage
            DocumentInstruments.StoreDocumentInstrument(docInst)

            Dim strXFirstName As String = String.Empty
            Dim strXMiddle As String = String.Empty
            Dim strXLast As String = String.Empty

            ' The grantor is a concatentation of LAST_NAME, FIRST_NAME, and MIDDLE_NAME
            strGrantor = String.Empty
            If Not IsDBNull(lDataRecords("LAST_NAME")) Then
                strXLast = Trim(lDataRecords("LAST_NAME")) + ","
            End If
            If Not IsDBNull(lDataRecords("FIRST_NAME")) Then
                strXFirstName = Trim(lDataRecords("FIRST_NAME"))
            End If
            If Not IsDBNull(lDataRecords("MIDDLE_NAME")) Then
                strXMiddle = Trim(lDataRecords("MIDDLE_NAME"))
            End If
            ' The surname gets a trailing comma, and Trim removes spaces left by missing parts:
            ' "Smith", "John" and a null middle give "Smith, John", while only "John" gives
            ' "John".
            strGrantor = Trim(strXLast + " " + strXFirstName + " " + strXMiddle)

            ' A name over 70 characters is logged in full, then cut to its first 70.
            If strGrantor.Length > 70 Then
                WriteLogEntry(strDocNum + "> truncating grantor " + strGrantor)
                strGrantor = strGrantor.Substring(0, 70)
            End If

            ' The child is stored at once as the single grantor with SortOrder 1; an empty name
            ' stores no grantor.
            If Not String.IsNullOrEmpty(strGrantor) Then
                party = New Party()
                party.DocumentID = nDocID
                party.PartyName = strGrantor
                party.PartyType = PartyType.Grantor
                party.SortOrder = 1
                ConversionStorage.DataController.Parties.StoreParty(party)
            End If

            ' Grantees are collected here and stored together, with the father first.
            parties = New List(Of Party)

            Dim strGrantee As String = String.Empty
            Dim strFN As String = String.Empty
            Dim strMN As String = String.Empty
            Dim strLN As String = String.Empty
            Dim nOrderID As Integer = 1

            If Not IsDBNull(lDataRecords("FATHER'S NAME")) Then
                strLN = Trim(lDataRecords("FATHER'S NAME")) + ","
            End If
            If Not IsDBNull(lDataRecords("FATHER'S FIRST NAME")) Then
                strFN = Trim(lDataRecords("FATHER'S FIRST NAME"))
            End If
            If Not IsDBNull(lDataRecords("FATHER'S MIDDLE NAME")) Then
                strMN = Trim(lDataRecords("FATHER'S MIDDLE NAME"))
            End If

            strGrantee = Trim(strLN + " " + strFN + " " + strMN)

            If strGrantee.Length > 70 Then
                WriteLogEntry(strDocNum + "> truncating grantee " + strGrantee)
                strGrantee = strGrantee.Substring(0, 70)
            End If
            If Not String.IsNullOrEmpty(strGrantee) Then
                partyGrantee = New Party()
                partyGrantee.DocumentID = nDocID
                partyGrantee.PartyName = strGrantee
                partyGrantee.PartyType = PartyType.Grantee
                partyGrantee.SortOrder = nOrderID
                parties.Add(partyGrantee)

                ' SortOrder advances only when a father was added, so the mother gets 2 after a
                ' father and 1 without one.
                nOrderID += 1
            End If

            Dim strLast As String = String.Empty
            Dim strFirst As String = String.Empty
            Dim strMiddle As String = String.Empty

            If Not IsDBNull(lDataRecords("MOTHER'S MAIDEN LAST")) Then
                strLast = Trim(lDataRecords("MOTHER'S MAIDEN LAST")) + ","
            End If
            If Not IsDBNull(lDataRecords("MOTHER'S FIRST")) Then
                strFirst = Trim(lDataRecords("MOTHER'S FIRST"))
            End If
            If Not IsDBNull(lDataRecords("MOTHER'S MIDDLE")) Then
                strMiddle = Trim(lDataRecords("MOTHER'S MIDDLE"))
            End If

            strGrantee = Trim(strLast + " " + strFirst + " " + strMiddle)

            If strGrantee.Length > 70 Then
                WriteLogEntry(strDocNum + "> truncating grantee " + strGrantee)
                strGrantee = strGrantee.Substring(0, 70)
            End If

            If Not String.IsNullOrEmpty(strGrantee) Then
                partyGrantee = New Party()
                partyGrantee.DocumentID = nDocID
                partyGrantee.PartyName = strGrantee
                partyGrantee.PartyType = PartyType.Grantee
                partyGrantee.SortOrder = nOrderID
                parties.Add(partyGrantee)
            End If

            ' Nothing is stored when both parent names are empty.
            If parties.Count > 0 Then ConversionStorage.DataController.Parties.StoreParties(parties)

        Loop

        ' Only the reader and commands are released here; the connections remain with the caller.
        lDataRecords.Close()
        cmdDest.Dispose()
        cmdSrc.Dispose()
    End Sub

#End Region

End Class
