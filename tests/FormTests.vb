Imports System.Reflection
Imports System.Windows.Forms
Imports PelneVan

''' <summary>
''' The main window as a user works it: controls are found by name, and buttons clicked.
''' </summary>
Public Class FormTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test gets a new main window, which
    ''' Dispose closes.
    ''' </summary>
    Private ReadOnly _form As New frmMain()
    Private ReadOnly _dbName As String
    ''' <summary>
    ''' NewDatabase fills _dbName through its ByRef parameter and returns the connection string to
    ''' the same database. The test's own queries use _db, and the form's database box gets _dbName.
    ''' </summary>
    Private ReadOnly _db As String
    ''' <summary>
    ''' The scratch folder is made unique by a new GUID. Dispose deletes it, together with
    ''' everything the conversion wrote into it.
    ''' </summary>
    Private ReadOnly _work As String = Path.Combine(Path.GetTempPath(), "pelnevan-form-" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        _db = NewDatabase(_dbName)
        Directory.CreateDirectory(_work)
        _form.Show()
        ' These two boxes point the program at this test's database. Tests that need a conversion
        ' fill the remaining boxes in PrepareConvert.
        Find(Of TextBox)("txtDestSql").Text = ServerName
        Find(Of TextBox)("txtDestDatabase").Text = _dbName
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _form.Close()
        Directory.Delete(_work, True)
    End Sub

    Private Function Find(Of T As Control)(ByVal name As String) As T
        ' Controls.Find also searches child containers. A name that is not found throws on the (0)
        ' index, and a control of another type fails the cast.
        Return CType(_form.Controls.Find(name, True)(0), T)
    End Function

    ''' <summary>
    ''' Raises an event that has no PerformClick, through the control's own On... method.
    ''' </summary>
    Private Shared Sub Raise(ByVal control As Control, ByVal method As String, ByVal args As EventArgs)
        ' Finds the non-public instance method by name and invokes it with the single argument, so
        ' the form's handlers run as they would on user input. An unknown method name leaves
        ' GetMethod returning Nothing, and the call then throws.
        control.GetType().GetMethod(method, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(control, {args})
    End Sub

    Private Function Log() As String
        ' The log box holds a file path, not log text, so each call reads that file as the
        ' conversion has written it so far.
        Return File.ReadAllText(Find(Of TextBox)("txtLog").Text)
    End Function

    ''' <summary>
    ''' Sets up what a conversion reads: a department row, a resource_path option pointing at a res
    ''' folder in the scratch folder, an empty image source folder, a log file path, and the
    ''' department chosen by its text in the combo box.
    ''' </summary>
    Private Sub PrepareConvert(ByVal department As String)
        Scalar(_db, "INSERT INTO Departments (DisplayName) VALUES (@p0)", department)
        Scalar(_db, "INSERT INTO Options (OptionKey, OptionValue) VALUES ('resource_path', @p0)", Path.Combine(_work, "res"))
        Directory.CreateDirectory(Path.Combine(_work, "img"))
        Find(Of TextBox)("txtSrcImages").Text = Path.Combine(_work, "img")
        Find(Of TextBox)("txtLog").Text = Path.Combine(_work, "convert.log")
        Find(Of ComboBox)("cboDepartments").Text = department
    End Sub

    <Fact>
    Public Sub LeavingTheDatabaseBoxLoadsTheDepartments()
        Scalar(_db, "INSERT INTO Departments (DisplayName) VALUES ('Recorder')")
        Scalar(_db, "INSERT INTO Departments (DisplayName) VALUES ('Clerk')")
        ' Leaving a text box has no PerformClick, so OnLeave is raised directly, and the handler
        ' then loads departments from the database named in the box.
        Raise(Find(Of TextBox)("txtDestDatabase"), "OnLeave", EventArgs.Empty)
        Dim list = Find(Of ComboBox)("cboDepartments")
        ' The rows were inserted in the other order, so the handler is expected to return them
        ' sorted by name.
        Assert.Equal({"Clerk", "Recorder"}, list.Items.Cast(Of String)().ToArray())
    End Sub

    <Fact>
    Public Sub SavedServerSettingsComeBackAtTheNextStart()
        ' The user's own saved settings are put back afterwards.
        Dim savedServer As String = GetSetting("PelneVan", "Destination", "Server")
        ' Both settings are read before saving, so the Finally block can restore the user's values
        ' even when an assert fails.
        Dim savedDatabase As String = GetSetting("PelneVan", "Destination", "Database")
        Dim link = Find(Of LinkLabel)("linkSaveSettings")
        Try
            ' The event args carry the link's first Link, as a real click would.
            Raise(link, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(link.Links(0)))
            ' A second frmMain reads the saved settings when it starts. Using disposes it, while
            ' _form stays open for Dispose.
            Using restarted As New frmMain()
                restarted.Show()
                Assert.Equal(ServerName, restarted.Controls.Find("txtDestSql", True)(0).Text)
                Assert.Equal(_dbName, restarted.Controls.Find("txtDestDatabase", True)(0).Text)
            End Using
        Finally
            SaveSetting("PelneVan", "Destination", "Server", savedServer)
            SaveSetting("PelneVan", "Destination", "Database", savedDatabase)
        End Try
    End Sub

    <Fact>
    Public Sub ConvertImagesFilesThemIntoTheRecordDateFolderAndRegistersThem()
        PrepareConvert("Recorder")
        ' In the new database these rows get DocIDs 1 and 2 in insert order. Pages starts at 0, so
        ' a later value comes from the conversion.
        Scalar(_db, "INSERT INTO Documents (DocNumber, DepartmentID, RecordDateTime, Pages, CustomerID) VALUES ('123', 1, '2020-01-05 10:00:00', 0, 0)")
        Scalar(_db, "INSERT INTO Documents (DocNumber, DepartmentID, RecordDateTime, Pages, CustomerID) VALUES ('124', 1, '2021-02-06 00:00:00', 0, 0)")
        ' Names are read as prefix, zero-padded document number, underscore and page, so
        ' AB00123_001 means document 123, page 1. AB00999 has no document, and scan.tif does not
        ' follow the form, so both should only be logged.
        For Each name As String In {"AB00123_001.tif", "AB00124_002.tif", "AB00999_001.tif", "scan.tif"}
            File.WriteAllText(Path.Combine(_work, "img", name), name)
        Next
        Find(Of CheckBox)("chkImages").Checked = True
        Find(Of RadioButton)("radCopy").Checked = True

        ' PerformClick runs the whole conversion before it returns, so the files, rows and log can
        ' be checked right after.
        Find(Of Button)("btnConvert").PerformClick()

        ' Files are filed under resource path, Images, department, then the record date's year,
        ' three-letter month and two-digit day. AB00124_002.tif for document 124 becomes
        ' 124-0002.tif, with the page padded to four digits.
        Dim folder As String = Path.Combine(_work, "res", "Images", "Recorder")
        Assert.Equal("AB00123_001.tif", File.ReadAllText(Path.Combine(folder, "2020", "Jan", "05", "123-0001.tif")))
        Assert.True(File.Exists(Path.Combine(folder, "2021", "Feb", "06", "124-0002.tif")))
        Dim image = Row(_db, "SELECT * FROM Images WHERE DocID = 2")
        ' RelativePath is stored from the department folder down, with backslashes and without the
        ' resource path.
        Assert.Equal("Recorder\2021\Feb\06", image("RelativePath"))
        Assert.Equal(2, image("PageNumber"))
        ' Document 2 has one file, yet Pages becomes 2, so Pages follows the file's page number,
        ' not the count of files.
        Assert.Equal(2, Scalar(_db, "SELECT Pages FROM Documents WHERE DocID = 2"))
        Assert.Equal(2, CInt(Scalar(_db, "SELECT COUNT(*) FROM Images")))
        Assert.Contains("No document found for file", Log())
        ' No file named after the unmatched number 999 is written anywhere under res.
        Assert.Empty(Directory.GetFiles(Path.Combine(_work, "res"), "999-*", SearchOption.AllDirectories))
        Assert.Contains("scan.tif", Log())
        Assert.Contains("Conversion complete.", Log())
    End Sub

    <Fact>
    Public Sub ConvertStopsWhenAnAreaCannotOpenItsSource()
        PrepareConvert("Recorder")
        File.WriteAllText(Path.Combine(_work, "img", "AB00123_001.tif"), "page")
        ' With the data source set to the scratch folder, the Documents step cannot open its
        ' source.
        Find(Of TextBox)("txtSrcData").Text = _work
        Find(Of CheckBox)("chkDocs").Checked = True
        Find(Of CheckBox)("chkImages").Checked = True

        Find(Of Button)("btnConvert").PerformClick()

        Assert.Contains("Converting Documents", Log())
        Assert.Contains("Conversion stopped: ", Log())
        ' Once the Documents step fails, no later area starts: there is no Images heading, and the
        ' status label shows the same stop message.
        Assert.DoesNotContain("Converting Images", Log())
        Assert.StartsWith("Conversion stopped: ", Find(Of Label)("lblStatus").Text)
        ' The image file is still in its source folder, which confirms the image step never ran.
        Assert.True(File.Exists(Path.Combine(_work, "img", "AB00123_001.tif")))
    End Sub

End Class
