' Converts two dBase tables of property legal descriptions into Legal records in the destination
' store. ConvertCityLegals reads platted rows from subbrow.dbf and expands each lot range into one
' Legal per lot. ConvertTRSLegals reads township/range/section rows from townbrow.dbf and builds a
' list of DirtyFieldData values. It runs that list through LegalTextCleaner and derives a numeric
' compare value from the cleaned legal text with PatternProvider. Both methods look up the
' document ID with GetDocID on the SQL connection and honour an optional exclusive starting
' document number from txtStartDoc. Both number legals per document with a sort counter that
' depends on rows arriving ordered by doc_numb, and they hand a record to legals.StoreLegal only
' when a document was found, logging problems through WriteLogEntry.
Imports System.Data.SqlClient
Imports System.IO
Imports ConversionStorage
Imports ConversionStorage.Domain
Imports ConversionStorage.DataController
Imports DocuPro.LegalUtil

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Instance Variables"

#End Region

#Region "City and TRS Legals"

    ''' <summary>
    ''' Both connections must already be open, because ExecuteReader runs on conSrc immediately and
    ''' the lookup helpers receive conDest. Each source row yields one or more Legal records. A row
    ''' whose lots span a numeric range yields one record for every lot in that range.
    ''' </summary>
    Public Sub ConvertCityLegals(ByVal conSrc As OleDb.OleDbConnection, ByVal conDest As SqlConnection)

        Dim cmdSrc As New OleDb.OleDbCommand
        Dim cmdDest As New SqlCommand
        Dim daAdapter As New OleDb.OleDbDataAdapter
        Dim drReader As OleDb.OleDbDataReader
        Dim dtTable As New DataTable

        Dim intLegalCount As Integer = 0
        Dim strFullSQL As String
        Dim strLastID As String = String.Empty
        Dim strWhere As String = String.Empty
        ' The starting document number is exclusive, so entering 1200 converts documents 1201 and
        ' later, which lets a stopped run be resumed after its last document.
        Dim startWith As String = txtStartDoc.Text

        'build the WHERE clause
        If Not String.IsNullOrEmpty(startWith) Then
            ' OleDb binds "?" placeholders by position, so the parameter name is ignored. Val
            ' takes the leading numeric part of the text: "1200x" gives 1200, and text with no
            ' leading digits gives 0.
            strWhere = "WHERE doc_numb > ? "
            cmdSrc.Parameters.AddWithValue("@startWith", Val(startWith))
        Else
            ' With no starting document, rows whose doc_numb is zero or negative are skipped.
            strWhere = "WHERE doc_numb > 0 "
        End If

        'setup the scema command SQL 
        cmdSrc.Connection = conSrc
        cmdDest.Connection = conDest

        'setup the final SQL statement
        strFullSQL = "SELECT * FROM subbrow.dbf " & strWhere & " ORDER BY doc_numb"
        ' The ORDER BY is required by the per-document sort counter below. That counter resets
        ' whenever the document number differs from the previous row's, so unsorted rows would
        ' restart the numbering for the same document.
        cmdSrc.CommandText = strFullSQL

        'get records
        drReader = cmdSrc.ExecuteReader

        Do While drReader.Read
            Dim intDocID As Integer
            Dim strDocNumberField As String
            Dim strDocNumber As String

            Dim strBlockField As String
            Dim strBlock As String
            Dim strLotFromField As String
            Dim strLotFrom As String
            Dim intFrom As Integer
            Dim strLotToField As String
            Dim strLotTo As String
            Dim intTo As Integer
            Dim strSubdivCodeField As String
            Dim strSubdivCode As String
            Dim intSubID As Integer
            Dim strLotSubField As String
            Dim strLotSub As String
            Dim strDescriptField As String
            Dim strDescript As String
            Dim strNote As String


            strDocNumberField = "doc_numb"
            strDocNumber = String.Empty
            If Not String.IsNullOrEmpty(strDocNumberField) Then
                If Not IsDBNull(drReader.Item(strDocNumberField)) Then
                    ' The column value is converted to text before trimming, so a numeric doc_numb
                    ' becomes its digit string for the GetDocID lookup and for log messages.
                    strDocNumber = Trim(drReader.Item(strDocNumberField))
                End If
            End If
            ' An ID of 0 is treated as "not found". The row is still parsed and counted, but the
            ' intDocID > 0 checks below keep any of its legals from being stored.
            intDocID = GetDocID(conDest, strDocNumber)
            If intDocID = 0 Then
                WriteLogEntry(strDocNumber & "> no document found.")
            End If

            'block
            strBlockField = "blockno"
            strBlock = String.Empty
            If Not String.IsNullOrEmpty(strBlockField) Then
                If Not IsDBNull(drReader.Item(strBlockField)) Then
                    strBlock = Trim(drReader.Item(strBlockField))
                End If
            End If

            strLotFromField = "lotnolow"
            strLotFrom = String.Empty
            intFrom = 0
            If Not String.IsNullOrEmpty(strLotFromField) Then
                If Not IsDBNull(drReader.Item(strLotFromField)) Then
                    strLotFrom = Trim(drReader.Item(strLotFromField))
                End If
            End If
            ' Val reads only the leading number, so "12A" gives 12, while "A" and an empty lot
            ' both give 0. The Double result is then rounded into an Integer.
            intFrom = Val(strLotFrom & System.String.Empty)

            strLotToField = "lotnohigh"
            strLotTo = String.Empty
            intTo = 0
            If Not String.IsNullOrEmpty(strLotToField) Then
                If Not IsDBNull(drReader.Item(strLotToField)) Then
                    strLotTo = Trim(drReader.Item(strLotToField))
                End If
            End If
            intTo = Val(strLotTo & System.String.Empty)

            ' This only logs, and only when the upper lot is non-blank and not "0", both lot
            ' values are non-numeric, and the two differ. For example, "A" to "C" is logged, and
            ' because Val gives 0 for both, the single-legal branch below stores one legal with
            ' lot "A".
            If Not (strLotTo = "0" OrElse strLotTo = "") Then
                If Not (IsNumeric(strLotTo) OrElse IsNumeric(strLotFrom) OrElse strLotTo = strLotFrom) Then
                    WriteLogEntry(strDocNumber & "> non-numeric lots " & strLotFrom & " to " & strLotTo & " have a range of values")
                End If
            End If

            strLotSubField = "lotsub"
            strLotSub = String.Empty
            strNote = String.Empty
            If Not String.IsNullOrEmpty(strLotSubField) Then
                If Not IsDBNull(drReader.Item(strLotSubField)) Then
                    strLotSub = Trim(drReader.Item(strLotSubField))
                End If
            End If
            ' The note starts as "SUBLOT: x" when a sub-lot exists. The description is appended
            ' after a line break, or stands alone when there is no sub-lot.
            If Not String.IsNullOrEmpty(strLotSub) Then
                strNote &= "SUBLOT: " & strLotSub
            End If

            strDescriptField = "descript"
            strDescript = String.Empty
            If Not String.IsNullOrEmpty(strDescriptField) Then
                If Not IsDBNull(drReader.Item(strDescriptField)) Then
                    strDescript = Trim(drReader.Item(strDescriptField))
                End If
            End If
            If Not String.IsNullOrEmpty(strDescript) Then
                If Not String.IsNullOrEmpty(strNote) Then
                    strNote &= Environment.NewLine & strDescript
                Else
                    strNote &= strDescript
                End If
            End If

            strSubdivCodeField = "subdivcd"
            strSubdivCode = String.Empty
            If Not String.IsNullOrEmpty(strSubdivCodeField) Then
                If Not IsDBNull(drReader.Item(strSubdivCodeField)) Then
                    strSubdivCode = Trim(drReader.Item(strSubdivCodeField))
                End If
            End If
            ' The subdivision code is looked up even when it is empty, and the returned ID is
            ' stored as is.
            intSubID = GetSubIDByCode(conDest, strSubdivCode)

            ' The counter numbers legals across all rows of one document. For example, two rows
            ' for document 500 holding lots 1-3 and lot 7 get LegalSort values 1, 2, 3 and 4.
            If (strLastID <> strDocNumber) Then
                'reset the global counter
                intLegalCount = 0
            End If

            UpdateStatus("Converting platted legals for doc " & strDocNumber, False)

            'get number of legals
            If intTo > intFrom Then
                'multiple legals
                Dim i As Integer
                ' The range is inclusive: lots 3 to 5 produce three legals with Lot "3", "4" and
                ' "5". Lot text here comes from the loop number, so a suffix such as the A in "3A"
                ' is not kept.
                For i = intFrom To intTo
                    ' The count rises even when the document was not found, although such legals
                    ' are never stored.
                    intLegalCount += 1

                    'create new legal
                    Dim lglLegal As New Legal
                    Dim lglStoredLegal As Legal
                    lglLegal.DocID = intDocID
                    lglLegal.CityID = 0
                    lglLegal.SubdivisionID = intSubID
                    lglLegal.Lot = i.ToString
                    lglLegal.Block = strBlock
                    lglLegal.Twp = String.Empty
                    lglLegal.Rge = String.Empty
                    lglLegal.Sec = String.Empty
                    lglLegal.Legal = String.Empty
                    lglLegal.Notes = strNote
                    lglLegal.Custom1 = String.Empty
                    lglLegal.Custom2 = String.Empty
                    lglLegal.Custom3 = String.Empty
                    lglLegal.LegalSort = intLegalCount
                    lglLegal.SurveyName = String.Empty
                    lglLegal.AbstractNumber = 0
                    lglLegal.Page = 0
                    lglLegal.LegalCompare = 0

                    lglStoredLegal = lglLegal

                    ' A failed store is logged with the document number, and the loop carries on
                    ' with the next lot.
                    If intDocID > 0 Then
                        'store the legal
                        Try
                            legals.StoreLegal(lglStoredLegal)
                        Catch ex As Exception
                            WriteLogEntry(strDocNumber & "> exception occurred writing legal record: " & ex.Message)
                        End Try
                    End If
                Next
            Else
                'just one record. Source multiple fields are the same so from|to lot numbers are the same. 
                intLegalCount += 1

                'create new legal
                Dim lglLegal As New Legal
                Dim lglStoredLegal As Legal
                lglLegal.DocID = intDocID
                lglLegal.CityID = 0
                lglLegal.SubdivisionID = intSubID
                ' This branch runs whenever the upper lot is not greater than the lower, including
                ' a blank or "0" upper lot. Lot keeps the original trimmed text, so "12A" stays
                ' "12A". A reversed range such as 8 to 5 writes only one legal, for lot "8".
                lglLegal.Lot = strLotFrom
                lglLegal.Block = strBlock
                lglLegal.Twp = String.Empty
                lglLegal.Rge = String.Empty
                lglLegal.Sec = String.Empty
                lglLegal.Legal = String.Empty
                lglLegal.Notes = strNote
                lglLegal.Custom1 = String.Empty
                lglLegal.Custom2 = String.Empty
                lglLegal.Custom3 = String.Empty
                lglLegal.LegalSort = intLegalCount
                lglLegal.SurveyName = String.Empty
                lglLegal.AbstractNumber = 0
                lglLegal.Page = 0
                lglLegal.LegalCompare = 0

                lglStoredLegal = lglLegal

                If intDocID > 0 Then
                    'store the legal
                    Try
                        legals.StoreLegal(lglStoredLegal)
                    Catch ex As Exception
                        WriteLogEntry(strDocNumber & "> exception occurred writing legal record: " & ex.Message)
                    End Try
                End If
            End If

            ' The document number is kept so the next row can tell whether the sort counter must
            ' restart.
            strLastID = strDocNumber
        Loop

        drReader.Close()

        cmdDest.Dispose()
        cmdSrc.Dispose()

    End Sub

    ''' <summary>
    ''' Needs both connections already open. Each townbrow.dbf row becomes exactly one Legal whose
    ''' township, range, section and legal text pass through LegalTextCleaner first. SubdivisionID,
    ''' Lot and Block are left empty or zero.
    ''' </summary>
    Public Sub ConvertTRSLegals(ByVal conSrc As OleDb.OleDbConnection, ByVal conDest As SqlConnection)

        Dim cmdSrc As New OleDb.OleDbCommand
        Dim cmdDest As New SqlCommand
        Dim daAdapter As New OleDb.OleDbDataAdapter
        Dim drReader As OleDb.OleDbDataReader
        Dim dtTable As New DataTable

        Dim intLegalCount As Integer = 0
        Dim strFullSQL As String
        Dim strLastID As String = String.Empty
        Dim strWhere As String = String.Empty
        Dim startWith As String = txtStartDoc.Text

        'build the WHERE clause
        If Not String.IsNullOrEmpty(startWith) Then
            strWhere = "WHERE doc_numb > ? "
            cmdSrc.Parameters.AddWithValue("@startWith", Val(startWith))
        Else
            ' With no starting document, only doc_numb 0 is excluded, so unlike ConvertCityLegals,
            ' negative document numbers are still read here.
            strWhere = "WHERE doc_numb <> 0 "
        End If

        'setup the scema command SQL 
        cmdSrc.Connection = conSrc
        cmdDest.Connection = conDest

        'setup the final SQL statement
        strFullSQL = "SELECT * FROM townbrow.dbf " & strWhere & " order by doc_numb"
        cmdSrc.CommandText = strFullSQL

        'get records
        drReader = cmdSrc.ExecuteReader

        Do While drReader.Read
            ' A new list is built for each row. Every entry pairs a destination field name with
            ' its raw value so that LegalTextCleaner.Clean can return the cleaned field values
            ' together.
            Dim lstColumns As New List(Of DirtyFieldData)
            Dim fldData As DirtyFieldData
            Dim intDocID As Integer
            Dim strDocNumberField As String
            Dim strDocNumber As String

            Dim strTownshipField As String
            Dim strTownship As String
            Dim strTownDirectionField As String
            Dim strTownDirection As String
            Dim strRangeField As String
            Dim strRange As String
            Dim strRangeDirectionField As String
            Dim strRangeDirection As String
            Dim strSectionField As String
            Dim strSection As String
            Dim strSectDivision1Field As String
            Dim strSectDivision1 As String
            Dim strSectDivision2Field As String
            Dim strSectDivision2 As String
            Dim strSectDivision3Field As String
            Dim strSectDivision3 As String
            Dim strTractlotNumField As String
            Dim strTractlotNum As String
            Dim strDescriptionField As String
            Dim strDescription As String

            strDocNumberField = "doc_numb"
            strDocNumber = String.Empty
            If Not String.IsNullOrEmpty(strDocNumberField) Then
                If Not IsDBNull(drReader.Item(strDocNumberField)) Then
                    strDocNumber = Trim(drReader.Item(strDocNumberField))
                End If
            End If

            'build a legal line
            fldData = New DirtyFieldData
            fldData.DataType = ConvertedDataType.String
            fldData.FieldName = "DocNumber"
            fldData.SingleValue = strDocNumber
            lstColumns.Add(fldData)

            intDocID = GetDocID(conDest, strDocNumber)
            If intDocID = 0 Then
                WriteLogEntry(strDocNumber & "> no document found.")
            End If

            'get the township
            strTownshipField = "township"
            strTownship = String.Empty
            If Not String.IsNullOrEmpty(strTownshipField) Then
                ' Only the township read is guarded. The inner Try leaves the township empty when
                ' the value cannot be converted to text. The outer Try logs a failure to read the
                ' column and continues with an empty township, whereas a failure on any other
                ' column ends the method.
                Try
                    If Not IsDBNull(drReader.Item(strTownshipField)) Then
                        Try
                            strTownship = Trim(drReader.Item(strTownshipField))
                        Catch ex As Exception
                            strTownship = String.Empty
                        End Try
                    End If
                Catch ex As Exception
                    WriteLogEntry(strDocNumber & "> exception occurred on rural legal " & ex.Message)
                End Try
            End If

            strTownDirectionField = "townshpdir"
            strTownDirection = String.Empty
            If Not String.IsNullOrEmpty(strTownDirectionField) Then
                If Not IsDBNull(drReader.Item(strTownDirectionField)) Then
                    strTownDirection = Trim(drReader.Item(strTownDirectionField))
                End If
            End If

            'build a legal line
            fldData = New DirtyFieldData
            fldData.DataType = ConvertedDataType.String
            fldData.FieldName = "Twp"
            ' Township and direction are joined with no separator, so "12" and "N" give "12N".
            fldData.SingleValue = strTownship & strTownDirection
            lstColumns.Add(fldData)

            strRangeField = "range"
            strRange = String.Empty
            If Not String.IsNullOrEmpty(strRangeField) Then
                If Not IsDBNull(drReader.Item(strRangeField)) Then
                    strRange = Trim(drReader.Item(strRangeField))
                End If
            End If

            strRangeDirectionField = "rangedir"
            strRangeDirection = String.Empty
            If Not String.IsNullOrEmpty(strRangeDirectionField) Then
                If Not IsDBNull(drReader.Item(strRangeDirectionField)) Then
                    strRangeDirection = Trim(drReader.Item(strRangeDirectionField))
                End If
            End If

            'build a legal line
            fldData = New DirtyFieldData
            fldData.DataType = ConvertedDataType.String
            fldData.FieldName = "Rge"
            ' Range and direction are joined the same way, so "5" and "W" give "5W".
            fldData.SingleValue = strRange & strRangeDirection
            lstColumns.Add(fldData)

            strSectionField = "section"
            strSection = String.Empty
            If Not String.IsNullOrEmpty(strSectionField) Then
                If Not IsDBNull(drReader.Item(strSectionField)) Then
                    strSection = Trim(drReader.Item(strSectionField))
                End If
            End If

            'build a legal line
            fldData = New DirtyFieldData
            fldData.DataType = ConvertedDataType.String
            fldData.FieldName = "Sec"
            fldData.SingleValue = strSection
            lstColumns.Add(fldData)

            strSectDivision1Field = "sectdiv1"
            strSectDivision1 = String.Empty
            If Not String.IsNullOrEmpty(strSectDivision1Field) Then
                If Not IsDBNull(drReader.Item(strSectDivision1Field)) Then
                    strSectDivision1 = Trim(drReader.Item(strSectDivision1Field))
                End If
            End If

            strSectDivision2Field = "sectdiv2"
            strSectDivision2 = String.Empty
            If Not String.IsNullOrEmpty(strSectDivision2Field) Then
                If Not IsDBNull(drReader.Item(strSectDivision2Field)) Then
                    strSectDivision2 = Trim(drReader.Item(strSectDivision2Field))
                End If
            End If

            strSectDivision3Field = "sectdiv3"
            strSectDivision3 = String.Empty
            If Not String.IsNullOrEmpty(strSectDivision3Field) Then
                If Not IsDBNull(drReader.Item(strSectDivision3Field)) Then
                    strSectDivision3 = Trim(drReader.Item(strSectDivision3Field))
                End If
            End If

            'build a legal line
            fldData = New DirtyFieldData
            fldData.DataType = ConvertedDataType.String
            fldData.FieldName = "Legal"
            ' The three section divisions are joined with no separators in reverse order: sectdiv1
            ' "A", sectdiv2 "B" and sectdiv3 "C" give "CBA".
            fldData.SingleValue = strSectDivision3 & strSectDivision2 & strSectDivision1
            lstColumns.Add(fldData)

            strTractlotNumField = "tractno"
            strTractlotNum = String.Empty
            If Not String.IsNullOrEmpty(strTractlotNumField) Then
                If Not IsDBNull(drReader.Item(strTractlotNumField)) Then
                    strTractlotNum = Trim(drReader.Item(strTractlotNumField))
                End If
            End If

            'build a legal line
            fldData = New DirtyFieldData
            fldData.DataType = ConvertedDataType.String
            fldData.FieldName = "Custom1"
            fldData.SingleValue = strTractlotNum
            lstColumns.Add(fldData)

            strDescriptionField = "descript"
            strDescription = String.Empty
            ' Comparing against Convert.DBNull by reference has the same effect as the IsDBNull
            ' checks used for the other columns.
            If drReader.Item(strDescriptionField) IsNot Convert.DBNull Then
                strDescription = Trim(drReader.Item("descript"))
            End If

            'build a legal line
            fldData = New DirtyFieldData
            fldData.DataType = ConvertedDataType.String
            fldData.FieldName = "Notes"
            fldData.SingleValue = strDescription
            lstColumns.Add(fldData)

            ' Each row makes exactly one legal, so LegalSort counts the rows seen so far for the
            ' current document.
            If strLastID <> strDocNumber Then
                'reset the global counter
                intLegalCount = 0
            End If

            intLegalCount += 1

            ' The stored Twp, Rge, Sec, Legal, Notes and Custom1 come from the cleaned result, not
            ' from the raw strings assembled above.
            Dim cleanedLegal = LegalTextCleaner.Clean(lstColumns)

            ' generate legal compare
            Dim legalComparer As Util = New Util()
            Dim p = New PatternProvider(ResolutionModes.Pattern1)
            ' LegalCompare comes from the cleaned Legal text. That text is matched under
            ' ResolutionModes.Pattern1 and converted to a 64-bit integer, so two legals with the
            ' same cleaned text get the same compare value.
            Dim legalCompare As Int64 = p.GetPattern(cleanedLegal.Legal).ToInt64()

            UpdateStatus("Converting rural legals for doc " & strDocNumber, False)

            Dim lglLegal As New Legal
            Dim lglStoredLegal As Legal
            lglLegal.DocID = intDocID
            lglLegal.CityID = 0
            lglLegal.SubdivisionID = 0
            lglLegal.Lot = String.Empty
            lglLegal.Block = String.Empty
            lglLegal.Twp = cleanedLegal.Twp
            lglLegal.Rge = cleanedLegal.Rge
            lglLegal.Sec = cleanedLegal.Sec
            lglLegal.Legal = cleanedLegal.Legal
            lglLegal.Notes = cleanedLegal.Notes
            lglLegal.Custom1 = cleanedLegal.Custom1
            lglLegal.Custom2 = String.Empty
            lglLegal.Custom3 = String.Empty
            lglLegal.LegalSort = intLegalCount
            lglLegal.SurveyName = String.Empty
            lglLegal.AbstractNumber = 0
            lglLegal.Page = 0
            lglLegal.LegalCompare = legalCompare

            lglStoredLegal = lglLegal

            ' When the document is missing, this row adds a second log entry after the "no
            ' document found" one written above.
            If intDocID > 0 Then
                'store the legal
                Try
                    legals.StoreLegal(lglStoredLegal)
                Catch ex As Exception
                    WriteLogEntry(strDocNumber & "> exception occurred writing legal record: " &
                                  ex.Message)
                Finally
                    ' The log writer is flushed after every store attempt, so entries for this row
                    ' reach the log before the next row is processed.
                    mLogWriter.Flush()
                End Try
            Else
                WriteLogEntry("No document found for legal entry")
            End If

            ' The document number is kept for the next row's counter reset check, which relies on
            ' the ORDER BY doc_numb in the query.
            strLastID = strDocNumber
        Loop

        drReader.Close()

        cmdDest.Dispose()
        cmdSrc.Dispose()

    End Sub

#End Region

End Class
