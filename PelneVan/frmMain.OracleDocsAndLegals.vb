' Two routines on the main form copy records from a source database into the destination SQL
' Server store. ConvertOracleDocs reads the DOCUMENT rows that pass a format and title filter,
' maps the creator and modifier names to destination user IDs, rebuilds the creation and
' modification timestamps and fetches each document's bytes from DOCUMENTDATA, or from
' DOCUMENTDATA2 when the first table has no row. ConvertLegals needs a department chosen in
' cboDepartments. It then reads the unplatted legal table and, after it, the platted legal table,
' packing each row's columns into DirtyFieldData entries, cleaning them with LegalTextCleaner and
' storing a Legal tied to the document found by number in that department. Progress and failures
' are reported through UpdateStatus and WriteLogEntry.
Imports System.Data.SqlClient
Imports System.Data.Common
Imports ConversionStorage.DataController
Imports ConversionStorage.Domain
Imports System.Math

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    '**************************************************************************************************************************************
    '************************************** CONVERTING DOCUMENTS FROM ORACLE CONVERSION **************************************************************
    Public Sub ConvertOracleDocs(ByVal conSrc As DbConnection, ByVal conDest As SqlConnection)
        ' A second destination connection, built from conDest's connection string, is opened and
        ' closed inside this method; conDest itself is used as passed and is never closed here.
        Dim conSource As New SqlConnection()
        Dim srcCOMSelectDocument As New Odbc.OdbcCommand
        Dim destCMDSelectDocData As New SqlClient.SqlCommand
        Dim srcCMDGetDocData As New Odbc.OdbcCommand
        Dim destCMDRoles As New SqlClient.SqlCommand
        Dim ntSectionID As Decimal = Nothing
        Dim modifiedDate As Date
        Dim modifiedBy As String
        Dim modifiedByID As Integer
        Dim dCreatedDate As Date
        Dim createdBy As String
        Dim createdByID As Integer
        Dim strFieldList As String = String.Empty
        Dim strPagesOrderBy As String = String.Empty
        Dim strResourcePath As String = String.Empty
        Dim strDocID As String
        Dim strFullResourcePath As String = String.Empty
        Dim paralegal As String = String.Empty
        Dim legalAsst As String = String.Empty
        Dim secretary As String = String.Empty
        Dim nPageCount As Integer = 1
        Dim nTemp As Integer = 0
        Dim strNote As String = String.Empty
        Dim strFormat As String = String.Empty
        Dim strMimeTypeID As String = String.Empty
        Dim strRoleNote As String = String.Empty

        Dim strSQL As String
        Dim strLastCompletedDocID As String = String.Empty
        Dim strCriteriaDocID As String

        Dim parallegalID As Integer = 0
        Dim legalAsstID As Integer = 0
        Dim secretaryID As Integer = 0
        Dim strTopNum As String = String.Empty

        ' Both ODBC commands run on the caller's source connection, while the document reader is
        ' still open.
        srcCOMSelectDocument.Connection = conSrc

        conSource.ConnectionString = conDest.ConnectionString
        conSource.Open()
        destCMDRoles.Connection = conSource

        srcCMDGetDocData.Connection = conSrc
        destCMDSelectDocData.Connection = conDest

        ' The destination Options table supplies the resource root; the image folder is derived
        ' from it by appending \Images\.
        strSQL = "SELECT OptionValue FROM Options WHERE OptionKey = 'resource_path'"
        destCMDSelectDocData.CommandText = strSQL

        strResourcePath = destCMDSelectDocData.ExecuteScalar & "\Images\"
        ' strLastCompletedDocID starts empty and is not reassigned before this test, so no
        ' DOCUMENTID lower bound is added; a non-empty value would add a bound such as AND
        ' DOCUMENTID >= 'X'.
        If strLastCompletedDocID <> String.Empty Then
            strCriteriaDocID = "AND DOCUMENTID >= '" & strLastCompletedDocID & "' "
        Else
            strCriteriaDocID = String.Empty
        End If

        ' Only the exact spellings ALL, all and * clear the row limit; for example a value of 5
        ' would become " Top 5" and produce "SELECT Top 5 * FROM DOCUMENT ...". As declared,
        ' strTopNum is empty, so no limit is applied.
        If strTopNum = "ALL" Or strTopNum = "all" Or strTopNum = "*" Then strTopNum = String.Empty
        If strTopNum <> String.Empty Then strTopNum = " Top " + strTopNum
        ' Selected rows have a format starting with application/idoc, a title not starting with TN
        ' and a format not ending in MA. They are ordered by DOCUMENTID, so a resume bound of the
        ' form DOCUMENTID >= X lines up with that order.
        strSQL = "SELECT" & strTopNum & " * FROM DOCUMENT WHERE DOCUMENTFORMAT LIKE 'application/idoc%' AND DOCUMENTTITLE NOT LIKE 'TN%' AND DOCUMENTFORMAT NOT LIKE '%MA' " & strCriteriaDocID & "ORDER BY DOCUMENTID"
        srcCOMSelectDocument.CommandText = strSQL
        ' The reader stays open for the whole loop and is closed only after it ends.
        Dim rdrOracleDocs = srcCOMSelectDocument.ExecuteReader
        While rdrOracleDocs.Read
            ' Appending String.Empty coerces the column value to a String before it is assigned.
            strDocID = rdrOracleDocs.Item("DOCUMENTID") & String.Empty
            modifiedBy = rdrOracleDocs.Item("MODIFIEDBY") & String.Empty
            ' Each row makes two GetUserID lookups against the destination, one for the modifier
            ' name and one for the creator name.
            modifiedByID = GetUserID(conDest, modifiedBy)
            createdBy = rdrOracleDocs.Item("CREATEDBY") & String.Empty
            createdByID = GetUserID(conDest, createdBy)
            ' The timestamp is rebuilt by formatting the column as text, extracting its date part
            ' and its time part separately and joining them with a space before CDate parses the
            ' result. Both the formatting and the parsing follow the current culture, so the
            ' source value must be a date that culture can read.
            dCreatedDate = CDate(CStr(DateValue(CStr(rdrOracleDocs.Item("CREATEDATE")))) & " " & CStr(TimeValue(CStr(rdrOracleDocs.Item("CREATEDATE")))))
            modifiedDate = CDate(CStr(DateValue(CStr(rdrOracleDocs.Item("MODIFICATIONDATE")))) & " " & CStr(TimeValue(CStr(rdrOracleDocs.Item("MODIFICATIONDATE")))))
            Dim strDocTable As String = String.Empty
            'get document data
            srcCMDGetDocData.CommandText = "SELECT DOCUMENTDATA FROM DOCUMENTDATA WHERE DOCUMENTID = '" & SqlSafe(strDocID) & "'"
            ' When DOCUMENTDATA has no row for this ID, ExecuteScalar returns Nothing and
            ' DOCUMENTDATA2 is chosen as the table to read.
            Dim byteDoc() As Byte = srcCMDGetDocData.ExecuteScalar
            If byteDoc IsNot Nothing Then
                strDocTable = "DOCUMENTDATA"
            Else
                strDocTable = "DOCUMENTDATA2"
            End If
            ' The bytes are read again from the chosen table, so for documents held in
            ' DOCUMENTDATA the same data is fetched a second time.
            srcCMDGetDocData.CommandText = "SELECT DOCUMENTDATA FROM " & strDocTable & " WHERE DOCUMENTID = '" & SqlSafe(strDocID) & "'"
            Dim imagearray() As Byte = srcCMDGetDocData.ExecuteScalar
            ' These values are computed for each row but are not read before the loop moves on.
            Dim strCreatedDate = Now.ToShortDateString
            Dim strModDate = Now.ToShortDateString
            Dim strNotesReviewed = String.Empty
        End While

        ' Cleanup runs only when the loop finishes normally; an exception inside the loop skips it
        ' and leaves conSource open.
        rdrOracleDocs.Close()
        srcCMDGetDocData.Dispose()
        srcCOMSelectDocument.Dispose()
        destCMDRoles.Dispose()
        destCMDSelectDocData.Dispose()
        conSource.Close()
    End Sub

    '************************************** CONVERTING OF LEGALS ********************************************************

    Public Sub ConvertLegals(ByVal conSrc As Odbc.OdbcConnection, ByVal conDest As SqlConnection)
        ' srcCMD2, destCMD, srcAdapter and legalTable are set up here, but the code below reads
        ' only through srcCMD.
        Dim srcCMD As New Odbc.OdbcCommand
        Dim srcCMD2 As New Odbc.OdbcCommand
        Dim destCMD As New SqlClient.SqlCommand
        Dim srcAdapter As New Odbc.OdbcDataAdapter
        Dim srcReader As Odbc.OdbcDataReader
        Dim legalTable As New DataTable

        srcCMD.Connection = conSrc      'only need one source connection since source table is jet
        srcCMD2.Connection = conSrc
        destCMD.Connection = conDest
        ' mWarning is cleared on entry and set again only when no department is selected, so after
        ' the call it shows whether the early exit was taken.
        mWarning = False

        If cboDepartments.Text = "" Then        'first check dpt selection
            MessageBox.Show("Please select a department from the list.", "No Department Selected")
            mWarning = True
            Exit Sub
        End If

        ' Every legal from both tables is matched to documents in this single department.
        Dim nDeptID As Integer
        Dim strSQL As String
        Dim strDept As String
        strDept = cboDepartments.Text                   'pick up dept selection
        nDeptID = GetDepartmentID(conDest, strDept)     'get Dept ID that goes with Dept selection

        '******************MOVE TABLE: Legal Table (unplatted)  *********************************

        strSQL = "SELECT * FROM [Legal Table (unplatted)]"  'select all unplatted legals
        srcCMD.CommandText = strSQL
        ' The unplatted rows are streamed, and each row is stored or logged before the next row is
        ' read.
        srcReader = srcCMD.ExecuteReader()
        While srcReader.Read()
            Dim strDocNumber As String = String.Empty
            ' A fresh list is built for each row, so entries never carry over from one legal to
            ' the next.
            Dim dirtyLegals As New List(Of DirtyFieldData)
            ' DOCID is the only non-empty column name in this part, so this is always the first
            ' entry in the list and always read from the row.
            Dim strDocIDField As String = "DOCID"
            Dim strDoc As String = String.Empty
            If Not String.IsNullOrEmpty(strDocIDField) Then
                If Not IsDBNull(srcReader.Item(strDocIDField)) Then strDoc = Trim(srcReader.Item(strDocIDField)) & String.Empty
                Dim legalData = New DirtyFieldData
                legalData.DataType = CommonUtil.ConvertedDataType.String
                legalData.FieldName = "DocNumber"
                legalData.SingleValue = strDoc
                dirtyLegals.Add(legalData)
            End If
            ' A failed lookup (a non-positive result) does not stop the row from being processed;
            ' it only stops the store step further down.
            Dim nDocID As Integer = GetDocID(conDest, strDoc, nDeptID)  'find doc ID for given Doc nuber and given Dept ID - return a single value

            '===================================================================================================================================================
            ' LEGAL_ID
            Dim strLegalIDField As String = ""
            ' strLegalIDField is empty, so this block is skipped: no Sort entry is added and
            ' strLegal_ID stays empty, which later gives a sort value of 0.
            Dim strLegal_ID As String = String.Empty
            If Not String.IsNullOrEmpty(strLegalIDField) Then
                If Not IsDBNull(srcReader.Item(strLegalIDField)) Then
                    strLegal_ID = Trim(srcReader.Item(strLegalIDField))
                Else
                    strLegal_ID = String.Empty
                End If
                Dim legalData = New DirtyFieldData
                legalData.DataType = CommonUtil.ConvertedDataType.Numeric
                legalData.FieldName = "Sort"
                legalData.SingleValue = strLegal_ID
                dirtyLegals.Add(legalData)

            End If
            Dim strCityField As String = ""
            Dim strCity As String = String.Empty
            ' City and Subdivision are added only inside their If blocks, so with empty column
            ' names neither entry reaches the cleaner for unplatted rows.
            If Not String.IsNullOrEmpty(strCityField) Then
                If Not IsDBNull(srcReader.Item(strCityField)) Then strCity = Trim(srcReader.Item(strCityField)) 'city code
                Dim legalData = New DirtyFieldData
                legalData.DataType = CommonUtil.ConvertedDataType.String
                legalData.FieldName = "City"
                legalData.SingleValue = strCity
                dirtyLegals.Add(legalData)

            End If
            ' SUBDIVISION
            Dim strSubdivisionField As String = ""
            Dim strSubdivision As String = String.Empty
            If Not String.IsNullOrEmpty(strSubdivisionField) Then
                If Not IsDBNull(srcReader.Item(strSubdivisionField)) Then strSubdivision = Trim(srcReader.Item(strSubdivisionField))
                Dim legalData = New DirtyFieldData
                legalData.DataType = CommonUtil.ConvertedDataType.String
                legalData.FieldName = "Subdivision"
                legalData.SingleValue = strSubdivision
                dirtyLegals.Add(legalData)
            End If
            ' BLOCK
            Dim strBlock = ""
            Dim strBlk As String = String.Empty
            ' Unlike City and Subdivision, the Block entry is added outside the If, so the cleaner
            ' always gets a Block field, holding an empty value when no column name is set.
            If Not String.IsNullOrEmpty(strBlock) Then
                If Not IsDBNull(srcReader.Item(strBlock)) Then strBlk = Trim(srcReader.Item(strBlock))
            End If
            Dim legalDatablk = New DirtyFieldData

            legalDatablk.DataType = CommonUtil.ConvertedDataType.String
            legalDatablk.FieldName = "Block"
            legalDatablk.SingleValue = strBlk
            dirtyLegals.Add(legalDatablk)
            '=====================================================================================================================================================================
            ' LOT
            Dim strLot_No = ""
            ' Lot, Sec, Twp, Rge, Notes, Custom1 and Custom2 below follow the Block pattern: the
            ' read is skipped while the column name is empty, but the entry is still added with an
            ' empty value.
            Dim strLot As String = String.Empty
            If Not String.IsNullOrEmpty(strLot_No) Then

                If Not IsDBNull(srcReader.Item(strLot_No)) Then strLot = Trim(srcReader.Item(strLot_No))
            End If
            Dim legalDataLot = New DirtyFieldData
            legalDataLot.DataType = CommonUtil.ConvertedDataType.String
            legalDataLot.FieldName = "Lot"
            legalDataLot.SingleValue = strLot
            dirtyLegals.Add(legalDataLot)
            '******************************************************************
            ' SEC

            Dim strSec = ""
            Dim strSection As String = String.Empty
            If Not String.IsNullOrEmpty(strSec) Then
                If Not IsDBNull(srcReader.Item(strSec)) Then strSection = Trim(srcReader.Item(strSec))

            End If
            Dim legalDatasec = New DirtyFieldData
            legalDatasec.DataType = CommonUtil.ConvertedDataType.String
            legalDatasec.FieldName = "Sec"
            legalDatasec.SingleValue = strSection
            dirtyLegals.Add(legalDatasec)
            '******************************************************************
            ' TWP
            Dim strTwp = ""
            Dim strTownship As String = String.Empty
            If Not String.IsNullOrEmpty(strTwp) Then

                If Not IsDBNull(srcReader.Item(strTwp)) Then strTownship = Trim(srcReader.Item(strTwp))

            End If
            Dim legalDataTwp = New DirtyFieldData
            legalDataTwp.DataType = CommonUtil.ConvertedDataType.String
            legalDataTwp.FieldName = "Twp"
            legalDataTwp.SingleValue = strTownship
            dirtyLegals.Add(legalDataTwp)
            '******************************************************************
            ' RGE
            Dim strRge = ""
            Dim strRange As String = String.Empty
            If Not String.IsNullOrEmpty(strRge) Then

                If Not IsDBNull(srcReader.Item(strRge)) Then strRange = Trim(srcReader.Item(strRge))

            End If
            Dim legalDataRange = New DirtyFieldData
            legalDataRange.DataType = CommonUtil.ConvertedDataType.String
            legalDataRange.FieldName = "Rge"
            legalDataRange.SingleValue = strRange
            dirtyLegals.Add(legalDataRange)
            '******************************************************************
            'body of Notes
            Dim strBody = ""
            Dim strBodyText As String = String.Empty
            If Not String.IsNullOrEmpty(strBody) Then

                If Not IsDBNull(srcReader.Item(strBody)) Then strBodyText = Trim(srcReader.Item(strBody))
            End If
            Dim legalDataBody = New DirtyFieldData
            legalDataBody.DataType = CommonUtil.ConvertedDataType.String
            legalDataBody.FieldName = "Notes"
            legalDataBody.SingleValue = strBodyText
            dirtyLegals.Add(legalDataBody)
            '******************************************************************
            ' Suffix
            Dim strSuff = ""
            Dim strSuffix As String = String.Empty
            If Not String.IsNullOrEmpty(strSuff) Then

                If Not IsDBNull(srcReader.Item(strSuff)) Then strSuffix = Trim(srcReader.Item(strSuff))
            End If
            Dim legalDataSuff = New DirtyFieldData
            legalDataSuff.DataType = CommonUtil.ConvertedDataType.String
            legalDataSuff.FieldName = "Custom1"
            legalDataSuff.SingleValue = strSuffix
            dirtyLegals.Add(legalDataSuff)

            '=======================================================================
            Dim strDocType = ""
            Dim strDocTypeno As String = String.Empty
            If Not String.IsNullOrEmpty(strDocType) Then
                If Not IsDBNull(srcReader.Item(strDocType)) Then strDocTypeno = Trim(srcReader.Item(strDocType))
            End If
            Dim legalDataDocType = New DirtyFieldData
            legalDataDocType.DataType = CommonUtil.ConvertedDataType.String
            legalDataDocType.FieldName = "Custom2"
            legalDataDocType.SingleValue = strDocTypeno
            dirtyLegals.Add(legalDataDocType)
            '=======================================================================
            'DT_DATE
            Dim strDate = ""
            ' The Custom3 entry always carries strDateToNULL, which stays empty, so Custom3 is
            ' sent to the cleaner empty here.
            Dim strDateToNULL As String = String.Empty
            If Not String.IsNullOrEmpty(strDate) Then
                If Not IsDBNull(srcReader.Item(strDate)) Then strDocTypeno = Trim(srcReader.Item(strDate))
            End If
            Dim legalDataDate = New DirtyFieldData
            legalDataDate.DataType = CommonUtil.ConvertedDataType.String
            legalDataDate.FieldName = "Custom3"
            legalDataDate.SingleValue = strDateToNULL
            dirtyLegals.Add(legalDataDate)
            ''''''''''''''''''''''''''''
            ''''''''''''''''''''''''''
            ' QtrQtrQtr
            Dim strQtrQtrQtr = "qqq"
            ' The three quarter fields are the only ones besides DOCID with non-empty column names
            ' (qqq, qq and q), so the source table must contain those columns; Item throws on a
            ' column name the reader does not know.
            Dim strQQQ As String = String.Empty
            If Not String.IsNullOrEmpty(strQtrQtrQtr) Then

                If Not IsDBNull(srcReader.Item(strQtrQtrQtr)) Then strQQQ = Trim(srcReader.Item(strQtrQtrQtr))
            End If
            Dim legalDataQQQ = New DirtyFieldData
            legalDataQQQ.DataType = CommonUtil.ConvertedDataType.String
            legalDataQQQ.FieldName = "QtrQtrQtr"
            legalDataQQQ.SingleValue = strQQQ
            dirtyLegals.Add(legalDataQQQ)
            '******************************************************************
            ' QtrQtr
            Dim strQtrQtr = "qq"
            Dim strQQ As String = String.Empty
            If Not String.IsNullOrEmpty(strQtrQtr) Then

                If Not IsDBNull(srcReader.Item(strQtrQtr)) Then strQQ = Trim(srcReader.Item(strQtrQtr))
            End If
            Dim legalDataQQ = New DirtyFieldData
            legalDataQQ.DataType = CommonUtil.ConvertedDataType.String
            legalDataQQ.FieldName = "QtrQtr"
            legalDataQQ.SingleValue = strQQ
            dirtyLegals.Add(legalDataQQ)
            '******************************************************************
            ' Qtr
            Dim strQtr = "q"
            Dim strQ As String = String.Empty
            If Not String.IsNullOrEmpty(strQtr) Then

                If Not IsDBNull(srcReader.Item(strQtr)) Then strQ = Trim(srcReader.Item(strQtr))
            End If
            Dim legalDataQ = New DirtyFieldData
            legalDataQ.DataType = CommonUtil.ConvertedDataType.String
            legalDataQ.FieldName = "Qtr"
            legalDataQ.SingleValue = strQ
            dirtyLegals.Add(legalDataQ)
            '******************************************************************
            ' Legal
            Dim strLegal = ""
            Dim strLegalText As String = String.Empty
            ' strLegal is empty, so no Legal entry is added for unplatted rows and any Legal text
            ' comes only from what the cleaner produces.
            If Not String.IsNullOrEmpty(strLegal) Then

                If Not IsDBNull(srcReader.Item(strLegal)) Then strLegalText = Trim(srcReader.Item(strLegal))

                Dim legalData = New DirtyFieldData

                legalData.DataType = CommonUtil.ConvertedDataType.String
                legalData.FieldName = "Legal"
                legalData.SingleValue = strLegalText
                dirtyLegals.Add(legalData)

            End If

            Dim Clean As CleanedUpLegal = LegalTextCleaner.Clean(dirtyLegals)       'cleans up the legals
            ' Unplatted rows resolve the city and subdivision by name through GetCityID and
            ' GetSubID, while the platted loop uses the by-code lookups.
            Dim nCityID As Integer = GetCityID(conDest, Clean.CityName)
            Dim nSubID As Integer = GetSubID(conDest, Clean.SubdivisionName)
            ' Val reads the leading number and returns 0 for an empty string; for example "12"
            ' gives 12 and "" gives 0.
            Dim nSort As Integer = Val(strLegal_ID)

            ' The status is updated with False as the second argument for every unplatted row.
            UpdateStatus("Converting unplatted legal " & strLegal_ID & " for doc " & strDoc, False)

            ' Fields the cleaner does not supply are set to fixed defaults: empty SurveyName and
            ' zero for AbstractNumber, Page and LegalCompare.
            Dim Legal = New ConversionStorage.Domain.Legal()
            Legal.DocID = nDocID
            Legal.CityID = nCityID
            Legal.SubdivisionID = nSubID
            Legal.Lot = Clean.Lot
            Legal.Block = Clean.Block
            Legal.Twp = Clean.Twp
            Legal.Rge = Clean.Rge
            Legal.Sec = Clean.Sec
            Legal.Legal = Clean.Legal
            Legal.Notes = Clean.Notes
            Legal.Custom1 = Clean.Custom1
            Legal.Custom2 = Clean.Custom2
            Legal.Custom3 = Clean.Custom3
            Legal.LegalSort = nSort
            Legal.SurveyName = String.Empty
            Legal.AbstractNumber = 0
            Legal.Page = 0
            Legal.LegalCompare = 0

            ' A legal is written only when a matching document was found; otherwise the row is
            ' logged and skipped, and the loop continues.
            If nDocID > 0 Then
                Try
                    ConversionStorage.DataController.legals.StoreLegal(Legal)
                Catch ex As Exception
                    ' A failed store is logged with the document number and the exception message,
                    ' and the loop continues with the next row.
                    WriteLogEntry(strDoc & "> exception occurred writing legal record: " & ex.Message)
                Finally
                    ' The log is flushed after every store attempt, whether it succeeded or
                    ' failed.
                    mLogWriter.Flush()
                End Try
            Else
                WriteLogEntry("No document found for legal entry")
            End If


        End While
        ' The reader must be closed before srcCMD is reused for the platted query.
        srcReader.Close()

        '******************MOVE TABLE: Legal Table (platted)  *********************************
        strSQL = "SELECT * FROM [Legal Table (platted)]"  'select all platted legals
        ' The platted pass reuses srcCMD and srcReader and repeats the same read, clean, look up
        ' and store steps as the unplatted pass.
        srcCMD.CommandText = strSQL
        srcReader = srcCMD.ExecuteReader()
        While srcReader.Read()
            ' These four locals are declared for each row but are not read afterwards.
            Dim platted_strLot_No = String.Empty
            Dim platted_strLot = String.Empty
            Dim platted_strLegal_ID = String.Empty
            Dim platted_strDocID = String.Empty
            Dim dirtyLegals As New List(Of DirtyFieldData)
            'get related doc number
            Dim pdnumfld As String = "DOCID"
            Dim platted_docnumber As String = String.Empty
            ' DOCID is always read here, so the DocNumber entry is always first in the list, as in
            ' the unplatted pass.
            If Not String.IsNullOrEmpty(pdnumfld) Then
                If Not IsDBNull(srcReader.Item(pdnumfld)) Then platted_docnumber = Trim(srcReader.Item(pdnumfld))
            End If
            Dim legalData = New DirtyFieldData
            legalData.DataType = CommonUtil.ConvertedDataType.String
            legalData.FieldName = "DocNumber"
            legalData.SingleValue = platted_docnumber
            dirtyLegals.Add(legalData)
            ' A non-positive document ID from this lookup means the row is logged rather than
            ' stored.
            Dim nDocID As Integer = GetDocID(conDest, platted_docnumber, nDeptID)
            ''''''''''''''''''''''''''''
            ''''''''''''''''''''''''''
            ' LEGAL_ID
            Dim strLegal_ID = "LEGAL_ID"
            Dim strPlattedLegal_Id As String = String.Empty
            ' LEGAL_ID is a fixed column name here, so unlike the unplatted pass the Sort entry
            ' and the sort value come from real data.
            If Not String.IsNullOrEmpty(strLegal_ID) Then

                If Not IsDBNull(srcReader.Item(strLegal_ID)) Then strPlattedLegal_Id = Trim(srcReader.Item(strLegal_ID))
            End If
            Dim legalDataID = New DirtyFieldData
            legalDataID.DataType = CommonUtil.ConvertedDataType.Numeric
            legalDataID.FieldName = "Sort"
            legalDataID.SingleValue = strPlattedLegal_Id
            dirtyLegals.Add(legalDataID)
            ' CITY
            Dim strCit = ""
            Dim strCity As String = String.Empty
            ' City, Subdivision, Block, Lot and Notes use empty column names, so each entry is
            ' added with an empty value; with DocNumber and Sort that makes seven entries per
            ' platted row.
            If Not String.IsNullOrEmpty(strCit) Then

                If Not IsDBNull(srcReader.Item(strCit)) Then strCity = Trim(srcReader.Item(strCit))
            End If
            Dim legalDataCity = New DirtyFieldData
            legalDataCity.DataType = CommonUtil.ConvertedDataType.String
            legalDataCity.FieldName = "City"
            legalDataCity.SingleValue = strCity
            dirtyLegals.Add(legalDataCity)
            ' SUBDIVISION

            Dim strAddition = ""
            Dim strSubDivision As String = String.Empty
            If Not String.IsNullOrEmpty(strAddition) Then

                If Not IsDBNull(srcReader.Item(strAddition)) Then strSubDivision = Trim(srcReader.Item(strAddition))
            End If
            Dim legalDataAdd = New DirtyFieldData

            legalDataAdd.DataType = CommonUtil.ConvertedDataType.String
            legalDataAdd.FieldName = "Subdivision"
            legalDataAdd.SingleValue = strSubDivision
            dirtyLegals.Add(legalDataAdd)


            ' BLOCK
            Dim strBlk = ""
            Dim strBlock As String = String.Empty
            If Not String.IsNullOrEmpty(strBlk) Then

                If Not IsDBNull(srcReader.Item(strBlk)) Then strBlock = Trim(srcReader.Item(strBlk))
            End If
            Dim legalDataBlk = New DirtyFieldData
            legalDataBlk.DataType = CommonUtil.ConvertedDataType.String
            legalDataBlk.FieldName = "Block"
            legalDataBlk.SingleValue = strBlock
            dirtyLegals.Add(legalDataBlk)
            '******************************************************************
            ' LOT 
            Dim strLot_no = ""
            Dim strlot As String = String.Empty
            If Not String.IsNullOrEmpty(strLot_no) Then

                If Not IsDBNull(srcReader.Item(strLot_no)) Then strlot = Trim(srcReader.Item(strLot_no))
            End If
            Dim legalDataLot = New DirtyFieldData
            legalDataLot.DataType = CommonUtil.ConvertedDataType.String
            legalDataLot.FieldName = "Lot"
            legalDataLot.SingleValue = strlot
            dirtyLegals.Add(legalDataLot)


            ' MUST BODY
            Dim strMust = ""
            Dim strMustField As String = String.Empty
            If Not String.IsNullOrEmpty(strMust) Then

                If Not IsDBNull(srcReader.Item(strMust)) Then strMustField = Trim(srcReader.Item(strMust))
            End If
            Dim legalDataMust = New DirtyFieldData
            legalDataMust.DataType = CommonUtil.ConvertedDataType.String
            legalDataMust.FieldName = "Notes"
            legalDataMust.SingleValue = strMustField
            dirtyLegals.Add(legalDataMust)

            ' For platted rows the cleaner receives no Sec, Twp, Rge, Custom or quarter entries.
            Dim Clean As CleanedUpLegal = LegalTextCleaner.Clean(dirtyLegals)
            ' Platted rows resolve the city and subdivision through GetCityIDByCode and
            ' GetSubIDByCode, unlike the name lookups in the unplatted pass.
            Dim nCityID As Integer = GetCityIDByCode(conDest, Clean.CityName)
            Dim nSubID As Integer = GetSubIDByCode(conDest, Clean.SubdivisionName)
            ' Val again gives 0 for an empty LEGAL_ID, and leading digits are kept; for example
            ' "7A" gives 7.
            Dim nSort As Integer = Val(strPlattedLegal_Id)

            UpdateStatus("Converting platted legal " & strPlattedLegal_Id & " for doc " & platted_docnumber, False)

            Dim Legal = New ConversionStorage.Domain.Legal()
            Legal.DocID = nDocID
            Legal.CityID = nCityID
            Legal.SubdivisionID = nSubID
            Legal.Lot = Clean.Lot
            Legal.Block = Clean.Block
            Legal.Twp = Clean.Twp
            Legal.Rge = Clean.Rge
            Legal.Sec = Clean.Sec
            Legal.Legal = Clean.Legal
            Legal.Notes = Clean.Notes
            Legal.Custom1 = Clean.Custom1
            Legal.Custom2 = Clean.Custom2
            Legal.Custom3 = Clean.Custom3
            Legal.LegalSort = nSort
            Legal.SurveyName = String.Empty
            Legal.AbstractNumber = 0
            Legal.Page = 0
            Legal.LegalCompare = 0

            ' The store, the exception logging and the per-row log flush here mirror the unplatted
            ' pass.
            If nDocID > 0 Then
                Try
                    ConversionStorage.DataController.legals.StoreLegal(Legal)
                Catch ex As Exception
                    WriteLogEntry(platted_docnumber & "> exception occurred writing legal record: " & ex.Message)
                Finally
                    mLogWriter.Flush()
                End Try
            Else
                WriteLogEntry("No Document found for legal entry")
            End If

        End While
        ' srcCMD is disposed only after both readers have been closed.
        srcReader.Close()


        srcCMD.Dispose()
        srcCMD2.Dispose()
        destCMD.Dispose()
    End Sub
End Class
