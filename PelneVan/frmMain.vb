' Holds the controls for a conversion run: the source database file and image folder, the
' destination server and database, a department, the areas to convert, and how images are handled.
' Destination connection strings are built from templates by DestinationConnection, which swaps in
' the server and database typed on the form, and LoadDepartments uses the result to fill the
' department list. Status text goes to a label and, on request, to a shared log writer. mLogWriter
' must be set before any call that writes to the log, or WriteLogEntry throws a
' NullReferenceException.
Imports System.Math
Imports System.IO
Imports System.Data.SqlClient

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents btnLog As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnSrcBrowse As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents grpDest As System.Windows.Forms.GroupBox
    Friend WithEvents txtDestDatabase As System.Windows.Forms.TextBox
    Friend WithEvents cboDepartments As System.Windows.Forms.ComboBox
    Friend WithEvents txtDestSql As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents linkSaveSettings As System.Windows.Forms.LinkLabel
    Friend WithEvents grpAreas As System.Windows.Forms.GroupBox
    Friend WithEvents chkParcel As System.Windows.Forms.CheckBox
    Friend WithEvents chkRelated As System.Windows.Forms.CheckBox
    Friend WithEvents chkPartyAddress As System.Windows.Forms.CheckBox
    Friend WithEvents chkNames As System.Windows.Forms.CheckBox
    Friend WithEvents chkLegal As System.Windows.Forms.CheckBox
    Friend WithEvents chkDocs As System.Windows.Forms.CheckBox
    Friend WithEvents chkCust As System.Windows.Forms.CheckBox
    Friend WithEvents chkSubdiv As System.Windows.Forms.CheckBox
    Friend WithEvents chkInst As System.Windows.Forms.CheckBox
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents btnConvert As System.Windows.Forms.Button
    Friend WithEvents dlgFolder As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents lblVersion As System.Windows.Forms.Label
    Friend WithEvents txtSrcImages As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents btnImageBrowse As System.Windows.Forms.Button
    Friend WithEvents chkSearch As System.Windows.Forms.CheckBox
    Friend WithEvents gbImageOptions As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' These three radio buttons sit in gbImageOptions, so the framework allows only one of them to
    ''' be checked at a time.
    ''' </summary>
    Friend WithEvents radMove As System.Windows.Forms.RadioButton
    Friend WithEvents radCopySkip As System.Windows.Forms.RadioButton
    Friend WithEvents radCopy As System.Windows.Forms.RadioButton
    Friend WithEvents txtStartDoc As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents chkBookTypes As System.Windows.Forms.CheckBox
    Friend WithEvents chkTRSLegals As System.Windows.Forms.CheckBox
    Friend WithEvents chkImages As System.Windows.Forms.CheckBox
    Friend WithEvents txtSrcDatabase As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents dlgFile As System.Windows.Forms.OpenFileDialog
    Friend WithEvents btnSrcFile As System.Windows.Forms.Button
    Friend WithEvents chkDischarge As System.Windows.Forms.CheckBox
    Friend WithEvents chkDeath As System.Windows.Forms.CheckBox
    Friend WithEvents chkBirth As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox

    ''' <summary>
    ''' Connection templates with bracketed tokens to be replaced before use; DestinationConnection
    ''' replaces only [server] and [database].
    ''' </summary>
    Private Const SQL_CONSTR As String = "Provider=SQLOLEDB.1;Persist Security Info=False;Integrated Security=SSPI;Initial Catalog=[database];Data Source=[server];"
    Private Const SQLCLIENT_CONSTR As String = "Data Source=[server];Initial Catalog=[database];Integrated Security=SSPI;"
    Private Const JET_CONSTR As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=[FilePath]\[Database];"
    Private Const ACE_CONSTR As String = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=[FilePath]\[Database];Persist Security Info=False; Jet OLEDB:Database Password = [password];"
    Private Const TEXT_CONSTR As String = "Driver={Microsoft Text-Treiber (*.txt; *.csv)};dbq="
    Private Const VFP_CONSTR As String = "Driver={Microsoft dBASE Driver (*.dbf)};DriverID=277;Dbq="
    Private Const VFP_OLEDB_CONSTR As String = "Provider=vfpoledb;Data Source=C:\MyDataDirectory\;Collating Sequence=general;"
    Private Const ORCL_CONSTR As String = "Data Source=(DESCRIPTION=(ADDRESS_LIST=(ADDRESS=(PROTOCOL=TCP)(HOST=[server])(PORT=1521)))(CONNECT_DATA=(SERVER=DEDICATED)(SERVICE_NAME=[database])));User Id=RECORDER;Password=[password];"
    Private Const DSN_CONSTR As String = "DSN=RECO;Uid=RECORDER;Pwd=[password];"

    ''' <summary>
    ''' The log's file stream and the writer on top of it; WriteLogEntry writes through mLogWriter.
    ''' </summary>
    Private mLogFile As FileStream
    Private mLogWriter As StreamWriter
    Private mWarning As Boolean

    ''' <summary>
    ''' Where SaveSetting keeps the destination server and database between runs.
    ''' </summary>
    Private Const SETTINGS_APP As String = "PelneVan"
    Private Const SETTINGS_SECTION As String = "Destination"

    ''' <summary>
    ''' Writes one line to the log. Callers flush when the line must reach the file at once.
    ''' </summary>
    Private Sub WriteLogEntry(ByVal text As String)
        ' StreamWriter buffers its output, so this line may not reach the file until the writer is
        ' flushed or closed.
        mLogWriter.WriteLine(text)
    End Sub

    ''' <summary>
    ''' Shows the text in the status line and repaints it; with writeToLog it also goes to the log.
    ''' </summary>
    Private Sub UpdateStatus(ByVal text As String, ByVal writeToLog As Boolean)
        lblStatus.Text = text
        ' Refresh repaints the label at once, so the new text shows even while the UI thread is
        ' busy and not handling paint messages.
        lblStatus.Refresh()
        If writeToLog Then WriteLogEntry(text)
    End Sub

    ''' <summary>
    ''' A destination connection template with the server and database of the form filled in.
    ''' </summary>
    Private Function DestinationConnection(ByVal template As String) As String
        ' Replace is literal and case-sensitive; with server "SRV1" and database "Land",
        ' SQLCLIENT_CONSTR becomes "Data Source=SRV1;Initial Catalog=Land;Integrated
        ' Security=SSPI;". If a box is empty, that setting is left empty.
        Return template.Replace("[server]", txtDestSql.Text).Replace("[database]", txtDestDatabase.Text)
    End Function

    ''' <summary>
    ''' Fills the department list with the display names of the destination's departments.
    ''' </summary>
    Private Sub LoadDepartments()
        ' Integrated Security signs in with the current Windows account. Open throws SqlException
        ' if the server can't be reached, and nothing here catches it, so the caller must handle
        ' it.
        Using con As New SqlConnection(DestinationConnection(SQLCLIENT_CONSTR))
            con.Open()
            Using cmd As New SqlCommand("SELECT DisplayName FROM Departments ORDER BY DisplayName", con)
                Using rdr As SqlDataReader = cmd.ExecuteReader()
                    ' The list is cleared only after the query has run, so if the query fails the
                    ' previous items stay in place.
                    cboDepartments.Items.Clear()
                    While rdr.Read()
                        ' GetString throws if DisplayName is NULL. Duplicate names are added as
                        ' separate entries.
                        cboDepartments.Items.Add(rdr.GetString(0))
                    End While
                End Using
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' InitializeComponent creates every control field, so nothing may touch a control before it
    ''' runs.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Because this is in Finally, the base form is disposed even if disposing the
            ' component list throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
