Imports ConversionStorage.Domain
Imports System.Collections.Generic
Imports System.Data

Namespace DataAccess

    ''' <summary>
    ''' Writes recorded document types to the Instruments table and reads one back by its code. An
    ''' unset foreign-key ID is written as NULL, not zero.
    ''' </summary>
    Public Class InstrumentProvider
        Inherits AInstrumentProvider

        ''' <summary>
        ''' The connection string goes to the base class unchanged. The query and inserts below run
        ''' through base members such as GetSingleItemQuery and Insert.
        ''' </summary>
        Public Sub New(ByVal connectionString As String)
            MyBase.New(connectionString)
        End Sub

        ''' <summary>
        ''' A Nothing code is searched as an empty code. Each single quote is doubled so the value
        ''' stays inside the SQL string literal, so O'Neil becomes O''Neil.
        ''' </summary>
        Public Overrides Function GetInstrumentByCode(ByVal code As String) As Domain.Instrument
            ' The matched row is mapped by instrumentFromReader, which looks up each column by
            ' name, so the SELECT * must return every column that method reads. A code of D builds
            ' WHERE Code = 'D'.
            Return GetSingleItemQuery(Of Domain.Instrument)("SELECT * FROM Instruments WHERE Code = '" & If(code, String.Empty).Replace("'", "''") & "'", AddressOf instrumentFromReader)
        End Function

        ''' <summary>
        ''' StoreInstruments repeats this column list and VALUES list. A column added here must also
        ''' go there and into parameters.
        ''' </summary>
        Private Sub StoreSingleInstrument(ByVal instrument As Domain.Instrument)

            ' Some placeholders differ from their columns. @MortgageReg fills
            ' MortgageRegistration, and @Active is filled from IsActive.
            Insert(Of Integer)("INSERT INTO Instruments (Name, Code,BookTypeID, Party1, Party2, IsDocumentType, Active, CanRelease, Restricted, ShowMainTab, ShowFeeTab, " & _
                   "ShowRelatingTab, ShowLegalsTab, ShowExtendedTab, ShowAssessorTab, ShowCollateralTab, FeeStructureID, FieldGroupID, DocLabel, DocLabel2, LienSearch, WorkflowSchemaID, " & _
                   "SalesReport, eRecord, MortgageRegistration, PT55, HasLabelsDefined, ExportToiDoc, FileNumberGroupID, eRecordingSchemaID) VALUES (" & _
                   "@Name,@Code,@BookTypeID,@Party1,@Party2, @IsDocumentType,@Active, @CanRelease,@Restricted,@ShowMainTab, @ShowFeeTab, @ShowRelatingTab,@ShowLegalsTab, " & _
                   "@ShowExtendedTab, @ShowAssessorTab, @ShowCollateralTab, @FeeStructureID, @FieldGroupID, @DocLabel, @DocLabel2, @LienSearch, @WorkflowSchemaID, @SalesReport, @eRecord, " & _
                   "@MortgageReg, @PT55, @HasLabelsDefined, @ExportToiDoc, @FileNumberGroupID, @eRecordingSchemaID)", parameters(instrument))

        End Sub

        ''' <summary>
        ''' Uses StoreSingleInstrument's INSERT and parameter list, so one stored instrument and
        ''' each item of StoreInstruments give rows built the same way, as long as the two INSERT
        ''' texts stay identical.
        ''' </summary>
        Public Overrides Sub StoreInstrument(ByVal instrument As Domain.Instrument)
            StoreSingleInstrument(instrument)
        End Sub

        ''' <summary>
        ''' Runs one INSERT per instrument, in enumeration order. An empty sequence writes nothing.
        ''' </summary>
        Public Overrides Sub StoreInstruments(ByVal instruments As System.Collections.Generic.IEnumerable(Of Domain.Instrument))
            ' For Each over a Nothing sequence throws before any row is written. Rows inserted
            ' before a failing item are not undone here.
            For Each instrument As Instrument In instruments

                ' Each pass builds a fresh parameter list for its instrument. The Integer returned
                ' by Insert is discarded, so the instrument's Id is not updated from the new row.
                Insert(Of Integer)("INSERT INTO Instruments (Name, Code,BookTypeID, Party1, Party2, IsDocumentType, Active, CanRelease, Restricted, ShowMainTab, ShowFeeTab, " & _
                       "ShowRelatingTab, ShowLegalsTab, ShowExtendedTab, ShowAssessorTab, ShowCollateralTab, FeeStructureID, FieldGroupID, DocLabel, DocLabel2, LienSearch, WorkflowSchemaID, " & _
                       "SalesReport, eRecord, MortgageRegistration, PT55, HasLabelsDefined, ExportToiDoc, FileNumberGroupID, eRecordingSchemaID) VALUES (" & _
                       "@Name,@Code,@BookTypeID,@Party1,@Party2, @IsDocumentType,@Active, @CanRelease,@Restricted,@ShowMainTab, @ShowFeeTab, @ShowRelatingTab,@ShowLegalsTab, " & _
                       "@ShowExtendedTab, @ShowAssessorTab, @ShowCollateralTab, @FeeStructureID, @FieldGroupID, @DocLabel, @DocLabel2, @LienSearch, @WorkflowSchemaID, @SalesReport, @eRecord, " & _
                       "@MortgageReg, @PT55, @HasLabelsDefined, @ExportToiDoc, @FileNumberGroupID, @eRecordingSchemaID)", parameters(instrument))


            Next
        End Sub

        ''' <summary>
        ''' Builds one parameter for each placeholder in the Instruments INSERT. A placeholder with
        ''' no matching entry here is left unbound.
        ''' </summary>
        Private Function parameters(ByVal instrument As Domain.Instrument) As System.Collections.Generic.List(Of IDbDataParameter)
            Dim par As New List(Of IDbDataParameter)

            ' @InstrumentID matches no placeholder in either INSERT text, since the column list
            ' leaves InstrumentID out. It is sent along with the rest.
            par.Add(New Parameter("@InstrumentID", instrument.Id))
            par.Add(New Parameter("@Name", instrument.Name))
            ' Code is bound as a parameter, so no quote doubling happens here. O'Neil is stored as
            ' O'Neil, and GetInstrumentByCode finds it through its doubled literal 'O''Neil'.
            par.Add(New Parameter("@Code", instrument.Code))
            ' An ID of zero or below means not set and goes in as NULL, so BookTypeID 0 stores
            ' NULL and 7 stores 7. FeeStructureID, FieldGroupID, WorkflowSchemaID,
            ' FileNumberGroupID and eRecordingSchemaID follow the same rule.
            par.Add(New Parameter("@BookTypeID", DbType.Int32, If(instrument.BookTypeID.Value > 0, instrument.BookTypeID.Value, System.Data.SqlTypes.SqlInt32.Null)))
            ' Party1, Party2, DocLabel and DocLabel2 are passed as they stand, with no DbType
            ' given and no null mapping.
            par.Add(New Parameter("@Party1", instrument.Party1))
            par.Add(New Parameter("@Party2", instrument.Party2))
            par.Add(New Parameter("@IsDocumentType", DbType.Boolean, instrument.IsDocumentType))
            par.Add(New Parameter("@Active", DbType.Boolean, instrument.IsActive))
            par.Add(New Parameter("@CanRelease", DbType.Boolean, instrument.CanRelease))
            ' @Restricted is filled from IsRestricted, another placeholder whose name differs from
            ' its property.
            par.Add(New Parameter("@Restricted", DbType.Boolean, instrument.IsRestricted))
            par.Add(New Parameter("@ShowMainTab", DbType.Boolean, instrument.ShowMainTab))
            par.Add(New Parameter("@ShowFeeTab", DbType.Boolean, instrument.ShowFeeTab))
            par.Add(New Parameter("@ShowRelatingTab", DbType.Boolean, instrument.ShowRelatingTab))

            par.Add(New Parameter("@ShowLegalsTab", DbType.Boolean, instrument.ShowLegalsTab))
            par.Add(New Parameter("@FeeStructureID", DbType.Int32, If(instrument.FeeStructureID.Value > 0, instrument.FeeStructureID.Value, System.Data.SqlTypes.SqlInt32.Null)))
            par.Add(New Parameter("@FieldGroupID", DbType.Int32, If(instrument.FieldGroupID.Value > 0, instrument.FieldGroupID.Value, System.Data.SqlTypes.SqlInt32.Null)))

            par.Add(New Parameter("@ShowExtendedTab", DbType.Boolean, instrument.ShowExtendedTab))
            par.Add(New Parameter("@ShowAssessorTab", DbType.Boolean, instrument.ShowAssessorTab))
            par.Add(New Parameter("@ShowCollateralTab", DbType.Boolean, instrument.ShowCollateralTab))
            par.Add(New Parameter("@DocLabel", instrument.DocLabel))
            par.Add(New Parameter("@DocLabel2", instrument.DocLabel2))
            ' LienSearch is passed without DbType.Boolean, unlike the other flags, though
            ' instrumentFromReader reads it back with GetBoolean.
            par.Add(New Parameter("@LienSearch", instrument.LienSearch))

            ' Follows the zero-or-below NULL rule but, unlike the other ID parameters, gives no
            ' DbType.Int32.
            par.Add(New Parameter("@WorkflowSchemaID", If(instrument.WorkflowSchemaID.Value > 0, instrument.WorkflowSchemaID.Value, System.Data.SqlTypes.SqlInt32.Null)))
            par.Add(New Parameter("@SalesReport", DbType.Boolean, instrument.SalesReport))
            par.Add(New Parameter("@eRecord", DbType.Boolean, instrument.eRecord))
            par.Add(New Parameter("@MortgageReg", DbType.Boolean, instrument.MortgageReg))
            par.Add(New Parameter("@PT55", DbType.Boolean, instrument.PT55))
            par.Add(New Parameter("@HasLabelsDefined", DbType.Boolean, instrument.HasLabelsDefined))
            par.Add(New Parameter("@ExportToiDoc", DbType.Boolean, instrument.ExportToiDoc))
            par.Add(New Parameter("@FileNumberGroupID", DbType.Int32, If(instrument.FileNumberGroupID.Value > 0, instrument.FileNumberGroupID.Value, System.Data.SqlTypes.SqlInt32.Null)))
            par.Add(New Parameter("@eRecordingSchemaID", DbType.Int32, If(instrument.eRecordingSchemaID.Value > 0, instrument.eRecordingSchemaID.Value, System.Data.SqlTypes.SqlInt32.Null)))
            ' The list holds 31 entries, one for each of the 30 INSERT placeholders plus
            ' @InstrumentID. Its order differs from the placeholder order: @FeeStructureID comes
            ' before @ShowExtendedTab here and after it in the INSERT. Keep the two in step by
            ' name, not by position.
            Return par
        End Function

        ''' <summary>
        ''' Builds an instrument from an Instruments row. The flags that Instrument fixes are not
        ''' read.
        ''' </summary>
        Private Function instrumentFromReader(ByVal reader As IDataReader) As Domain.Instrument
            ' IsDocumentType, Active, CanRelease, Restricted, ShowMainTab, ShowFeeTab,
            ' ShowRelatingTab and ShowLegalsTab are written by the INSERT but not read here. An
            ' instrument that is stored and fetched again holds what a new Instrument starts with
            ' for those fields, not the stored values.
            Dim i As New Domain.Instrument
            ' InstrumentID is read here although no INSERT in this class supplies it, so its value
            ' comes from the stored row.
            i.Id = GetInt(reader, reader.GetOrdinal("InstrumentID"))
            i.Name = GetString(reader, reader.GetOrdinal("Name"))
            i.Code = GetString(reader, reader.GetOrdinal("Code"))
            i.BookTypeID = GetInt(reader, reader.GetOrdinal("BookTypeID"))
            i.Party1 = GetString(reader, reader.GetOrdinal("Party1"))
            i.Party2 = GetString(reader, reader.GetOrdinal("Party2"))
            i.FeeStructureID = GetInt(reader, reader.GetOrdinal("FeeStructureID"))
            i.FieldGroupID = GetInt(reader, reader.GetOrdinal("FieldGroupID"))
            i.ShowExtendedTab = GetBoolean(reader, reader.GetOrdinal("ShowExtendedTab"))
            i.ShowAssessorTab = GetBoolean(reader, reader.GetOrdinal("ShowAssessorTab"))
            i.ShowCollateralTab = GetBoolean(reader, reader.GetOrdinal("ShowCollateralTab"))
            i.DocLabel = GetString(reader, reader.GetOrdinal("DocLabel"))
            i.DocLabel2 = GetString(reader, reader.GetOrdinal("DocLabel2"))
            i.LienSearch = GetBoolean(reader, reader.GetOrdinal("LienSearch"))
            i.WorkflowSchemaID = GetInt(reader, reader.GetOrdinal("WorkflowSchemaID"))
            i.SalesReport = GetBoolean(reader, reader.GetOrdinal("SalesReport"))
            i.eRecord = GetBoolean(reader, reader.GetOrdinal("eRecord"))
            ' The MortgageRegistration column fills MortgageReg, mirroring the @MortgageReg
            ' placeholder on insert.
            i.MortgageReg = GetBoolean(reader, reader.GetOrdinal("MortgageRegistration"))
            i.PT55 = GetBoolean(reader, reader.GetOrdinal("PT55"))
            i.HasLabelsDefined = GetBoolean(reader, reader.GetOrdinal("HasLabelsDefined"))
            i.ExportToiDoc = GetBoolean(reader, reader.GetOrdinal("ExportToiDoc"))
            ' FileNumberGroupID and eRecordingSchemaID, like the other IDs, are written as NULL
            ' when zero or below. Nothing here turns that NULL back into zero, so GetInt decides
            ' what such a column yields.
            i.FileNumberGroupID = GetInt(reader, reader.GetOrdinal("FileNumberGroupID"))
            i.eRecordingSchemaID = GetInt(reader, reader.GetOrdinal("eRecordingSchemaID"))
            Return i
        End Function

    End Class

End Namespace
