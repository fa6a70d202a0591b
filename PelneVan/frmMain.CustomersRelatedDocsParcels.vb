' Moves records from ODBC and OLE DB sources (dBase tables, text exports and image folders) into
' destination database tables: customers, party addresses, related-document links, assessor parcel
' numbers and page images. Each routine opens a reader on one source table, walks it row by row,
' and normalizes text fields. Routines that need destination keys resolve them through GetDocID
' and GetPartyID, and the checks treat an ID of zero as not found. Each routine writes its rows
' with INSERT text built from SqlSafe-wrapped values, reports progress through UpdateStatus and
' logs skipped or failed rows through WriteLogEntry. The image routine also reads txtSrcImages and
' cboDepartments and sets the shared mWarning flag.
Imports System.Data.Odbc
Imports System.Data.SqlClient
Imports System.IO
Imports System.Environment
Imports PelneVan.modConversion
Imports ConversionStorage.DataController
Imports ConversionStorage.Domain

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads every row of cust.dbf and writes two destination rows per customer: one in Customers
    ''' and one in PartyLookup. Both carry the same name, address, parsed city/state/zip and the
    ''' trimmed cust_numb. The destination here is an OLE DB connection, while the other routines
    ''' write through SqlClient.
    ''' </summary>
    Public Sub ConvertCustomers(ByVal conSrc As System.Data.Odbc.OdbcConnection, ByVal conDest As System.Data.OleDb.OleDbConnection)
        Dim cmdSrc As New System.Data.Odbc.OdbcCommand
        Dim cmdDest As New System.Data.OleDb.OleDbCommand
        Dim rdr As System.Data.Odbc.OdbcDataReader
        Dim culAddr1 As String
        Dim culAddr2 As String
        Dim culCity As String
        Dim culZip As String
        Dim culState As String
        Dim culCityName As String
        Dim culDeliverTo As String
        Dim culCharge As Integer
        Dim culCustID As String
        Dim sSQL As String

        cmdSrc.Connection = conSrc
        cmdDest.Connection = conDest

        sSQL = "SELECT * FROM cust.dbf"
        cmdSrc.CommandText = sSQL

        rdr = cmdSrc.ExecuteReader()

        While rdr.Read

            ' Appending an empty string makes VB turn a null column into an empty string instead
            ' of failing the assignment.
            culDeliverTo = rdr("deliver_to") & ""
            culAddr1 = rdr("address") & ""
            culAddr2 = rdr("address2") & ""
            culCity = rdr("city") & ""
            culCharge = rdr("charge")
            culCustID = Trim(rdr("cust_numb")) & ""

            ' A city field is expected to look like "CASPER, WY 82601": its last word is the zip,
            ' the word before it the state, and what remains, minus a trailing comma, the city, so
            ' culZip "82601", culState "WY" and culCityName "CASPER". Each row starts from its own
            ' city field, and a field with no space is all city.
            culCityName = culCity
            culState = ""
            culZip = ""
            If culCity.Contains(" ") Then
                ' The zip is everything after the last space, trimmed. For "CASPER, WY 82601"
                ' (length 16) the last space is at index 10, so Substring(10, 6) gives " 82601"
                ' and the trim leaves "82601".
                culZip = Trim(culCity.Substring(culCity.LastIndexOf(" "), _
                                      culCity.Length - culCity.LastIndexOf(" "))
                                )
                ' The zip is cut off by its length from the end, so "CASPER, WY 82601" minus five
                ' characters, trimmed, leaves "CASPER, WY".
                culCity = Trim(culCity.Substring(0, culCity.Length - culZip.Length)) & ""

                ' Only a nine-character all-numeric zip is reformatted as ZIP+4, so "826011234"
                ' becomes "82601-1234". Any other length over five is stored unchanged.
                If culZip.Length > 5 Then
                    If culZip.Length = 9 AndAlso IsNumeric(culZip) Then
                        culZip = Strings.Left(culZip, 5) & "-" & Strings.Right(culZip, 4)
                    End If
                End If

                ' What remains has a state word only when it still holds a space.
                If culCity.Contains(" ") Then
                    ' The state is the last word of what remains, upper-cased. From "CASPER, WY"
                    ' the last space is at index 7, so it yields "WY".
                    culState = UCase(Trim(culCity.Substring(culCity.LastIndexOf(" "), _
                                        culCity.Length - culCity.LastIndexOf(" "))
                                 ))
                End If

                ' A last word longer than two letters is not a state. For "FORT COLLINS 80521" the
                ' word "COLLINS" is logged and dropped, so the step below removes nothing and the
                ' city stays "FORT COLLINS".
                If culState.Length > 2 Then
                    WriteLogEntry("Invalid state " & culState & " found in city field " & culCity)
                    culState = ""
                End If

                ' The state is stripped by its length from the end. When the state is empty this
                ' only trims.
                culCity = Trim(culCity.Substring(0, culCity.Length - culState.Length)) & ""

                ' The comma that separated city from state is dropped, turning "CASPER," into
                ' "CASPER".
                If culCity.EndsWith(",") Then
                    culCityName = culCity.Substring(0, culCity.Length - 1)
                Else
                    culCityName = culCity
                End If
            End If

            UpdateStatus("Converting customer " & culDeliverTo, False)

            ' Credit and Debit are set as opposites from charge: a nonzero charge gives Credit 1
            ' and Debit 0, and zero gives Credit 0 and Debit 1. Active and PrintReturnLabels are
            ' always 1, and the customer number is kept as ExternalID.
            sSQL = "INSERT INTO Customers " & _
                   "([Name], [Address1], [Address2], [City], [State], [Zip], " & _
                   "[Credit], [Debit], [Active], [PrintReturnLabels], [ExternalID] ) " & _
                   "VALUES ('" & SqlSafe(culDeliverTo) & "', " & _
                        "'" & SqlSafe(culAddr1) & "', " & _
                        "'" & SqlSafe(culAddr2) & "', " & _
                        "'" & SqlSafe(culCityName) & "', " & _
                        "'" & SqlSafe(culState) & "', " & _
                        "'" & SqlSafe(culZip) & "', " & _
                        IIf(culCharge = 0, 0, 1) & ", " & _
                        IIf(culCharge = 0, 1, 0) & ", " & _
                        "1, " & _
                        "1, " & _
                        "'" & SqlSafe(culCustID) & "')"

            cmdDest.CommandText = sSQL

            cmdDest.ExecuteNonQuery()

            ' The same customer goes into PartyLookup, with the customer number as PartyCode.
            sSQL = "INSERT INTO PartyLookup " & _
                   "([PartyName], [Address1], [Address2], [City], [State], [Zip], " & _
                   "[PartyCode] ) " & _
                   "VALUES ('" & SqlSafe(culDeliverTo) & "', '" & _
                       SqlSafe(culAddr1) & "', '" & _
                       SqlSafe(culAddr2) & "', '" & _
                       SqlSafe(culCityName) & "', '" & _
                       SqlSafe(culState) & "', '" & _
                       SqlSafe(culZip) & "', '" & _
                       SqlSafe(culCustID) & "')"

            cmdDest.CommandText = sSQL
            cmdDest.ExecuteNonQuery()

        End While

        rdr.Close()
        cmdSrc.Dispose()
        cmdDest.Dispose()

    End Sub


    ''' <summary>
    ''' Reads rcgrna.txt, where each row names a document and a grantee record number. It resolves
    ''' the destination document and then the party on it, and adds the row's address to
    ''' PartyAddresses for that party.
    ''' </summary>
    Public Sub ConvertPartyAddresses(ByVal conSrc As System.Data.Odbc.OdbcConnection, ByVal conDest As System.Data.SqlClient.SqlConnection)
        Dim cmdSrc As New System.Data.Odbc.OdbcCommand
        Dim cmdDest As New System.Data.SqlClient.SqlCommand

        Dim adp As New System.Data.Odbc.OdbcDataAdapter
        Dim rdr As System.Data.Odbc.OdbcDataReader
        Dim tblHeaders As New System.Data.DataTable
        Dim sSQL As String
        Dim docID As Integer
        Dim paID As Integer
        Dim granteeNumber As Integer
        Dim granteeFlag As Integer
        Dim docNumber As String
        Dim addr1 As String
        Dim addr2 As String
        Dim city As String
        Dim state As String
        Dim zip As String

        cmdSrc.Connection = conSrc
        cmdDest.Connection = conDest

        sSQL = "SELECT * FROM " & "rcgrna.txt"

        cmdSrc.CommandText = sSQL

        rdr = cmdSrc.ExecuteReader()

        While rdr.Read

            docNumber = rdr("DocNumber") & ""

            ' A numeric document number goes through Val, so leading zeros disappear: "000123"
            ' becomes "123". Non-numeric numbers are passed on as read.
            If IsNumeric(docNumber) Then
                docNumber = Val(docNumber & "").ToString
            End If

            docID = GetDocID(conDest, docNumber)
            granteeFlag = Val(rdr("GFlag") & "")
            ' Val of an empty or non-numeric value yields 0, so a missing GRec looks up grantee
            ' number 0.
            granteeNumber = Val(rdr("GRec") & "")

            ' The party is found by document ID and grantee number together, so it depends on the
            ' document lookup just above.
            paID = GetPartyID(conDest, docID, granteeNumber)

            ' Each address column becomes an empty string when null and is trimmed otherwise, so
            ' the emptiness test below sees real content only.
            If rdr("Addr1") IsNot System.Convert.DBNull Then
                addr1 = Trim(rdr("Addr1")) & ""
            Else
                addr1 = ""
            End If

            If rdr("Addr2") IsNot System.Convert.DBNull Then
                addr2 = Trim(rdr("Addr2")) & ""
            Else
                addr2 = ""
            End If

            If rdr("City") IsNot System.Convert.DBNull Then
                city = Trim(rdr("City")) & ""
            Else
                city = ""
            End If

            If rdr("State") IsNot System.Convert.DBNull Then
                state = Trim(rdr("State")) & ""
            Else
                state = ""
            End If

            If rdr("Zip") IsNot System.Convert.DBNull Then
                zip = Trim(rdr("Zip")) & ""
            Else
                zip = ""
            End If

            ' Any nine-character zip gets a hyphen after the fifth character, without the numeric
            ' check used for customers. A zip of nine zeros becomes "00000-0000", which the filter
            ' below rejects.
            If zip.Length > 5 Then
                If zip.Length = 9 Then
                    zip = zip.Substring(0, 5) & "-" & Strings.Right(zip, 4)
                End If
            End If

            UpdateStatus("Converting party addresses for doc " & docNumber, False)

            ' A party ID of zero means no matching party, and that row is logged instead of
            ' inserted.
            If paID <> 0 Then
                'only import a new address if it has something in it and we are not dealing with parties
                'with poorly formatted guarantors exported by W2F
                If ((addr1 & addr2 & city & state <> "") And ((zip <> "") And (zip <> "00000-0000"))) Then

                    sSQL = "INSERT INTO PartyAddresses " & _
                            "([PartyID], [Address1], [Address2], [City], [State], [Zip]) " & _
                            "VALUES (" & paID & ", '" & _
                                SqlSafe(addr1) & "', '" & _
                                SqlSafe(addr2) & "', '" & _
                                SqlSafe(city) & "', '" & _
                                SqlSafe(state) & "', '" & _
                                SqlSafe(zip) & "')"

                    cmdDest.CommandText = sSQL

                    ' A failed insert is logged, and the loop moves on to the next row.
                    Try
                        cmdDest.ExecuteNonQuery()
                    Catch ex As Exception
                        WriteLogEntry("Document " & docNumber & "> exception occurred writing party address: " & ex.Message)
                    End Try

                End If
            Else
                If paID = 0 Then
                    WriteLogEntry("Document " & docNumber & " had no grantee in Document Pro.")
                End If
            End If

        End While

        rdr.Close()
        cmdSrc.Dispose()
        cmdDest.Dispose()

    End Sub


    ''' <summary>
    ''' Reads assign.dbf, optionally limited to documents numbered above the value in txtStartDoc.
    ''' Index lines that begin with a digit become RelatedDocs rows on the current document,
    ''' numbered in source order.
    ''' </summary>
    Public Sub ConvertRelatedDocsGarlavio(ByVal conSrc As System.Data.Odbc.OdbcConnection, ByVal conDest As System.Data.SqlClient.SqlConnection)
        Dim cmdSrc As New System.Data.Odbc.OdbcCommand
        Dim cmdDest As New System.Data.SqlClient.SqlCommand

        Dim adp As System.Data.Odbc.OdbcDataAdapter
        Dim rdr As System.Data.Odbc.OdbcDataReader
        Dim tblHeaders As System.Data.DataTable
        Dim cnt As Integer
        Dim lastDocNumber As String
        Dim curDocNumber As String
        Dim sSQL As String
        Dim docID As Integer
        Dim docID2 As Integer
        Dim relDoc As String
        Dim relDocNumber As String
        Dim book As String
        Dim page As String
        Dim newWhere As String
        Dim startDoc As String
        Dim sortOrder As Integer

        relDocNumber = ""
        book = ""
        page = ""

        newWhere = String.Empty
        startDoc = txtStartDoc.Text

        If Not String.IsNullOrEmpty(startDoc) Then
            ' Val with the invariant culture keeps the number free of local formatting, so "1500"
            ' gives "WHERE doc_numb > 1500 ". Text that is not numeric gives 0, and then every
            ' document above 0 is read.
            newWhere = "WHERE doc_numb > " & Val(startDoc).ToString(Globalization.CultureInfo.InvariantCulture) & " "
        End If

        adp = New System.Data.Odbc.OdbcDataAdapter
        tblHeaders = New System.Data.DataTable

        cmdSrc.Connection = conSrc
        cmdDest.Connection = conDest

        sSQL = "SELECT * " & _
                "FROM assign.dbf " & _
                newWhere & _
                "ORDER BY doc_numb, indx_line"

        cmdSrc.CommandText = sSQL
        adp.SelectCommand = cmdSrc
        adp.Fill(tblHeaders)
        cnt = tblHeaders.Rows.Count

        ' The reader runs the same ordered query, so all rows of one document arrive together. The
        ' sort-order reset below depends on that.
        rdr = cmdSrc.ExecuteReader()

        While rdr.Read

            curDocNumber = rdr("doc_numb") & ""

            docID = GetDocID(conDest, curDocNumber)

            relDoc = rdr("indx_line") & ""

            ' The counter restarts when the document number changes and counts every index line,
            ' including ones skipped below. For doc 100 with lines A and B and doc 101 with line
            ' C, the orders are 1, 2 and 1.
            If curDocNumber <> lastDocNumber Then
                sortOrder = 0
            End If

            sortOrder = sortOrder + 1

            ' Only index lines that start with a digit are treated as related-document references.
            ' The number is the text before the first space, or the whole line when it has none.
            If IsNumeric(Strings.Left(relDoc, 1)) Then
                ' The related number is the text before the first space, so "4567 ASSIGNMENT"
                ' yields "4567". A line with no space is used whole.
                docID2 = 0
                relDocNumber = relDoc
                If relDoc.Contains(" ") Then
                    relDocNumber = relDoc.Substring(0, relDoc.IndexOf(" "))
                End If

                ' Numbers longer than 20 characters are cut to their first 20, and the original
                ' value is logged.
                If relDocNumber.Length > 20 Then
                    WriteLogEntry(curDocNumber & "> truncating related doc number " & relDocNumber)
                    relDocNumber = relDocNumber.Substring(0, 20) & ""
                End If

                If (relDocNumber & "") <> "" Then
                    docID2 = GetDocID(conDest, relDocNumber)
                End If

                ' When the referenced document exists, the link is stored by ID alone and the
                ' number text is cleared. When it does not, docID2 stays 0 and the number text is
                ' kept.
                If docID2 > 0 Then
                    relDocNumber = String.Empty
                End If

                UpdateStatus("Converting related docs " & curDocNumber, False)

                ' Book and page are always empty strings in this routine, and all three release
                ' flags are written as 0.
                sSQL = "INSERT INTO RelatedDocs ([RelatedDocID], [DocID], " & _
                            "[RelatedDocNumber], [RelatedBook], [RelatedPage], " & _
                            "[PartialRelease], [FullRelease], [Released], " & _
                            "[SortOrder]) " & _
                            "VALUES (" & docID2 & ", " & docID & ", '" & _
                            SqlSafe(relDocNumber) & "', '" & _
                            SqlSafe(book) & "', '" & _
                            SqlSafe(page) & "', " & _
                            0 & ", " & _
                            0 & ", " & _
                            0 & ", " & _
                            sortOrder & ")"

                cmdDest.CommandText = sSQL
                cmdDest.ExecuteNonQuery()
            End If

            lastDocNumber = curDocNumber
        End While

        rdr.Close()
        cmdSrc.Dispose()
        cmdDest.Dispose()
    End Sub

    ''' <summary>
    ''' Reads the distinct document/related-document pairs from rcxrf.txt and adds one RelatedDocs
    ''' row for each pair whose main document exists in the destination.
    ''' </summary>
    Public Sub ConvertRelatedDocs(ByVal conSrc As System.Data.Odbc.OdbcConnection, ByVal conDest As System.Data.SqlClient.SqlConnection)
        Dim cmdSrc As New System.Data.Odbc.OdbcCommand()
        Dim cmdSrc2 As New System.Data.Odbc.OdbcCommand()
        Dim cmdDest As New System.Data.SqlClient.SqlCommand()
        Dim adp As New System.Data.Odbc.OdbcDataAdapter()
        Dim rdr As System.Data.Odbc.OdbcDataReader
        Dim tblHeaders As New System.Data.DataTable
        Dim docNumber As String
        Dim relDocNumber As String
        Dim sSQL As String
        Dim docID As Integer
        Dim docID2 As Integer

        cmdSrc.Connection = conSrc
        cmdSrc2.Connection = conSrc
        cmdDest.Connection = conDest

        sSQL = "SELECT DISTINCT DocNumber, RelatedDocNum " & _
             "FROM rcxrf.txt"

        cmdSrc.CommandText = sSQL

        rdr = cmdSrc.ExecuteReader()

        While rdr.Read

            docNumber = Trim(rdr("DocNumber")) & ""

            ' Both numbers are normalized the same way, so "000123" becomes "123" before lookup. A
            ' null related number becomes empty.
            If IsNumeric(docNumber) Then
                docNumber = Val(docNumber & "").ToString
            End If

            If rdr("RelatedDocNum") IsNot System.Convert.DBNull Then
                relDocNumber = Trim(rdr("RelatedDocNum")) & ""
                If IsNumeric(relDocNumber) Then
                    relDocNumber = Val(relDocNumber & "").ToString
                End If
            Else
                relDocNumber = ""
            End If

            docID = GetDocID(conDest, docNumber)
            ' The lookup also runs for an empty related number, and the check below treats its
            ' result like any other.
            docID2 = GetDocID(conDest, relDocNumber)

            ' When the referenced document exists, only its ID is kept and the number text is
            ' cleared. Otherwise the ID stays as returned and the text is kept.
            If docID2 > 0 Then
                relDocNumber = String.Empty
            End If

            UpdateStatus("Converting related docs " & docNumber, False)

            ' A pair whose main document is not found is logged and produces no row.
            If docID > 0 Then
                sSQL = "INSERT INTO RelatedDocs (" & _
                            "[RelatedDocID], [DocID], " & _
                            "[RelatedDocNumber], [PartialRelease], [FullRelease], [Released]" & _
                            ")VALUES (" & _
                            docID2 & ", " & docID & ", " & _
                            "'" & SqlSafe(relDocNumber) & "', " & 0 & ", " & 0 & ", " & 0 & ")"
                cmdDest.CommandText = sSQL
                cmdDest.ExecuteNonQuery()
            Else
                WriteLogEntry("DocNumber " & docNumber & " no document found for related doc " & relDocNumber & ".")
            End If

        End While

        rdr.Close()
        cmdDest.Dispose()
        cmdSrc.Dispose()
    End Sub

    ''' <summary>
    ''' Reads doc_numb and property from doc_tran.dbf over OLE DB. The property text is split into
    ''' colon-separated parcel numbers, and each numeric one becomes an AssessorNumbers row for the
    ''' document.
    ''' </summary>
    Public Sub ConvertAssessorNumbers(ByVal conSrc As System.Data.OleDb.OleDbConnection, ByVal conDest As System.Data.SqlClient.SqlConnection)
        Dim cmdSrc As New System.Data.OleDb.OleDbCommand
        Dim cmdSrc2 As New System.Data.OleDb.OleDbCommand
        Dim cmdDest As New System.Data.SqlClient.SqlCommand
        Dim adp As New System.Data.OleDb.OleDbDataAdapter
        Dim rdr As System.Data.OleDb.OleDbDataReader
        Dim tblHeaders As New System.Data.DataTable
        Dim sSQL As String
        Dim docNumber As String
        Dim docID As Integer
        Dim propstr As String
        Dim parcels() As String
        Dim parcel As String

        cmdSrc.Connection = conSrc
        cmdSrc2.Connection = conSrc
        cmdDest.Connection = conDest

        sSQL = "SELECT doc_numb, property " & _
             "FROM doc_tran.dbf " & _
             "ORDER BY doc_numb"

        cmdSrc.CommandText = sSQL
        adp.SelectCommand = cmdSrc
        adp.Fill(tblHeaders)

        rdr = cmdSrc.ExecuteReader()

        While rdr.Read

            docNumber = Trim(rdr("doc_numb")) & ""

            If IsNumeric(docNumber) Then
                docNumber = Val(docNumber & "").ToString
            End If

            propstr = rdr("property") & ""
            docID = GetDocID(conDest, docNumber)

            ' The case-sensitive word "PARCEL" and one leading colon are removed before splitting.
            ' "PARCEL:12345:67890" becomes "12345:67890" and then the pieces "12345" and "67890".
            propstr = propstr.Replace("PARCEL", "")

            If propstr.StartsWith(":") Then
                propstr = propstr.Substring(1, propstr.Length - 1)
            End If

            parcels = propstr.Split(":"c)

            UpdateStatus("Converting parcel numbers for doc " & docNumber, False)

            For Each parcel In parcels
                parcel = Trim(parcel)
                ' A piece must be numeric and have a nonzero value, so empty pieces, "0000" and
                ' text such as "LOT 5" are skipped.
                If Val(parcel & "") <> 0 AndAlso IsNumeric(parcel) Then
                    If docID > 0 Then
                        sSQL = "INSERT INTO AssessorNumbers (DocID, AssessorNumber, FromReceipt) " & _
                               "VALUES (" & docID & ", '" & Trim(SqlSafe(parcel)) & "', " & 0 & ")"
                        cmdDest.CommandText = sSQL
                        cmdDest.ExecuteNonQuery()
                    Else
                        ' The log line repeats the whole property text once for each qualifying
                        ' parcel of a document that was not found.
                        WriteLogEntry("DocNumber " & docNumber & " no document found for parcel " & propstr & ".")
                    End If
                End If
            Next

        End While

        rdr.Close()
        cmdDest.Dispose()
        cmdSrc.Dispose()
    End Sub


    ''' <summary>
    ''' Walks every *.000 header file under the folder in txtSrcImages, copies each one beside the
    ''' source root as a .txt file and writes a schema.ini describing its columns. It reads the rows
    ''' through the ODBC text driver and moves each named TIF into the image store under department
    ''' and creation-date folders. Each moved page is recorded through Images.StoreImage, and
    ''' nothing runs until a department is chosen.
    ''' </summary>
    Public Sub ConvertImagesCyririoWY(ByVal conSrc As System.Data.Odbc.OdbcConnection, ByVal conDest As System.Data.SqlClient.SqlConnection)
        Dim cmdSrc As New System.Data.Odbc.OdbcCommand
        Dim cmdDest As New System.Data.SqlClient.SqlCommand

        Dim dirInfo As DirectoryInfo

        Dim adp As New System.Data.Odbc.OdbcDataAdapter
        Dim tblHeaders As New System.Data.DataTable
        Dim sSQL As String
        Dim imageCount As Integer
        Dim docNumber As String
        Dim dbDocID As Integer
        Dim lastDocNumber As String
        Dim imageName As String
        Dim newName As String
        Dim imgSourcePath As String
        Dim textFilePath As String
        Dim schemaIni As String
        Dim fileCreated As String
        Dim createdDate As Date
        Dim textFileName As String
        Dim Dept As String
        Dim DeptID As Integer
        Dim imgStorePath As String
        Dim img As ConversionStorage.Domain.Image
        Dim relDir As String
        Dim destDir As String
        Dim nbrImages As String
        Dim imgDirInfo As DirectoryInfo

        cmdSrc.Connection = conSrc
        cmdDest.Connection = conDest

        ' mWarning is cleared on each call and left True only when no department is selected.
        mWarning = False

        imgSourcePath = txtSrcImages.Text

        ' A trailing backslash lets file names be appended directly, as schema.ini is below.
        If Not imgSourcePath.EndsWith("\") Then
            imgSourcePath += "\"
        End If

        sSQL = "SELECT OptionValue FROM Options WHERE OptionKey = 'resource_path'"

        cmdDest.CommandText = sSQL

        ' The image store root is the resource_path option with "\Images\" appended.
        imgStorePath = cmdDest.ExecuteScalar & "\Images\"

        Dept = cboDepartments.Text & String.Empty

        If String.IsNullOrEmpty(Dept) Then
            MessageBox.Show("Please select a department from the list.")
            mWarning = True
        Else

            DeptID = GetDepartmentID(conDest, Dept)

            dirInfo = New DirectoryInfo(imgSourcePath)

            Dim fi() As System.IO.FileInfo

            'Collect the header files
            fi = dirInfo.GetFiles("*.000", SearchOption.AllDirectories)
            Dim fe As System.IO.FileInfo

            'For each header file
            For Each fe In fi
                'locate the text file associated with it and copy it to source folder
                textFilePath = dirInfo.FullName
                textFileName = fe.Name

                ' The text name keeps everything up to and including the first dot and adds "txt",
                ' so "ABC.000" becomes "ABC.txt".
                textFileName = Strings.Left(textFileName, textFileName.IndexOf(".") + 1) & "txt"

                ' The section name must match the text file name for the driver to apply it. The
                ' file is comma-delimited with no header row and 18 positional columns, and only
                ' DocNumber, Created and FileName are read below.
                schemaIni = _
                    "[" & textFileName & "]" & vbCrLf & _
                    "Format=Delimited(,)" & vbCrLf & _
                    "TextDelimiter=""" & vbCrLf & _
                    "ColNameHeader=False" & vbCrLf & _
                    "Col1=Field1 Text" & vbCrLf & _
                    "Col2=Field2 Text" & vbCrLf & _
                    "Col3=DocNumber Text" & vbCrLf & _
                    "Col4=Field4 Text" & vbCrLf & _
                    "Col5=Book Text" & vbCrLf & _
                    "Col6=Field6 Text" & vbCrLf & _
                    "Col7=Page Text" & vbCrLf & _
                    "Col8=Field8 Text" & vbCrLf & _
                    "Col9=Field9 Text" & vbCrLf & _
                    "Col10=Field10 Text" & vbCrLf & _
                    "Col11=Field11 Text" & vbCrLf & _
                    "Col12=Field12 Text" & vbCrLf & _
                    "Col13=Field13 Text" & vbCrLf & _
                    "Col14=Field14 Text" & vbCrLf & _
                    "Col15=Field15 Text" & vbCrLf & _
                    "Col16=Field16 Text" & vbCrLf & _
                    "Col17=Created Text" & vbCrLf & _
                    "Col18=FileName Text" & vbCrLf & vbCrLf

                ' An existing copy is not overwritten, so a rerun reads the copy made earlier.
                If Not File.Exists(imgSourcePath & "\" & textFileName) Then
                    fe.CopyTo(imgSourcePath & "\" & textFileName)
                End If
                ' The text driver takes the column layout from schema.ini beside the text file.
                File.WriteAllText(imgSourcePath & "schema.ini", schemaIni)

                sSQL = "SELECT * FROM " & textFileName & ""

                cmdSrc.CommandText = sSQL
                adp.SelectCommand = cmdSrc
                adp.Fill(tblHeaders)

                ' Rows are matched to TIF files by the FileName column and grouped into documents
                ' by DocNumber.
                For Each rw As Object In tblHeaders.Rows
                    imageName = rw("FileName")
                    docNumber = rw("DocNumber")

                    ' The page counter restarts when the document number changes. Three
                    ' consecutive rows for doc 55 become 55-0001.tif, 55-0002.tif and 55-0003.tif,
                    ' with page numbers 1 to 3.
                    If docNumber <> lastDocNumber Then
                        imageCount = 0
                    End If

                    dbDocID = GetDocID(conDest, docNumber)

                    imageCount = imageCount + 1
                    nbrImages = imageCount.ToString.PadLeft(4, "0")

                    newName = docNumber & "-" & nbrImages & ".tif"

                    ' Images are searched for in the top level of the source root named in
                    ' txtSrcImages, not in the subfolder where the header file was found.
                    imgDirInfo = New DirectoryInfo(textFilePath)

                    fileCreated = rw("Created") & String.Empty

                    If Not String.IsNullOrEmpty(fileCreated) Then
                        ' Created is expected as eight characters in yyyyMMdd form and is rebuilt
                        ' as yyyy-MM-dd so DateValue can parse it.
                        fileCreated = Strings.Left(fileCreated, 4) & "-" & fileCreated.Substring(4, 2) & "-" & Strings.Right(fileCreated, 2)
                    Else
                        ' With no date there is no folder for the page: it is logged and left.
                        WriteLogEntry(imageName & " has no Created date in " & fe.Name & "; image not converted.")
                        lastDocNumber = docNumber
                        Continue For
                    End If

                    createdDate = DateValue(fileCreated)

                    ' The escaped backslashes stay literal in Format, so the relative folder is
                    ' the department, then the four-digit year, the three-letter month
                    ' abbreviation and the two-digit day.
                    relDir = Dept & "\" & Format(createdDate, "yyyy\\MMM\\dd")
                    destDir = imgStorePath & relDir

                    ' CreateDirectory also creates any missing parent folders of the dated path.
                    If Not Directory.Exists(destDir) Then
                        Directory.CreateDirectory(destDir)
                    End If

                    Dim fl() As System.IO.FileInfo

                    fl = imgDirInfo.GetFiles("*.TIF", SearchOption.TopDirectoryOnly)
                    Dim fl2 As System.IO.FileInfo

                    For Each fl2 In fl
                        UpdateStatus("Converting images for document " & docNumber, False)
                        ' The name match is exact and case-sensitive, and the loop stops at the
                        ' first match. A page whose file is not found produces no row.
                        If fl2.Name = imageName Then
                            Try
                                ' The file is moved, not copied, so a rerun no longer finds it in
                                ' the source folder. Any failure in the move or the store call is
                                ' logged, and the loop goes on to the next row.
                                File.Move(fl2.FullName, destDir & "\" & newName)

                                img = New ConversionStorage.Domain.Image

                                img.DocID = dbDocID
                                img.RelativePath = relDir
                                img.FileName = newName
                                img.PageNumber = imageCount

                                ConversionStorage.DataController.Images.StoreImage(img)
                            Catch ex As Exception
                                WriteLogEntry(newName & " exception occurred working with image: " & ex.Message)
                            End Try
                            Exit For
                        End If
                    Next
                    ' The document number is remembered after each row so the next row can tell
                    ' whether a new document starts.
                    lastDocNumber = docNumber
                Next

            Next

        End If

    End Sub

End Class
