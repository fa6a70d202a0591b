' Converts each row of the doc_tran.dbf source table, read through OleDb, into document records in
' a SQL Server destination for the department chosen on the form. For each row the raw field
' values are packed into DirtyFieldData entries and passed through DocumentTextCleaner.Clean. The
' resulting CleanedUpDocument fills a Domain.Document, which is saved through DataController.
' Receipts, receipt items and transactions are written only when the row carries fees, and their
' keys are read back with IDENT_CURRENT on the destination connection. After the document is
' stored, its ID is looked up by number so that event logs, the instrument link and receipt items
' can reference it, so that order must be kept.
#Region "IMPORTS"

Imports System.IO
Imports ConversionStorage

#End Region

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Class Level Variables"

#End Region

#Region "Conversion Procedures"

    ''' <summary>
    ''' Convert doc tran to Documents
    ''' </summary>
    Public Sub ConvertDocs(ByVal conSrc As OleDb.OleDbConnection, ByVal conDest As SqlClient.SqlConnection)

        ' cmdSel reads the .dbf source table through OleDb, while cmd runs scalar identity queries
        ' against the destination SQL Server connection.
        Dim cmdSel As New OleDb.OleDbCommand
        Dim cmd As New SqlClient.SqlCommand
        Dim objDataAdapter As New OleDb.OleDbDataAdapter
        Dim dr As OleDb.OleDbDataReader
        Dim dt As New DataTable
        Dim departmentID As Integer
        Dim sql As String
        Dim department As String
        Dim startDoc As String
        ' An empty fixedStartDoc leaves the SELECT unfiltered; it is filled only when a starting
        ' document number has been typed.
        Dim fixedStartDoc As String = String.Empty

        startDoc = txtStartDoc.Text
        If Not String.IsNullOrEmpty(startDoc) Then
            fixedStartDoc = "WHERE doc_numb > ? "
            ' OleDb binds ? placeholders by position, so the parameter name does not matter. Val
            ' turns the text into a number: "120" becomes 120 and only rows with doc_numb above
            ' 120 are read, while non-numeric text becomes 0.
            cmdSel.Parameters.AddWithValue("@startDoc", Val(startDoc))
        End If

        'set source and destination connections
        cmdSel.Connection = conSrc
        cmd.Connection = conDest

        'have department id
        mWarning = False
        ' mWarning is cleared first so a warning from an earlier run does not linger. With no
        ' department chosen, the routine stops before reading the source table and leaves mWarning
        ' set to True.
        If cboDepartments.Text = "" Then
            MessageBox.Show("Please select a department from the list.", "No Department Selected")
            mWarning = True
            Exit Sub
        Else
            department = cboDepartments.Text
            ' The department ID is resolved once from the destination and stamped on every
            ' document converted in this run.
            departmentID = GetDepartmentID(conDest, department)
        End If

        'get source table data
        sql = "SELECT * FROM doc_tran.dbf " & fixedStartDoc & "ORDER BY doc_numb"
        ' The query reads SELECT * FROM doc_tran.dbf, optionally followed by the start filter,
        ' then ORDER BY doc_numb, so documents are converted in ascending number order.
        cmdSel.CommandText = sql
        objDataAdapter.SelectCommand = cmdSel
        objDataAdapter.Fill(dt)
        ' Rows are processed from this forward-only reader, which reruns the same command with the
        ' same parameter; it stays open on conSrc until it is closed after the loop.
        dr = cmdSel.ExecuteReader()

        'loop through each document
        Dim customerID As Integer
        Dim userID As Integer
        Dim userName As String
        Dim instrumentID As Integer
        Dim receiptID As Integer
        Dim returnTo As String
        Dim returnAdd1 As String
        Dim returnAdd2 As String
        Dim returnCity As String
        Dim returnState As String
        Dim returnZip As String
        Dim instrumentName As String
        Dim docPage As String
        Dim fee1 As Decimal
        Dim fee2 As Decimal
        Dim fee3 As Decimal
        Dim fee4 As Decimal
        Dim fee5 As Decimal
        Dim totalReceipt As Decimal
        Dim receiptNumber As String
        Dim instrumentCode As String
        Dim customerCode As String
        Dim notes As String
        Dim assignment As String
        Dim legal As String
        Dim [property] As String
        ' tableFieldName is reused for each field. Where it is set to an empty string, the guarded
        ' read of that field is skipped and the field keeps its default value.
        Dim tableFieldName As String
        Dim pageCount As Integer
        Dim recDateField As String
        Dim recTimeField As String
        ' These defaults are used when rec_date is null or rec_time cannot be used: midnight on
        ' 1/1/1900.
        Dim recDateStr As String = "1/1/1900"
        Dim recTimeStr As String = "12:00:00 AM"
        Dim datePostField As String
        Dim returnDateStr As String
        Dim consideration As Decimal
        Dim receiptItemID As Integer
        Dim modifiedCount As Integer
        Dim dirtyData As DirtyFieldData
        Dim dirtyList As List(Of DirtyFieldData)
        Dim cleanDoc As CleanedUpDocument
        Dim doc As Domain.Document
        Dim dateCreated As Date
        Dim dateModified As Date
        ' docDateValidated is not assigned anywhere in this routine, so documents are stored with
        ' a null DateValidated.
        Dim docDateValidated As Date?
        Dim eventLog As List(Of Domain.EventLog)
        Dim documentInstrument As Domain.DocumentInstrument
        Dim transaction As List(Of Domain.Transaction)
        Dim receiptRecord As Domain.Receipt
        Dim instrument As Domain.Instrument
        Dim transactionRecord As Domain.Transaction
        Dim receiptItem As Domain.ReceiptItem
        Dim docNum As String
        Dim docBook As String
        Dim docID As Integer


        Do While dr.Read()
            ' A fresh list per row keeps field values from one document out of the next.
            dirtyList = New List(Of DirtyFieldData)

            'DocNumber
            tableFieldName = "doc_numb"
            docNum = String.Empty
            If Not IsDBNull(dr(tableFieldName)) Then
                ' A null doc_numb gives an empty docNum. That empty value is still cleaned and
                ' stored, and it is also used in log lines and for the document ID lookup.
                docNum = Trim(CType(dr(tableFieldName), String))
            End If
            dirtyData = New DirtyFieldData
            dirtyData.DataType = ConvertedDataType.String
            dirtyData.FieldName = "DocNumber"
            dirtyData.SingleValue = docNum
            dirtyList.Add(dirtyData)

            'DocumentDate
            tableFieldName = "doc_date"
            ' The document date travels as trimmed text tagged as a Date. The value that reaches
            ' the Document comes back from the cleaner as cleanDoc.DocDate.
            Dim docDate As String = String.Empty
            If Not IsDBNull(dr(tableFieldName)) Then
                docDate = Trim(CType(dr(tableFieldName), String))
            End If
            dirtyData = New DirtyFieldData
            dirtyData.DataType = ConvertedDataType.Date
            dirtyData.FieldName = "DocumentDate"
            dirtyData.SingleValue = docDate
            dirtyList.Add(dirtyData)

            'Record Date and Time
            recDateField = "rec_date"
            recTimeField = "rec_time"
            Dim recordDateTime As String
            ' recDateTemp is inferred as String, so the Date from DateValue is turned back into
            ' short date text before the time is appended.
            Dim recDateTemp = String.Empty

            If Not IsDBNull(dr(recDateField)) Then
                ' A null rec_date falls back to 1/1/1900. Text that DateValue cannot parse raises
                ' an exception, which ends the conversion at this row.
                recDateTemp = DateValue(Trim(CType(dr(recDateField), String)))
            Else
                recDateTemp = DateValue(recDateStr)
            End If

            Dim recTimeTemp As String = String.Empty
            If Not IsDBNull(dr(recTimeField)) Then
                recTimeTemp = Trim(CType(dr(recTimeField), String))
            End If

            ' rec_time holds digits without a colon. Three digits such as "930" become "9:30:00",
            ' four digits such as "1415" become "14:15:00", and any other length falls back to
            ' 12:00:00 AM.
            If Not String.IsNullOrEmpty(recTimeTemp) Then
                If recTimeTemp.Length = 3 Then
                    recTimeTemp = Microsoft.VisualBasic.Left(recTimeTemp, 1) & ":" & Microsoft.VisualBasic.Right(recTimeTemp, 2) & ":00"
                ElseIf recTimeTemp.Length = 4 Then
                    recTimeTemp = Microsoft.VisualBasic.Left(recTimeTemp, 2) & ":" & Microsoft.VisualBasic.Right(recTimeTemp, 2) & ":00"
                Else
                    recTimeTemp = recTimeStr
                End If

                ' The combined text is checked with IsDate before use. For example, "975" becomes
                ' "9:75:00", which fails, so the time is logged and replaced with midnight; Flush
                ' writes the log line right away.
                If IsDate(recDateTemp & " " & recTimeTemp) Then
                    recordDateTime = recDateTemp & " " & recTimeTemp
                Else
                    WriteLogEntry(docNum & "> invalid record date/time " & recTimeTemp & ". Defaulting to 12:00:00 AM.")
                    recordDateTime = recDateTemp & " " & recTimeStr
                    mLogWriter.Flush()
                End If
            Else
                ' A null or blank rec_time uses midnight without writing a log entry.
                recordDateTime = recDateTemp & " " & recTimeStr
            End If

            dirtyData = New DirtyFieldData
            dirtyData.DataType = ConvertedDataType.Date
            dirtyData.FieldName = "RecordDate"
            ' The combined date and time goes to the cleaner as one Date field and returns as
            ' cleanDoc.RecordDateTime, which both the document and its receipt use.
            dirtyData.SingleValue = recordDateTime
            dirtyList.Add(dirtyData)

            'CustomerId (lookup by customers.custcode)
            tableFieldName = ""
            customerCode = ""
            customerID = 0
            If Not String.IsNullOrEmpty(tableFieldName) Then
                If Not IsDBNull(dr(tableFieldName)) Then
                    customerCode = Trim(CType(dr(tableFieldName), String))

                End If
            End If
            If Not String.IsNullOrEmpty(customerCode) Then
                customerID = GetCustomerIDByCode(conDest, customerCode)
            End If

            'ReturnTo
            tableFieldName = "deliver_to"
            returnTo = String.Empty
            If Not String.IsNullOrEmpty(tableFieldName) Then
                If Not IsDBNull(dr(tableFieldName)) Then
                    returnTo = Trim(dr(tableFieldName))
                End If

                dirtyData = New DirtyFieldData
                dirtyData.DataType = ConvertedDataType.String
                dirtyData.FieldName = "ReturnTo"
                dirtyData.SingleValue = returnTo
                dirtyList.Add(dirtyData)
            End If

            'ReturnAdd1
            tableFieldName = "address"
            returnAdd1 = String.Empty
            If Not String.IsNullOrEmpty(tableFieldName) Then
                If Not IsDBNull(dr(tableFieldName)) Then
                    returnAdd1 = Trim(dr(tableFieldName))
                End If

                dirtyData = New DirtyFieldData
                dirtyData.DataType = ConvertedDataType.String
                dirtyData.FieldName = "ReturnAdd1"
                dirtyData.SingleValue = returnAdd1
                dirtyList.Add(dirtyData)
            End If

            'ReturnAdd2
            tableFieldName = "address2"
            returnAdd2 = String.Empty
            If Not String.IsNullOrEmpty(tableFieldName) Then
                If Not IsDBNull(dr(tableFieldName)) Then
                    returnAdd2 = Trim(dr(tableFieldName))
                End If

                dirtyData = New DirtyFieldData
                dirtyData.DataType = ConvertedDataType.String
                dirtyData.FieldName = "ReturnAdd2"
                dirtyData.SingleValue = returnAdd2
                dirtyList.Add(dirtyData)
            End If

            'ReturnCity
            tableFieldName = "city"
            returnCity = String.Empty
            If Not String.IsNullOrEmpty(tableFieldName) Then
                If Not IsDBNull(dr(tableFieldName)) Then
                    returnCity = Trim(dr(tableFieldName))
                End If

                dirtyData = New DirtyFieldData
                dirtyData.DataType = ConvertedDataType.String
                dirtyData.FieldName = "ReturnCity"
                dirtyData.SingleValue = returnCity
                dirtyList.Add(dirtyData)
            End If

            'ReturnState
            tableFieldName = ""
            returnState = String.Empty
            If Not String.IsNullOrEmpty(tableFieldName) Then
                If Not IsDBNull(dr(tableFieldName)) Then
                    returnState = Trim(dr(tableFieldName))
                End If

                dirtyData = New DirtyFieldData
                dirtyData.DataType = ConvertedDataType.String
                dirtyData.FieldName = "ReturnState"
                dirtyData.SingleValue = returnState
                dirtyList.Add(dirtyData)
            End If

            'ReturnZip
            tableFieldName = ""
            returnZip = String.Empty
            If Not String.IsNullOrEmpty(tableFieldName) Then
                If Not IsDBNull(dr(tableFieldName)) Then
                    returnZip = Trim(dr(tableFieldName))
                End If

                dirtyData = New DirtyFieldData
                dirtyData.DataType = ConvertedDataType.String
                dirtyData.FieldName = "ReturnZip"
                dirtyData.SingleValue = returnZip
                dirtyList.Add(dirtyData)
            End If

            'UserId (Lookup by users.username)
            tableFieldName = ""
            userName = String.Empty
            If Not String.IsNullOrEmpty(tableFieldName) Then
                If Not IsDBNull(dr(tableFieldName)) Then
                    userName = dr(tableFieldName) & String.Empty
                Else
                    userName = "docupro"
                End If
                userID = GetUserID(conDest, userName)
            Else
                userName = "docupro"
                userID = 1
            End If

            dirtyData = New DirtyFieldData
            dirtyData.DataType = ConvertedDataType.Numeric
            dirtyData.FieldName = "UserID"
            dirtyData.SingleValue = CType(userID, String)
            dirtyList.Add(dirtyData)

            'InstrumentCode (InstrumentID is set after documents are saved to the database)
            tableFieldName = "doc_type"
            instrumentCode = String.Empty
            If Not String.IsNullOrEmpty(tableFieldName) Then
                If Not IsDBNull(dr(tableFieldName)) Then
                    instrumentCode = Trim(CType(dr(tableFieldName), String))
                End If

                dirtyData = New DirtyFieldData
                dirtyData.DataType = ConvertedDataType.Numeric
                dirtyData.FieldName = "InstrumentCode"
                dirtyData.SingleValue = instrumentCode
                dirtyList.Add(dirtyData)
            End If

            'InstrumentName
            tableFieldName = ""
            instrumentName = String.Empty
            If Not String.IsNullOrEmpty(tableFieldName) Then
                If Not IsDBNull(dr(tableFieldName)) Then
                    instrumentName = Trim(CType(dr(tableFieldName), String))
                End If

                dirtyData = New DirtyFieldData
                dirtyData.DataType = ConvertedDataType.String
                dirtyData.FieldName = "InstrumentName"
                dirtyData.SingleValue = instrumentName
                dirtyList.Add(dirtyData)
            End If

            'Consideration
            tableFieldName = ""
            consideration = 0
            Dim considerationText = String.Empty
            If Not String.IsNullOrEmpty(tableFieldName) Then
                If Not IsDBNull(dr(tableFieldName)) Then
                    considerationText = Trim(CType(dr(tableFieldName), String))
                    consideration = CType(Val(considerationText & String.Empty), Decimal)
                End If

                dirtyData = New DirtyFieldData
                dirtyData.DataType = ConvertedDataType.Numeric
                dirtyData.FieldName = "Consideration"
                dirtyData.SingleValue = CType(consideration, String)
                dirtyList.Add(dirtyData)
            End If

            'Notes
            tableFieldName = "notes"
            ' Notes start from the notes column and are then extended with doc_legal, property and
            ' assignment, in that order, each with its own label.
            notes = String.Empty
            If Not String.IsNullOrEmpty(tableFieldName) Then
                If Not IsDBNull(dr(tableFieldName)) Then
                    notes = Trim(CType(dr(tableFieldName), String))
                End If
            End If

            legal = String.Empty
            If Not IsDBNull(dr("doc_legal")) Then
                legal = Trim(CType(dr("doc_legal"), String))
            End If
            ' A newline separator is added only when notes already holds text. With notes "A" and
            ' legal "B" the result is "A", a line break, then "ADDITIONAL LEGAL INFO: B"; empty
            ' notes give just the labelled line.
            If Not String.IsNullOrEmpty(legal) Then
                If Not String.IsNullOrEmpty(notes) Then
                    notes &= Environment.NewLine & "ADDITIONAL LEGAL INFO: " & legal
                Else
                    notes &= "ADDITIONAL LEGAL INFO: " & legal
                End If
            End If

            [property] = String.Empty
            If Not IsDBNull(dr("property")) Then
                [property] = Trim(CType(dr("property"), String))
            End If
            If Not String.IsNullOrEmpty([property]) Then
                If Not String.IsNullOrEmpty(notes) Then
                    notes &= Environment.NewLine & "PROPERTY INFO: " & [property]
                Else
                    notes &= "PROPERTY INFO: " & [property]
                End If
            End If

            assignment = String.Empty
            If Not IsDBNull(dr("assignment")) Then
                assignment = Trim(CType(dr("assignment"), String))
            End If
            If Not String.IsNullOrEmpty(assignment) Then
                If Not String.IsNullOrEmpty(notes) Then
                    notes &= Environment.NewLine & "ASSIGNMENT: " & assignment
                Else
                    notes &= "ASSIGNMENT: " & assignment
                End If
            End If


            dirtyData = New DirtyFieldData
            dirtyData.DataType = ConvertedDataType.String
            dirtyData.FieldName = "Notes"
            dirtyData.SingleValue = notes
            dirtyList.Add(dirtyData)

            'Pages
            tableFieldName = "page_cnt"
            ' Pages default to 1 when page_cnt is null. A non-null value goes through Val, so "3"
            ' gives 3 and blank text gives 0.
            pageCount = 1
            If Not String.IsNullOrEmpty(tableFieldName) Then
                If Not IsDBNull(dr(tableFieldName)) Then
                    pageCount = CType(Val(dr(tableFieldName) & String.Empty), Integer)
                End If
            End If

            'DateReturned
            datePostField = "date_post"
            returnDateStr = String.Empty
            Dim returnDateTemp As Date? = Nothing
            If Not String.IsNullOrEmpty(datePostField) Then
                If Not IsDBNull(dr(datePostField)) Then
                    ' date_post is used only when IsDate accepts it. A date that falls in December
                    ' 1899 is cleared to an empty string, so the cleaner receives no return date
                    ' for it.
                    If IsDate(dr(datePostField)) Then
                        returnDateStr = dr(datePostField).ToString()
                        If Year(DateValue(returnDateStr)) = 1899 AndAlso Month(DateValue(returnDateStr)) = 12 Then
                            returnDateStr = String.Empty
                        End If
                    End If
                End If
            End If

            ' This is the last field added; the whole list then goes to DocumentTextCleaner.Clean.
            ' From that point the document uses the cleaned values in cleanDoc rather than the raw
            ' locals.
            dirtyData = New DirtyFieldData
            dirtyData.DataType = ConvertedDataType.Date
            dirtyData.FieldName = "ReturnDate"
            dirtyData.SingleValue = returnDateStr
            dirtyList.Add(dirtyData)

            'Clean the dirty data
            cleanDoc = DocumentTextCleaner.Clean(dirtyList)

            'Get the cleaned data needed here
            returnState = cleanDoc.ReturnState

            'Update the status bar
            UpdateStatus("Converting doc " & docNum, False)

            'FEE 1-5...for receipt record
            totalReceipt = 0
            fee1 = 0
            fee2 = 0
            fee3 = 0
            fee4 = 0
            fee5 = 0

            ' Each fee is read with Val on its text form, so a null fee stays 0 and non-numeric
            ' text adds 0. For example, fees of 10 and 2.50 with three nulls total 12.50.
            If Not IsDBNull(dr("doc_fee1")) Then
                fee1 = CType(Val(dr("doc_fee1") & ""), Decimal)
            End If
            If Not IsDBNull(dr("doc_fee2")) Then
                fee2 = CType(Val(dr("doc_fee2") & ""), Decimal)
            End If
            If Not IsDBNull(dr("doc_fee3")) Then
                fee3 = CType(Val(dr("doc_fee3") & ""), Decimal)
            End If
            If Not IsDBNull(dr("doc_fee4")) Then
                fee4 = CType(Val(dr("doc_fee4") & ""), Decimal)
            End If
            If Not IsDBNull(dr("doc_fee5")) Then
                fee5 = CType(Val(dr("doc_fee5") & ""), Decimal)
            End If

            totalReceipt = fee1 + fee2 + fee3 + fee4 + fee5

            'Create receipt and get the new receipt ID
            receiptID = 0
            receiptNumber = String.Empty
            ' A receipt, and later its item and transactions, is created only when the fees add up
            ' to more than zero; otherwise receiptID stays 0 on the document.
            If totalReceipt > 0 Then
                'Get a unique receipt number
                receiptNumber = "CO" & (GetReceiptCount(conDest) + 1).ToString().PadLeft(6, "0"c)

                'Create receipt record
                receiptRecord = New Domain.Receipt()
                ' The receipt number is "CO" followed by the current receipt count plus one,
                ' padded to six digits; a count of 41 gives "CO000042".
                receiptRecord.ReceiptNumber = receiptNumber
                ' The receipt is dated with the cleaned record date and time from the source row,
                ' not the time of conversion.
                receiptRecord.ReceiptDateTime = cleanDoc.RecordDateTime
                receiptRecord.Memo = String.Empty
                receiptRecord.CustomerID = customerID
                receiptRecord.CustomerName = String.Empty
                receiptRecord.Amount = totalReceipt

                DataController.receipt.StoreReceipt(receiptRecord)

                'Get generated key
                sql = "SELECT IDENT_CURRENT('Receipts')"
                ' IDENT_CURRENT reports the last identity generated for Receipts in any session,
                ' so it returns the row just stored whatever connection StoreReceipt used,
                ' provided no other insert into Receipts happened in between. Appending an empty
                ' string before Val turns a null result into 0.
                cmd.CommandText = sql
                receiptID = CType(Val(cmd.ExecuteScalar() & ""), Integer)
            End If

            ' The created and modified timestamps are both set to the moment of conversion rather
            ' than to dates from the source.
            dateCreated = Now.Date + Now.TimeOfDay
            dateModified = Now.Date + Now.TimeOfDay
            modifiedCount = 0

            'Insert converted document into Documents table and obtain the new docID

            doc = New Domain.Document()
            ' Document fields come from cleanDoc where a cleaned value exists. Customer,
            ' department, pages and receipt come from the locals above, and the remaining fields
            ' are fixed empty strings or zeros.
            doc.DocNum = cleanDoc.DocNumber
            doc.DocDate = cleanDoc.DocDate
            doc.RecDateTime = cleanDoc.RecordDateTime
            doc.DeptID = departmentID
            doc.Consideration = 0
            doc.Notes = cleanDoc.Notes
            doc.CreatorID = cleanDoc.UserID
            doc.DateCreated = dateCreated
            doc.DateModified = dateModified
            doc.DateReturned = cleanDoc.ReturnDate
            doc.DateValidated = docDateValidated
            doc.Pages = pageCount
            doc.CustID = customerID
            doc.UCCDesc = String.Empty
            doc.ReturnTo = cleanDoc.ReturnTo
            doc.ReturnAddress1 = cleanDoc.ReturnAdd1
            doc.ReturnAddress2 = cleanDoc.ReturnAdd2
            doc.ReturnCity = cleanDoc.ReturnCity
            doc.ReturnState = String.Empty
            doc.ReturnZip = String.Empty
            doc.FileNumber = String.Empty
            doc.OldDocNumber = String.Empty
            doc.Paid = 0
            doc.eVendorID = 0
            doc.ReceivedFrom = String.Empty
            doc.TitleNumber = String.Empty
            doc.ReleasedBy = String.Empty
            doc.ReceiptID = receiptID

            ' The document must be stored before the event logs, document instrument and receipt
            ' item, because all of them need its ID. That ID is then found by GetDocID using the
            ' raw docNum rather than cleanDoc.DocNumber.
            DataController.Documents.StoreDocument(doc)

            'Get the document ID by its number
            docID = GetDocID(conDest, docNum)

            'Create eventlog entries
            eventLog = New List(Of Domain.EventLog)

            ' Two entries are written for each document. One is a Converted entry stamped with the
            ' current time as text, long time then short date; the other is a Created entry
            ' stamped with dateCreated. Both use user 1 and this machine's name.
            Dim EL = New Domain.EventLog()
            EL.Title = "Converted"
            EL.Details = "Document " & docNum & " was converted into Document Pro."
            EL.ItemType = Domain.ItemType.Document
            EL.EventDateTime = Now.ToLongTimeString & " " & Now.ToShortDateString
            EL.UserID = 1
            EL.ItemID = docID
            EL.WorkStation = GetMachineName()
            eventLog.Add(EL)

            EL = New Domain.EventLog()
            EL.Title = "Created"
            EL.Details = "Document " & docNum & " created."
            EL.ItemType = Domain.ItemType.Document
            EL.EventDateTime = dateCreated
            EL.ItemID = docID
            EL.UserID = 1
            EL.WorkStation = GetMachineName()
            eventLog.Add(EL)

            If modifiedCount > 0 Then
                EL = New Domain.EventLog()
                EL.Title = "Modified"
                EL.Details = "Document " & docNum & " was modified."
                EL.ItemType = Domain.ItemType.Document
                EL.EventDateTime = dateCreated
                EL.ItemID = docID
                EL.UserID = 1
                EL.WorkStation = String.Empty
                eventLog.Add(EL)
            End If

            'add Eventlog records
            DataController.EventLogProvider.StoreEventLogs(eventLog)

            'InstrumentId
            instrumentID = GetInstIDByCode(conDest, instrumentCode)
            ' An instrument code not yet in the destination is added with the code as both name
            ' and code and book type 0. It is then looked up again so the new ID is used, and a
            ' log entry records the addition.
            If instrumentID = 0 Then
                'Instrument not found. add a new instrument using the code value from the source doc
                instrument = New Domain.Instrument()
                instrument.Name = instrumentCode
                instrument.Code = instrumentCode            'code
                instrument.BookTypeID = 0
                instrument.Party1 = String.Empty
                instrument.Party2 = String.Empty

                DataController.Instruments.StoreInstrument(instrument)
                instrumentID = GetInstIDByCode(conDest, instrumentCode)

                WriteLogEntry(docNum & "> Instrument not found. Added new instrument using code " & instrumentCode & " for the name and code fields.")
            End If

            'add doc instruments with book /page data
            docBook = Trim(dr("doc_book") & String.Empty)
            Try
                docPage = dr("doc_page") & String.Empty
            Catch ex As Exception
                docPage = String.Empty
            End Try

            ' Each document gets one DocumentInstrument linking its ID to the instrument, with
            ' this book and page.
            documentInstrument = New Domain.DocumentInstrument()
            documentInstrument.DocumentId = docID
            documentInstrument.InstrumentId = instrumentID
            documentInstrument.Book = docBook
            documentInstrument.Page = docPage

            DataController.DocumentInstruments.StoreDocumentInstrument(documentInstrument)

            'add receipt item records if there are any charges associated with the document
            If totalReceipt > 0 Then
                ' The whole fee total is booked as a single receipt item against the document and
                ' its instrument.
                Dim receiptItemList As List(Of Domain.ReceiptItem) = New List(Of Domain.ReceiptItem)

                receiptItem = New Domain.ReceiptItem()
                receiptItem.ReceiptID = receiptID
                receiptItem.DocID = docID
                receiptItem.InstrumentID = instrumentID
                receiptItem.ChargeTotal = totalReceipt

                receiptItemList.Add(receiptItem)
                DataController.receiptitem.StoreReceiptItems(receiptItemList)

                'get generated key
                sql = "SELECT IDENT_CURRENT('ReceiptItems')"
                ' As for the receipt, IDENT_CURRENT fetches the newest ReceiptItems key so that
                ' both transactions can point at the item.
                cmd.CommandText = sql
                receiptItemID = CType(cmd.ExecuteScalar(), Integer)

                'Add transaction items
                transaction = New List(Of Domain.Transaction)
                ' The two transactions mirror each other: a Charge of minus the total on account 1
                ' and a Cash payment of plus the total on account 0. A 12.50 receipt therefore
                ' gives -12.50 and 12.50, which net to zero.
                transactionRecord = New Domain.Transaction()
                transactionRecord.ReceiptID = receiptID
                transactionRecord.ReceiptItemID = receiptItemID
                transactionRecord.DocID = docID
                transactionRecord.AccountID = 1
                transactionRecord.Amount = totalReceipt * -1
                transactionRecord.PaymentType = "Charge"

                transaction.Add(transactionRecord)

                transactionRecord = New Domain.Transaction()
                transactionRecord.ReceiptID = receiptID
                transactionRecord.ReceiptItemID = receiptItemID
                transactionRecord.DocID = docID
                transactionRecord.AccountID = 0
                transactionRecord.Amount = totalReceipt
                transactionRecord.PaymentType = "Cash"

                transaction.Add(transactionRecord)

                DataController.transaction.StoreTransactions(transaction)

            End If

            'Yield execution so Windows Messages can be processed
            Application.DoEvents()

        Loop

        ' DoEvents at the end of each row lets the status text repaint and the form respond during
        ' long runs, so form events can run between documents. Only the reader and the two
        ' commands are released here; the connections were passed in and stay open.
        dr.Close()
        cmdSel.Dispose()
        cmd.Dispose()
    End Sub

#End Region

End Class
