#Region " Imports "

Imports System.Data.SqlClient
Imports ConversionStorage
Imports ConversionStorage.Domain
Imports System.Data.OleDb
Imports System.IO
Imports System.Data.Odbc

#End Region

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region " Member Variables "

#End Region

    ''' <summary>
    ''' Reads every image row from the source database and copies or moves the TIFF named by that
    ''' row from its revision storage folder into the department and record-date folder. Each page
    ''' is then registered against the converted document.
    ''' </summary>
    Sub ConvertImagesRalvonix(ByVal conSrc As OleDbConnection, ByVal conDest As SqlClient.SqlConnection)

        Dim strImageDestination As String
        Dim cmdSrc As OleDbCommand = New OleDbCommand
        Dim cmdDest As SqlClient.SqlCommand = New SqlClient.SqlCommand
        Dim dtaImageInfo As OleDbDataAdapter = New OleDbDataAdapter
        Dim rdrImageInfo As OleDbDataReader
        Dim dtbImageInfo As DataTable = New DataTable

        '   Set references to connections
        cmdSrc.Connection = conSrc
        cmdDest.Connection = conDest

        '   Suppress warning messages
        mWarning = False

        '   Declare variables
        Dim intDeptID As Integer, intDocID As Integer
        Dim strSQL As String, strDest As String
        Dim strDept As String, strCopy As String, strFilePath As String, strSrcFileName As String
        Dim strResourcePath As String, strImageFileName As String
        Dim strStorageRevLocationSubID As String, strDocFolder As String, strStorageRev As String, dtmRecordDate As Date
        Dim strSourceFileName As String, strPageNo As String
        Dim intPageNo As Integer

        '   Initialize variables
        strSQL = "SELECT OptionValue FROM Options WHERE OptionKey = 'resource_path'"
        cmdDest.CommandText = strSQL
        ' If no resource_path row exists, ExecuteScalar returns Nothing and the & operator treats
        ' it as an empty string, so the root becomes "\Images\".
        strResourcePath = cmdDest.ExecuteScalar & "\Images\"
        ' Appending "" turns a Nothing text into an empty string, so the emptiness check below
        ' covers both cases.
        strDept = cboDepartments.Text & ""

        '   If the user doesn't select a department, throw a warning
        If String.IsNullOrEmpty(strDept) Then
            MessageBox.Show("Please select a department from the list.")
            mWarning = True
            Exit Sub
        End If

        '   If the user selects a department, get its ID in DB3
        intDeptID = GetDepartmentID(conDest, strDept)

        '   Get the document and image data from the source database
        strSQL = "SELECT FD_BEE5029A, DocGUID, ActRevision, StorageRevLocationSubID," & _
                      "StorageRev, SourceFileName, PageNo, dbo.FD_Images.CreatedOn " & _
                 "FROM dbo.FD_Documents INNER JOIN dbo.FD_Images ON dbo.FD_Documents.GUID = dbo.FD_Images.DocGUID AND dbo.FD_Documents.ActRevision = dbo.FD_Images.RevNo " & _
                 "ORDER BY FD_BEE5029A, SourceFileName, PageNo"

        '   Get the images from DB2
        cmdSrc.CommandText = strSQL
        ' The join keeps only pages of each document's active revision (ActRevision = RevNo),
        ' ordered so that one document's files and pages are read together.
        With cmdSrc
            rdrImageInfo = .ExecuteReader()
        End With

        With rdrImageInfo

            Do While .Read

                '   Finalize image destination
                strImageDestination = txtSrcImages.Text
                ' This value is rebuilt from the text box on every row because the storage folders
                ' are appended to it further down; reusing it would nest one row's folders inside
                ' the previous row's.
                If Not strImageDestination.EndsWith("\") Then strImageDestination = strImageDestination & "\"

                '   Initialize variables
                strStorageRevLocationSubID = String.Empty
                strDocFolder = String.Empty
                strStorageRev = String.Empty
                strSourceFileName = String.Empty
                strPageNo = String.Empty
                intPageNo = 0

                '   Get page number and format it
                If Not IsDBNull(.Item("PageNo")) Then
                    strPageNo = .Item("PageNo").ToString
                    ' Val returns 0 for a non-numeric page, so such a page is stored as page 0.
                    intPageNo = Val(strPageNo & "")
                    ' For example, page 3 becomes "0003". Pages of five or more digits are left
                    ' unpadded.
                    strPageNo = strPageNo.PadLeft(4, "0"c)
                End If

                '   Get document number
                strSrcFileName = String.Empty
                If Not IsDBNull(.Item("FD_BEE5029A")) Then strSrcFileName = Trim(.Item("FD_BEE5029A"))

                If Not IsDBNull(.Item("SourceFileName")) Then strSourceFileName = Trim(.Item("SourceFileName"))

                strStorageRevLocationSubID = .Item("StorageRevLocationSubID").ToString
                ' For example, 42 becomes "00000042". A DBNull value gives an empty string, which
                ' pads to "00000000".
                strStorageRevLocationSubID = strStorageRevLocationSubID.PadLeft(8, "0"c)

                strDocFolder = Trim(.Item("DocGUID")) & ".FDD"

                strStorageRev = .Item("StorageRev").ToString
                ' For example, a StorageRev of 7 becomes "00000007.REV".
                strStorageRev = strStorageRev.PadLeft(8, "0"c) & ".REV"

                If Not String.IsNullOrEmpty((strSrcFileName)) Then

                    '   If a document number was available, get the document's ID (intDocID)
                    intDocID = GetDocID(conDest, strSrcFileName, intDeptID)

                Else
                    ' A zero ID sends the row to the "no document found" log below, and no file is
                    ' copied or registered.
                    intDocID = 0
                    strDest = strDept & "\Exceptions"
                    WriteLogEntry("No Document number accompanying SourceFileName " & .Item("SourceFileName") & " PageNo " & .Item("PageNo"))
                End If

                ' This gives the source folder as root\<8-digit SubID>\<DocGUID>.FDD\<8-digit
                ' rev>.REV\Files\, for example root\00000042\<guid>.FDD\00000007.REV\Files\.
                strImageDestination = strImageDestination & strStorageRevLocationSubID & "\" & strDocFolder & "\" & strStorageRev & "\Files\"

                '   If the document has already been converted (doc ID > 0)...
                If intDocID > 0 Then

                    '   Get the document's record date
                    dtmRecordDate = GetRecordDate(conDest, intDocID)
                    ' In a .NET format string, "\\" gives a literal backslash, so this yields
                    ' Dept\year\abbreviated month\two-digit day. The month name follows the
                    ' current culture.
                    strDest = strDept & "\" & Format(dtmRecordDate, "yyyy\\MMM\\dd")
                    strFilePath = strResourcePath & strDest

                    '   Initialize a DirectoryInfo object to represent the active directory
                    Dim diImages As DirectoryInfo = New DirectoryInfo(strImageDestination)

                    UpdateStatus("Converting images for doc " & strSrcFileName, False)

                    If diImages.Exists Then

                        '   Get a list of the images that belong in the current directory
                        Dim afiImages As FileInfo() = diImages.GetFiles("*.TIF", SearchOption.TopDirectoryOnly)
                        Dim afiImage As FileInfo

                        For Each afiImage In afiImages

                            '   If the directory doesn't exist, create it
                            If Not Directory.Exists(strFilePath) Then
                                Directory.CreateDirectory(strFilePath)
                            End If

                            strImageFileName = strSrcFileName & "-" & strPageNo & ".tif"
                            ' Only the file whose name equals the row's SourceFileName is handled.
                            ' Other TIFFs in the same folder wait for their own rows.
                            If afiImage.Name = strSourceFileName Then
                                If File.Exists(afiImage.FullName) Then
                                    ' radCopy overwrites any existing target. radCopySkip copies
                                    ' without overwrite, so File.Copy throws when the target
                                    ' exists and the row is logged. Otherwise the file is moved,
                                    ' and File.Move throws if the target exists, which leaves the
                                    ' source in place.
                                    If radCopy.Checked Then
                                        If File.Exists(strFilePath & "\" & strImageFileName) Then
                                            Try
                                                File.Copy(afiImage.FullName, strFilePath & "\" & strImageFileName, True)
                                            Catch ex As Exception
                                                WriteLogEntry("Could not overwrite file " & strImageFileName & ": " & ex.Message)
                                            End Try
                                        Else
                                            File.Copy(afiImage.FullName, strFilePath & "\" & strImageFileName, True)
                                        End If
                                    ElseIf radCopySkip.Checked Then
                                        Try
                                            File.Copy(afiImage.FullName, strFilePath & "\" & strImageFileName)
                                        Catch ex As Exception
                                            WriteLogEntry(strImageFileName & " image file already exists")
                                        End Try
                                    Else
                                        Try
                                            File.Move(afiImage.FullName, strFilePath & "\" & strImageFileName)
                                        Catch ex As Exception
                                            WriteLogEntry(strImageFileName & " image file already exists")
                                        End Try
                                    End If
                                Else
                                    WriteLogEntry(strSrcFileName & "> File not found: " & afiImage.FullName)
                                End If

                                ' Registration runs even when the copy or move failed or the
                                ' source was missing, so an Images row can exist without its file
                                ' in the destination.
                                Try
                                    '   Write the appropriate information to the database
                                    Dim img As ConversionStorage.Domain.Image
                                    img = New ConversionStorage.Domain.Image

                                    img.DocID = intDocID
                                    img.RelativePath = strDest
                                    img.FileName = strImageFileName
                                    img.PageNumber = intPageNo
                                    DataController.Images.StoreImage(img)

                                Catch ex As Exception
                                    WriteLogEntry(strImageFileName & " exception occurred working with image: " & ex.Message)
                                End Try
                                ' Each source row names one file, so the scan stops at the first
                                ' match. The same revision folder is listed again for the next
                                ' row.
                                Exit For
                            End If
                        Next

                    End If
                Else
                    WriteLogEntry(strSrcFileName & " no document found for image file " & .Item("SourceFileName") & " PageNo " & .Item("PageNo"))
                End If

            Loop

            If chkSearch.Checked Then
                strCopy = 1
            Else
                strCopy = 0
            End If

        End With

        rdrImageInfo.Close()
        cmdSrc.Dispose()
        cmdDest.Dispose()

    End Sub

    ''' <summary>
    ''' Converts a flat folder of TIFFs whose file names carry the document number and page. The
    ''' files are matched by document number only, with no department filter.
    ''' </summary>
    Public Sub ConvertImagesGarlavio(ByVal conSrc As OleDbConnection, ByVal conDest As SqlClient.SqlConnection)

        Dim cmdDest As SqlClient.SqlCommand = New SqlClient.SqlCommand

        '   Set references to connections
        cmdDest.Connection = conDest

        '   Declare variables
        Dim intDocID As Integer, intPageNum As Integer
        Dim strSQL As String, strDest As String
        Dim strDept As String, strFilePath As String
        Dim dtmRecordDate As Date
        Dim strImagePath As String, strImageFileName As String, strResourcePath As String, strDocNum As String

        strImagePath = txtSrcImages.Text
        If Not strImagePath.EndsWith("\") Then strImagePath = strImagePath + "\"

        '   Get the resource path from the database
        strSQL = "SELECT OptionValue FROM Options WHERE OptionKey = 'resource_path'"
        cmdDest.CommandText = strSQL
        strResourcePath = cmdDest.ExecuteScalar & "\Images\"

        '   Initialize a DirectoryInfo object to represent the active directory
        Dim diImages As DirectoryInfo = New DirectoryInfo(strImagePath)

        '   Get a list of all images in the current directory
        Dim afiImages As FileInfo() = diImages.GetFiles("*.*", SearchOption.TopDirectoryOnly)
        ' In name order a document's pages come in ascending order, so its highest page is last.
        Array.Sort(afiImages, Function(a, b) String.Compare(a.Name, b.Name, StringComparison.OrdinalIgnoreCase))
        Dim afiImage As FileInfo
        For Each afiImage In afiImages

            ' Only the exact extensions ".tif" and ".TIF" pass; mixed case such as ".Tif" is
            ' skipped.
            If afiImage.Name.EndsWith(".tif") Or afiImage.Name.EndsWith(".TIF") Then

                ' The document number lies between the first two characters and the last
                ' underscore. For example, "AB00123_002.tif" gives "00123" and page "002". A name
                ' with no underscore after its first two characters names no document: it is
                ' logged and left.
                If afiImage.Name.LastIndexOf("_") < 2 Then
                    WriteLogEntry("No document number in file name " & afiImage.FullName)
                    Continue For
                End If
                strDocNum = afiImage.Name.Substring(2, afiImage.Name.LastIndexOf("_") - 2)
                ' Val drops leading zeros, so "00123" is looked up as "123". A non-numeric part
                ' becomes "0".
                strDocNum = Val(strDocNum & "").ToString
                intPageNum = Val(afiImage.Name.Substring(afiImage.Name.LastIndexOf("_") + 1, 3))

                '   Get the document ID using the document number, and get the doc ID and record date for the doc we need
                intDocID = GetDocID(conDest, strDocNum)
                UpdateStatus("Converting images for doc " & strDocNum, False)

                If intDocID > 0 Then

                    strSQL = "SELECT RecordDateTime FROM Documents WHERE DocID = " & intDocID
                    cmdDest.CommandText = strSQL
                    ' DateValue keeps only the date part, because the time is not used in the
                    ' folder name.
                    dtmRecordDate = DateValue(cmdDest.ExecuteScalar)

                End If

                '   Get the data for the document number we're working with
                strImageFileName = strDocNum & "-" & intPageNum.ToString.PadLeft(4, "0"c) & ".tif"

                '   Get the user-defined department
                strDept = cboDepartments.Text
                ' When no document matched, dtmRecordDate still holds the previous match's date,
                ' so no folder is made and the file is not copied; it is logged below.
                strDest = strDept & "\" & Format(dtmRecordDate, "yyyy\\MMM\\dd")
                strFilePath = strResourcePath & strDest

                '   If the directory doesn't exist, create it
                If intDocID > 0 AndAlso Not Directory.Exists(strFilePath) Then
                    Directory.CreateDirectory(strFilePath)
                End If

                If intDocID > 0 AndAlso File.Exists(afiImage.FullName) Then
                    If radCopy.Checked Then
                        If File.Exists(strFilePath & "\" & strImageFileName) Then
                            Try
                                File.Copy(afiImage.FullName, strFilePath & "\" & strImageFileName, True)
                            Catch ex As Exception
                                WriteLogEntry("Could not overwrite file " & strImageFileName & ": " & ex.Message)
                            End Try
                        Else
                            File.Copy(afiImage.FullName, strFilePath & "\" & strImageFileName, True)
                        End If
                    ElseIf radCopySkip.Checked Then
                        Try
                            File.Copy(afiImage.FullName, strFilePath & "\" & strImageFileName)
                        Catch ex As Exception
                            WriteLogEntry(strImageFileName & " image file already exists")
                        End Try
                    Else
                        Try
                            File.Move(afiImage.FullName, strFilePath & "\" & strImageFileName)
                        Catch ex As Exception
                            WriteLogEntry(strImageFileName & " image file already exists")
                        End Try
                    End If
                End If

                If intDocID > 0 Then

                    '   If the document has already been converted (doc ID > 0),
                    '       write the appropriate information to the database
                    strSQL = "INSERT INTO Images ([DocID], [RelativePath], [FileName], [PageNumber]) VALUES (@DocID, @RelativePath, @FileName, @PageNumber)"
                    cmdDest.CommandText = strSQL
                    ' Clearing the parameters first means the INSERT carries only these four
                    ' values.
                    cmdDest.Parameters.Clear()
                    cmdDest.Parameters.AddWithValue("@DocID", intDocID)
                    cmdDest.Parameters.AddWithValue("@RelativePath", strDest)
                    cmdDest.Parameters.AddWithValue("@FileName", strImageFileName)
                    cmdDest.Parameters.AddWithValue("@PageNumber", intPageNum)
                    cmdDest.ExecuteNonQuery()
                    ' Clearing again lets the UPDATE, which embeds its values as literals, run
                    ' without leftover parameters.
                    cmdDest.Parameters.Clear()
                    ' Pages is overwritten with this file's page number. The files are taken in name
                    ' order, so the last one written is the document's highest page.
                    strSQL = "UPDATE Documents SET Pages = " & intPageNum & " WHERE DocID = " & intDocID
                    cmdDest.CommandText = strSQL
                    cmdDest.ExecuteNonQuery()

                Else
                    WriteLogEntry("No document found for file " & afiImage.FullName)
                End If

            End If

        Next

        cmdDest.Dispose()

    End Sub

    ''' <summary>
    ''' Lists every file in the source folder, including subfolders when chkSearch is checked, then
    ''' copies or moves each one and registers it.
    ''' </summary>
    Sub ConvertImages(ByVal conSrc As OleDbConnection, ByVal conDest As SqlClient.SqlConnection)

        Dim strResourcePath As String
        Dim cmdSrc As OleDbCommand = New OleDbCommand
        Dim cmdDest As SqlClient.SqlCommand = New SqlClient.SqlCommand
        Dim dtaImageInfo As OdbcDataAdapter = New OdbcDataAdapter
        Dim dtbImageInfo As DataTable = New DataTable

        '   Set references to connections
        cmdSrc.Connection = conSrc
        cmdDest.Connection = conDest

        '   Suppress warning messages
        mWarning = False

        '   Declare variables
        Dim intDeptID As Integer, intDocID As Integer, intPageNo As Integer
        Dim strDept As String, strImageDestination As String, strFilePath As String, strSrcFileName As String, strImageFileName As String, strSQL As String, strDocNum As String, strSearchOption As String, strDest As String

        strImageDestination = txtSrcImages.Text
        If Not strImageDestination.EndsWith("\") Then strImageDestination = strImageDestination & "\"

        '   Get the resource path from the database
        strSQL = "SELECT OptionValue FROM Options WHERE OptionKey = 'resource_path'"
        cmdDest.CommandText = strSQL
        strResourcePath = cmdDest.ExecuteScalar & "\Images\"

        '   Get the user-defined department
        strDept = cboDepartments.Text & ""

        '   If the user doesn't select a department, throw a warning
        If String.IsNullOrEmpty(strDept) Then
            MessageBox.Show("Please select a department from the list.")
            mWarning = True
            Exit Sub
        End If

        '   Get the department's id
        intDeptID = GetDepartmentID(conDest, strDept)

        '   Initialize a DirectoryInfo object to represent the active directory
        Dim diImages As DirectoryInfo = New DirectoryInfo(strImageDestination)

        '   Get a list of all images in the current directory
        If chkSearch.Checked Then
            strSearchOption = 1
        Else
            strSearchOption = 0
        End If
        ' The string "0" or "1" converts to SearchOption: 0 is TopDirectoryOnly and 1 is
        ' AllDirectories.
        Dim afiImages As FileInfo() = diImages.GetFiles("*.*", strSearchOption)
        Dim afiImage As FileInfo
        For Each afiImage In afiImages
            ' A file named <doc number>_<page>, such as 123_002.tif, is page 2 of that document in
            ' the chosen department; with no underscore it is page 1. It goes into the department's
            ' folder for the document's record date, named as ConvertImagesGarlavio names its files.
            strSrcFileName = Path.GetFileNameWithoutExtension(afiImage.Name)
            strDocNum = strSrcFileName
            intPageNo = 1
            If strSrcFileName.Contains("_") Then
                strDocNum = strSrcFileName.Substring(0, strSrcFileName.LastIndexOf("_"))
                intPageNo = Val(strSrcFileName.Substring(strSrcFileName.LastIndexOf("_") + 1))
            End If
            intDocID = GetDocID(conDest, strDocNum, intDeptID)
            If intDocID = 0 Then
                WriteLogEntry("No document found for file " & afiImage.FullName)
                Continue For
            End If
            strDest = strDept & "\" & Format(GetRecordDate(conDest, intDocID), "yyyy\\MMM\\dd")
            strFilePath = strResourcePath & strDest
            If Not Directory.Exists(strFilePath) Then
                Directory.CreateDirectory(strFilePath)
            End If
            strImageFileName = strDocNum & "-" & intPageNo.ToString.PadLeft(4, "0"c) & afiImage.Extension

            If File.Exists(afiImage.FullName) Then
                If radCopy.Checked Then
                    If File.Exists(strFilePath & "\" & strImageFileName) Then
                        Try
                            File.Copy(afiImage.FullName, strFilePath & "\" & strImageFileName, True)
                        Catch ex As Exception
                            WriteLogEntry("Could not overwrite file " & strImageFileName & ": " & ex.Message)
                        End Try
                    Else
                        File.Copy(afiImage.FullName, strFilePath & "\" & strImageFileName, True)
                    End If
                ElseIf radCopySkip.Checked Then
                    Try
                        File.Copy(afiImage.FullName, strFilePath & "\" & strImageFileName)
                    Catch ex As Exception
                        WriteLogEntry(strImageFileName & " image file already exists")
                    End Try
                Else
                    Try
                        File.Move(afiImage.FullName, strFilePath & "\" & strImageFileName)
                    Catch ex As Exception
                        WriteLogEntry(strImageFileName & " image file already exists")
                    End Try
                End If
            Else
                WriteLogEntry(strSrcFileName & "> File not found: " & afiImage.FullName)
            End If

            Try

                '   Write the appropriate information to the database
                Dim img As ConversionStorage.Domain.Image
                img = New ConversionStorage.Domain.Image
                img.DocID = intDocID
                img.RelativePath = strDest
                img.FileName = strImageFileName
                img.PageNumber = intPageNo
                DataController.Images.StoreImage(img)
            Catch ex As Exception
                WriteLogEntry(strImageFileName & " exception occurred working with image: " & ex.Message)
            End Try
        Next

        cmdSrc.Dispose()
        cmdDest.Dispose()

    End Sub

    ''' <summary>
    ''' Any failure while loading departments is ignored, so leaving the box never raises an error
    ''' to the user.
    ''' </summary>
    Private Sub txtDestDatabase_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDestDatabase.Leave
        Try
            LoadDepartments()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnImageBrowse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnImageBrowse.Click
        If dlgFolder.ShowDialog() = Windows.Forms.DialogResult.OK Then
            txtSrcImages.Text = dlgFolder.SelectedPath
        End If
    End Sub

    Private Sub RadioButton1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub btnSrcFile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSrcFile.Click
        If dlgFile.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' SafeFileName holds only the file name and extension, without its folder.
            txtSrcDatabase.Text = dlgFile.SafeFileName
        End If
    End Sub

    Private Sub btnSrcBrowse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSrcBrowse.Click
        If dlgFolder.ShowDialog() = Windows.Forms.DialogResult.OK Then
            txtSrcData.Text = dlgFolder.SelectedPath
        End If
    End Sub

    ''' <summary>
    ''' The log file need not exist yet: Convert creates it, or adds to it.
    ''' </summary>
    Private Sub btnLog_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnLog.Click
        Using dlgLog As New SaveFileDialog()
            dlgLog.OverwritePrompt = False
            If dlgLog.ShowDialog() = Windows.Forms.DialogResult.OK Then
                txtLog.Text = dlgLog.FileName
            End If
        End Using
    End Sub

    Private Sub linkSaveSettings_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles linkSaveSettings.LinkClicked
        SaveSetting(SETTINGS_APP, SETTINGS_SECTION, "Server", txtDestSql.Text)
        SaveSetting(SETTINGS_APP, SETTINGS_SECTION, "Database", txtDestDatabase.Text)
    End Sub

    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        txtDestSql.Text = GetSetting(SETTINGS_APP, SETTINGS_SECTION, "Server", txtDestSql.Text)
        txtDestDatabase.Text = GetSetting(SETTINGS_APP, SETTINGS_SECTION, "Database", txtDestDatabase.Text)
    End Sub

    ''' <summary>
    ''' Runs the routine of every checked area, in an order that stores documents before the areas
    ''' that look documents up. Each area opens its own source connection, so an area whose
    ''' source cannot be opened stops the run without touching the areas before it. The run stops
    ''' when a routine sets mWarning or throws; the error goes to the log and the status line.
    ''' </summary>
    Private Sub btnConvert_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnConvert.Click
        If txtLog.Text = "" Then
            MessageBox.Show("Please select a log file.", "No Log File Selected")
            Exit Sub
        End If

        Dim destConnection As String = DestinationConnection(SQLCLIENT_CONSTR)
        Dim sourceFolder As String = txtSrcData.Text
        Dim vfpOleDb As String = VFP_OLEDB_CONSTR.Replace("C:\MyDataDirectory", sourceFolder.TrimEnd("\"c))
        Dim vfpOdbc As String = VFP_CONSTR & sourceFolder
        Dim access As String = If(txtSrcDatabase.Text.ToLower().EndsWith(".accdb"), ACE_CONSTR, JET_CONSTR)
        access = access.Replace("[FilePath]", sourceFolder).Replace("[Database]", txtSrcDatabase.Text).Replace("[password]", "")
        Dim conDest As New SqlConnection(destConnection)

        mLogFile = New FileStream(txtLog.Text, FileMode.Append, FileAccess.Write)
        mLogWriter = New StreamWriter(mLogFile)
        mWarning = False
        Try
            conDest.Open()
            DataController.Initialize(destConnection)

            If chkCust.Checked Then
                UpdateStatus("Converting " & chkCust.Text, True)
                Using conSrc As New OdbcConnection(vfpOdbc), conCust As New OleDbConnection(DestinationConnection(SQL_CONSTR))
                    conSrc.Open()
                    conCust.Open()
                    ConvertCustomers(conSrc, conCust)
                End Using
            End If
            RunOleDbArea(chkDocs, vfpOleDb, AddressOf ConvertDocs, conDest)
            RunOleDbArea(chkLegal, vfpOleDb, AddressOf ConvertCityLegals, conDest)
            RunOleDbArea(chkTRSLegals, vfpOleDb, AddressOf ConvertTRSLegals, conDest)
            RunOleDbArea(chkNames, vfpOleDb, AddressOf ConvertGrantors, conDest)
            RunOleDbArea(chkPartyAddress, vfpOleDb, AddressOf ConvertGrantees, conDest)
            If chkRelated.Checked AndAlso Not mWarning Then
                UpdateStatus("Converting " & chkRelated.Text, True)
                Using conSrc As New OdbcConnection(vfpOdbc)
                    conSrc.Open()
                    ConvertRelatedDocsGarlavio(conSrc, conDest)
                End Using
            End If
            RunOleDbArea(chkParcel, vfpOleDb, AddressOf ConvertAssessorNumbers, conDest)
            ' Images reads no source connection, only the image folder.
            RunOleDbArea(chkImages, Nothing, AddressOf ConvertImagesGarlavio, conDest)
            RunOleDbArea(chkBirth, access, AddressOf ConvertBirth, conDest)
            RunOleDbArea(chkDeath, access, AddressOf ConvertDeath, conDest)
            RunOleDbArea(chkDischarge, access, AddressOf ConvertDischarge, conDest)

            UpdateStatus(If(mWarning, "Conversion stopped.", "Conversion complete."), True)
        Catch ex As Exception
            UpdateStatus("Conversion stopped: " & ex.Message, True)
        Finally
            conDest.Close()
            mLogWriter.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Runs one checked area whose source is an OLE DB connection, opened only for that area. No
    ''' connection string means the routine reads no source, and it is given none.
    ''' </summary>
    Private Sub RunOleDbArea(ByVal area As CheckBox, ByVal sourceConnection As String, ByVal routine As Action(Of OleDbConnection, SqlConnection), ByVal conDest As SqlConnection)
        If Not area.Checked OrElse mWarning Then Exit Sub
        UpdateStatus("Converting " & area.Text, True)
        If sourceConnection Is Nothing Then
            routine(Nothing, conDest)
            Exit Sub
        End If
        Using conSrc As New OleDbConnection(sourceConnection)
            conSrc.Open()
            routine(conSrc, conDest)
        End Using
    End Sub

End Class
