' Copies grantor and grantee names from legacy source tables into the destination Parties table,
' linking each name to a document that has already been converted by looking up its document
' number. ConvertGrantors and ConvertGrantees read dBase tables over OLE DB and insert rows
' directly, numbering the parties of each document from the order of consecutive rows.
' ConvertParties reads two tables over ODBC, passes each row's fields through PartyTextCleaner,
' and stores the cleaned result through ConversionStorage.DataController.Parties. Each method
' needs a department chosen in cboDepartments; otherwise it sets mWarning and returns before
' reading anything. Rows whose document number matches no converted document are logged and not
' written.
Imports System.IO
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports ConversionStorage.Domain

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form


#Region "****************** CONVERT GRANTORS TO ""PARTIES"" TABLE   M O V E S "

    ''' <summary>
    ''' Writes one Parties row, typed Grantor, for each grantor.dbf record whose document exists in
    ''' the destination. Both connections must already be open, and the caller keeps ownership of
    ''' them.
    ''' </summary>
    Public Sub ConvertGrantors(ByVal conSrc As OleDbConnection, _
                              ByVal conDest As SqlConnection)
        Dim sSql As String
        Dim cmdSource As New OleDbCommand
        Dim cmdDest As New SqlCommand
        Dim drSource As OleDbDataReader
        Dim daSource As New OleDbDataAdapter
        Dim tblSource As New DataTable
        Dim iRows As Integer
        Dim iDeptID As Integer

        Dim sDeptName As String
        Dim iSeq As Integer
        Dim iDocID As Integer
        Dim sDocNumber, sGrantor As String

        Dim sPrevDocNumber As String
        Dim sStartDoc As String = String.Empty

        sStartDoc = txtStartDoc.Text

        'set the source database connection to the current 
        cmdSource.Connection = conSrc
        cmdDest.Connection = conDest

        ' Reset on every call so the caller can tell whether this run stopped because no
        ' department was selected.
        mWarning = False
        If cboDepartments.Text = "" Then
            MessageBox.Show("Please select a department from the list.", "No Department Selected")
            mWarning = True
            Return
        End If
        sDeptName = cboDepartments.Text
        iDeptID = modConversion.GetDepartmentID(conDest, sDeptName)
        sSql = "SELECT * FROM grantor.dbf"
        cmdSource.CommandText = sSql
        daSource.SelectCommand = cmdSource
        ' Fill loads the whole table into tblSource, and the same command is executed again below
        ' as a reader. Fill opens a closed connection by itself, but ExecuteReader does not, so
        ' conSrc must be open.
        daSource.Fill(tblSource)
        iRows = tblSource.Rows.Count

        drSource = cmdSource.ExecuteReader
        While drSource.Read
            'get the document id by the doc number
            sDocNumber = drSource("doc_numb") & ""
            iDocID = modConversion.GetDocID(conDest, sDocNumber)
            ' A zero ID means no converted document matched. The row is still logged and counted
            ' in the sequence, but the insert below is skipped.
            If iDocID = 0 Then
                WriteLogEntry(sDocNumber & "> document not found")
            End If

            sGrantor = drSource("indx_line") & ""
            ' Names longer than 70 characters keep only their first 70. The full name goes to the
            ' log first so nothing is lost unseen.
            If sGrantor.Length > 70 Then
                WriteLogEntry(sDocNumber & "> truncating party name " & sGrantor)
                sGrantor = sGrantor.Substring(0, 70)
            End If
            ' The counter restarts only when the doc number changes from the previous row, so the
            ' numbering relies on rows of one document being adjacent. For example, docs A, A, B,
            ' A get SortOrder 1, 2, 1, 1.
            If sDocNumber <> sPrevDocNumber Then
                iSeq = 0
            End If
            iSeq += 1
            UpdateStatus("Converting grantors " & sGrantor, False)

            If iDocID > 0 Then
                sSql = "INSERT INTO Parties ([DocID], [PartyName], [PartyType], [SortOrder]) VALUES (@DocID, @PartyName, @PartyType, @SortOrder)"
                cmdDest.CommandText = sSql
                ' The same command object is reused for every insert, so the parameters from the
                ' previous row must be cleared first.
                cmdDest.Parameters.Clear()
                cmdDest.Parameters.AddWithValue("@DocID", iDocID)
                cmdDest.Parameters.AddWithValue("@PartyName", sGrantor)
                ' The enum is stored as its integer value.
                cmdDest.Parameters.AddWithValue("@PartyType", CInt(PartyType.Grantor))
                cmdDest.Parameters.AddWithValue("@SortOrder", iSeq)
                cmdDest.ExecuteNonQuery()
            End If

            sPrevDocNumber = sDocNumber
        End While
        ' The connections themselves are left open for the caller.
        drSource.Close()
        cmdSource.Dispose()
        cmdDest.Dispose()

    End Sub

#End Region

#Region "****************** CONVERT GRANTEEES TO ""PARTIES"" TABLE   M O V E S "

    ''' <summary>
    ''' Works the same way as ConvertGrantors, but reads grantee.dbf and writes PartyType.Grantee
    ''' rows with their own per-document SortOrder numbering.
    ''' </summary>
    Public Sub ConvertGrantees(ByVal conSrc As OleDbConnection, _
                              ByVal conDest As SqlConnection)
        Dim sSql As String
        Dim cmdSource As New OleDbCommand
        Dim cmdDest As New SqlCommand
        Dim drSource As OleDbDataReader
        Dim daSource As New OleDbDataAdapter
        Dim tblSource As New DataTable
        Dim iRows As Integer
        Dim iDeptID As Integer

        Dim sDeptName As String
        Dim iSeq As Integer
        Dim iDocID As Integer
        Dim sDocNumber, sGrantee As String

        Dim sPrevDocNumber As String
        Dim sStartDoc As String = String.Empty

        sStartDoc = txtStartDoc.Text

        'set the source database connection to the current 
        cmdSource.Connection = conSrc
        cmdDest.Connection = conDest

        mWarning = False
        If cboDepartments.Text = "" Then
            MessageBox.Show("Please select a department from the list.", "No Department Selected")
            mWarning = True
            Return
        End If
        sDeptName = cboDepartments.Text
        iDeptID = modConversion.GetDepartmentID(conDest, sDeptName)
        sSql = "SELECT * FROM grantee.dbf"
        cmdSource.CommandText = sSql
        daSource.SelectCommand = cmdSource
        daSource.Fill(tblSource)
        iRows = tblSource.Rows.Count

        drSource = cmdSource.ExecuteReader
        While drSource.Read
            'get the document id by the doc number
            sDocNumber = drSource("doc_numb") & ""
            iDocID = modConversion.GetDocID(conDest, sDocNumber)
            If iDocID = 0 Then
                WriteLogEntry(sDocNumber & "> document not found")
            End If

            sGrantee = drSource("indx_line") & ""
            If sGrantee.Length > 70 Then
                WriteLogEntry(sDocNumber & "> truncating party name " & sGrantee)
                sGrantee = sGrantee.Substring(0, 70)
            End If
            ' As with grantors, SortOrder restarts at 1 only when the doc number differs from the
            ' previous row's.
            If sDocNumber <> sPrevDocNumber Then
                iSeq = 0
            End If
            iSeq += 1
            UpdateStatus("Converting grantees " & sGrantee, False)

            If iDocID > 0 Then
                sSql = "INSERT INTO Parties ([DocID], [PartyName], [PartyType], [SortOrder]) VALUES (@DocID, @PartyName, @PartyType, @SortOrder)"
                cmdDest.CommandText = sSql
                cmdDest.Parameters.Clear()
                cmdDest.Parameters.AddWithValue("@DocID", iDocID)
                cmdDest.Parameters.AddWithValue("@PartyName", sGrantee)
                cmdDest.Parameters.AddWithValue("@PartyType", CInt(PartyType.Grantee))
                cmdDest.Parameters.AddWithValue("@SortOrder", iSeq)
                cmdDest.ExecuteNonQuery()
            End If

            sPrevDocNumber = sDocNumber
        End While
        drSource.Close()
        cmdSource.Dispose()
        cmdDest.Dispose()

    End Sub

#End Region

#Region " CONVERT PARTIES "

    ''' <summary>
    ''' Converts grantors from [Parties Table] and then grantees from CCAMCPP.txt over one ODBC
    ''' connection. Each row becomes a list of named raw fields (DocNumber, PartyName, SortOrder,
    ''' PartyType), which PartyTextCleaner.Clean turns into a CleanedUpParty. That result is copied
    ''' into a Party and stored. lstParties collects every Party built, whether or not it was
    ''' stored.
    ''' </summary>
    Public Sub ConvertParties(ByVal conSrc As Odbc.OdbcConnection, _
                              ByVal conDest As SqlConnection)
        Dim sSql As String
        Dim cmdSource As New Odbc.OdbcCommand
        Dim cmdDest As New SqlCommand
        Dim drSource As Odbc.OdbcDataReader
        Dim daSource As New Odbc.OdbcDataAdapter
        Dim tblSource As New DataTable
        Dim iDeptID As Integer

        Dim sDeptName As String
        Dim iDocID As Integer

        Dim lstDocs As New List(Of Party)
        Dim lstParties As New List(Of Party)

        'set the source database connection to the current 
        cmdSource.Connection = conSrc
        cmdDest.Connection = conDest
        mWarning = False

        If cboDepartments.Text = "" Then
            MessageBox.Show("Please select a department from the list.", "No Department Selected")
            mWarning = True
            Return

        End If

        sDeptName = cboDepartments.Text
        ' The grantor lookup in the first loop narrows by this department ID. The grantee lookup
        ' in the second loop does not pass it.
        iDeptID = modConversion.GetDepartmentID(conDest, sDeptName)

        sSql = "SELECT * FROM [Parties Table]"
        cmdSource.CommandText = sSql

        drSource = cmdSource.ExecuteReader
        While drSource.Read

            ' A new list is made for each row so that fields from one row never carry into the
            ' next.
            Dim lstDirty As New List(Of DirtyFieldData)
            Dim sDocField As String = "ReceivingNumber"
            Dim sDocNumberStripped As String = String.Empty
            ' A null receiving number leaves the doc number empty, and the GetDocID lookup then
            ' runs with that empty string.
            If Not String.IsNullOrEmpty(sDocField) AndAlso Not IsDBNull(drSource(sDocField)) Then
                sDocNumberStripped = Trim(drSource(sDocField))
            End If
            Dim dataObject As New DirtyFieldData
            dataObject.DataType = ConvertedDataType.String
            dataObject.FieldName = "DocNumber"
            dataObject.SingleValue = sDocNumberStripped
            lstDirty.Add(dataObject)

            'get the document  by the doc number
            iDocID = modConversion.GetDocID(conDest, sDocNumberStripped, iDeptID)

            Dim sPartyField As String = "GrantorName-60"
            Dim sPartyName As String = String.Empty
            If Not String.IsNullOrEmpty(sPartyField) Then
                If Not IsDBNull(drSource(sPartyField)) Then
                    sPartyName = Trim(drSource(sPartyField))
                End If
            End If


            ' Because it has no initializer, this VB local keeps its value from the previous loop
            ' pass. A row with a null sequence number therefore reuses the last row's number, or 0
            ' on the first row.
            Dim grantorSeq As Integer
            dataObject = New DirtyFieldData
            dataObject.DataType = ConvertedDataType.String
            dataObject.FieldName = "PartyName"
            dataObject.SingleValue = sPartyName
            lstDirty.Add(dataObject)

            If drSource("GrantorSequenceNumber") IsNot Convert.DBNull Then
                ' Val reads the leading numeric part of the text, so "3" gives 3, "12A" gives 12,
                ' and text that does not start with a number gives 0.
                grantorSeq = Val(drSource("GrantorSequenceNumber") & "")

            End If

            dataObject = New DirtyFieldData
            dataObject.DataType = ConvertedDataType.Numeric
            dataObject.FieldName = "SortOrder"
            dataObject.SingleValue = grantorSeq
            lstDirty.Add(dataObject)

            dataObject = New DirtyFieldData
            dataObject.DataType = ConvertedDataType.Numeric
            dataObject.FieldName = "PartyType"
            ' 1 marks grantors here, and the second loop uses 2 for grantees. The values actually
            ' stored are the ones the cleaner returns.
            dataObject.SingleValue = 1
            lstDirty.Add(dataObject)

            ' Only the name, type and sort order come from the cleaner. DocumentID comes from the
            ' lookup above.
            Dim partyClean As CleanedUpParty = PartyTextCleaner.Clean(lstDirty)

            Dim grantor As New Party
            grantor.DocumentID = iDocID
            grantor.PartyName = partyClean.PartyName
            grantor.PartyType = partyClean.PartyType
            grantor.SortOrder = partyClean.SortOrder
            lstParties.Add(grantor)

            UpdateStatus("Converting party " & sPartyName & " for doc " & sDocNumberStripped, False)
            If iDocID > 0 Then
                Try
                    ' A failed store is logged with the doc number and name, and the loop goes on
                    ' to the next row. The Finally block flushes the log so entries already
                    ' written reach the file even if a later row stops the run.
                    ConversionStorage.DataController.Parties.StoreParty(grantor)
                Catch ex As Exception
                    WriteLogEntry(sDocNumberStripped & "> exception occurred writing grantor record: " & grantor.PartyName)
                Finally
                    mLogWriter.Flush()

                End Try

            Else
                ' Unmatched rows are logged by party name only, without the doc number.
                WriteLogEntry("No document found for grantor " & grantor.PartyName)
            End If
        End While
        ' The reader must be closed before the same command is run again with the second query.
        drSource.Close()


        ' The grantee pass reads a text file through the same ODBC connection.
        sSql = "SELECT * FROM CCAMCPP.txt"
        cmdSource.CommandText = sSql

        drSource = cmdSource.ExecuteReader

        While drSource.Read
            Dim lstDirty As New List(Of DirtyFieldData)

            Dim sDocNumberStripped As String
            If drSource("ReceivingNumber") IsNot Convert.DBNull Then
                sDocNumberStripped = Trim(drSource("ReceivingNumber"))
            Else
                ' Unlike the grantor pass, a null receiving number becomes "0" here rather than an
                ' empty string.
                sDocNumberStripped = "0"
            End If
            Dim dataObject As New DirtyFieldData
            dataObject.DataType = ConvertedDataType.String
            dataObject.FieldName = "DocNumber"
            dataObject.SingleValue = sDocNumberStripped
            lstDirty.Add(dataObject)

            iDocID = modConversion.GetDocID(conDest, sDocNumberStripped)

            Dim sGrantee As String
            If drSource("GranteeName-60") IsNot Convert.DBNull Then

                sGrantee = Trim(drSource("GranteeName-60")) & ""

            Else
                sGrantee = String.Empty
            End If
            dataObject = New DirtyFieldData
            dataObject.DataType = ConvertedDataType.String
            dataObject.FieldName = "PartyName"
            dataObject.SingleValue = sGrantee
            lstDirty.Add(dataObject)
            ' Like grantorSeq, this keeps the previous row's value when the field is null, because
            ' it is declared without an initializer inside the loop.
            Dim granteeSeq As Integer
            If drSource("GranteeSequenceNumber") IsNot Convert.DBNull Then
                granteeSeq = Val(drSource("GranteeSequenceNumber") & "")
            End If
            dataObject = New DirtyFieldData
            dataObject.DataType = ConvertedDataType.Numeric
            dataObject.FieldName = "SortOrder"
            dataObject.SingleValue = granteeSeq
            lstDirty.Add(dataObject)

            dataObject = New DirtyFieldData
            dataObject.DataType = ConvertedDataType.Numeric
            dataObject.FieldName = "PartyType"
            dataObject.SingleValue = 2
            lstDirty.Add(dataObject)

            Dim partyClean As CleanedUpParty = PartyTextCleaner.Clean(lstDirty)

            Dim grantee As New Party
            grantee.DocumentID = iDocID
            grantee.PartyName = partyClean.PartyName
            grantee.PartyType = partyClean.PartyType
            grantee.SortOrder = partyClean.SortOrder
            lstParties.Add(grantee)

            UpdateStatus("Converting party " & sGrantee & " for doc " & sDocNumberStripped, False)
            ' A zero ID, including the one from a "0" doc number that matches nothing, leads to a
            ' log entry instead of a store.
            If iDocID > 0 Then
                Try
                    ConversionStorage.DataController.Parties.StoreParty(grantee)
                Catch ex As Exception
                    WriteLogEntry(sDocNumberStripped & "> exception occurred writing party record: " & grantee.PartyName)
                Finally
                    mLogWriter.Flush()

                End Try
            Else
                WriteLogEntry(" no document found for grantee " & grantee.PartyName)
            End If
        End While

        ' Only the reader and the commands are released here. Both connections stay open for the
        ' caller.
        drSource.Close()

        cmdSource.Dispose()
        cmdDest.Dispose()
    End Sub

#End Region

End Class
