Imports Rendalor.DatabaseLibrary

''' <summary>
''' The database library's Access jobs (Builder and Transaction(file)) on .mdb files the tests create;
''' the files are served by the OleDb/ADOX stand-in (stubs/OleDb).
''' </summary>
Public Class AccessJobsTests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets its own folder, and Dispose removes it with every file inside.
    ''' </summary>
    Private ReadOnly _dir As String = Path.Combine(Path.GetTempPath(), "OleDbAccess.Tests." & Guid.NewGuid().ToString("N"))
    Private ReadOnly _errors As New List(Of String)
    ''' <summary>
    ''' BuilderError messages go to _errors and are joined into assertion messages.
    ''' </summary>
    Private ReadOnly _builder As New Builder

    Public Sub New()
        Directory.CreateDirectory(_dir)
        AddHandler _builder.BuilderError, Sub(message) _errors.Add(message)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(_dir, True)
    End Sub

    Private Function FileIn(name As String) As String
        Return Path.Combine(_dir, name)
    End Function

    ''' <summary>
    ''' counter=True makes the column AutoIncrement, which is an Access counter. maxLength is
    ''' applied only when positive, so the default -1 leaves the column's own length.
    ''' </summary>
    Private Shared Function Column(name As String, type As Type, allowNull As Boolean, Optional counter As Boolean = False, Optional maxLength As Integer = -1) As DataColumn
        Dim c As New DataColumn(name, type) With {.AllowDBNull = allowNull, .AutoIncrement = counter}
        If maxLength > 0 Then c.MaxLength = maxLength
        Return c
    End Function

    ''' <summary>The station-data tables as StationManager.CreateStationDB lays them out (trimmed).</summary>
    Private Shared Function StationSchema() As DataSet
        ' The three tables each have an integer counter as primary key.
        Dim ds As New DataSet
        Dim assets = ds.Tables.Add("Assets")
        assets.Columns.Add(Column("AssetID", GetType(Integer), False, True))
        assets.Columns.Add(Column("AssetNumber", GetType(String), False, maxLength:=16))
        assets.Columns.Add(Column("IsCalRequired", GetType(Boolean), False))
        assets.Columns.Add(Column("CalDueDate", GetType(DateTime), True))
        assets.PrimaryKey = {assets.Columns("AssetID")}
        Dim info = ds.Tables.Add("CharDataInfo")
        info.Columns.Add(Column("InfoID", GetType(Integer), False, True))
        info.Columns.Add(Column("AssetID", GetType(Integer), False))
        info.Columns.Add(Column("DateCharacterized", GetType(DateTime), False))
        info.PrimaryKey = {info.Columns("InfoID")}
        Dim data = ds.Tables.Add("CharData")
        data.Columns.Add(Column("CharID", GetType(Integer), False, True))
        data.Columns.Add(Column("InfoID", GetType(Integer), False))
        data.Columns.Add(Column("Frequency", GetType(Double), False))
        data.Columns.Add(Column("Trace", GetType(Byte()), True))
        data.PrimaryKey = {data.Columns("CharID")}
        Return ds
    End Function

    ''' <summary>
    ''' The file name is fixed, so a second call in the same test fails because the file already
    ''' exists.
    ''' </summary>
    Private Function NewStationDb() As String
        Dim file = FileIn("StationData.mdb")
        Assert.True(_builder.CreateAccessDBFromDataset(StationSchema(), file), String.Join(vbCrLf, _errors))
        Return file
    End Function

    <Fact>
    Public Sub CreateAccessDBFromDataset_MakesTablesWithKeysAndCounters()
        Dim trans As New Transaction(NewStationDb())

        Dim names As New DataTable
        ' GetTableNames returns a count. 3 matches the DataSet's tables, so Access system tables
        ' are not counted.
        Assert.Equal(3, trans.GetTableNames(names))
        Dim schema As New DataTable
        ' NULL=NULL is never true in SQL, so no rows come back, only the columns. KeyInfo adds the
        ' primary key and the AutoIncrement flag.
        trans.QueryRecordFromTable(schema, "SELECT * FROM Assets WHERE NULL=NULL", CommandBehavior.KeyInfo)
        Assert.Equal("AssetID", schema.PrimaryKey.Single().ColumnName)
        Assert.True(schema.Columns("AssetID").AutoIncrement)
        Assert.Equal(GetType(Boolean), schema.Columns("IsCalRequired").DataType)
        Assert.Equal(GetType(DateTime), schema.Columns("CalDueDate").DataType)
        ' A second file of the same name is refused.
        Assert.False(_builder.CreateAccessDBFromDataset(StationSchema(), FileIn("StationData.mdb")))
    End Sub

    <Fact>
    Public Sub AddColumnForAccessDBIfDoesNotExist_AddsOnceThenReportsFalse()
        Dim file = NewStationDb()

        ' The first call adds a TEXT(20) column. The second finds it present and returns False
        ' instead of failing.
        Assert.True(_builder.AddColumnForAccessDBIfDoesNotExist(file, "Assets", "CertificateType", "TEXT(20)"))
        Assert.False(_builder.AddColumnForAccessDBIfDoesNotExist(file, "Assets", "CertificateType", "TEXT(20)"))

        Dim columns As DataTable = Nothing
        Dim trans As New Transaction(file)
        trans.GetSchemaForTable(columns, "Assets")
        Dim added = columns.Select("COLUMN_NAME = 'CertificateType'").Single()
        ' The schema row reports the TEXT(20) length as a Long.
        Assert.Equal(20L, added("CHARACTER_MAXIMUM_LENGTH"))
    End Sub

    <Fact>
    Public Sub InsertRecordToTable_SkipsTheCounterAndKeepsEachRowsBlob()
        Dim trans As New Transaction(NewStationDb())
        Dim rows As New DataTable
        ' Loads the empty table with key info, so CharID is known to be the counter.
        trans.QueryRecordFromTable(rows, "SELECT * FROM CharData WHERE NULL=NULL", CommandBehavior.KeyInfo)
        For Each values In {New Object() {1000000000.0, New Byte() {1, 2, 3}}, New Object() {2000000000.0, New Byte() {9, 8}}}
            Dim row = rows.NewRow()
            row("InfoID") = 1
            row("Frequency") = values(0)
            row("Trace") = values(1)
            rows.Rows.Add(row)
        Next

        ' The insert leaves out the CharID counter, so the database numbers the rows 1 and 2 in
        ' insert order, and each row's Trace bytes stay with that row.
        trans.InsertRecordToTable(rows, "CharData")

        Dim stored As New DataTable
        ' QueryRecordFromTable returns the row count, and ordering by Frequency puts the 1E9 row
        ' first.
        Assert.Equal(2, trans.QueryRecordFromTable(stored, "SELECT CharID, Trace FROM CharData ORDER BY Frequency"))
        Assert.Equal(New Byte() {1, 2, 3}, stored.Rows(0)("Trace"))
        Assert.Equal(New Byte() {9, 8}, stored.Rows(1)("Trace"))
        Assert.Equal(2, stored.Rows(1)("CharID"))
    End Sub

    <Fact>
    Public Sub QueryAndUpdate_RunAccessSqlOnTheFile()
        Dim trans As New Transaction(NewStationDb())
        ' ConvertDateToStringNonRegional gives a date text that does not depend on the current
        ' culture, and Access stores it as Date/Time.
        trans.InsertRecordToTable("Assets", "AssetNumber,IsCalRequired,CalDueDate", "'A-1',True,'" & trans.ConvertDateToStringNonRegional(#3/1/2025#) & "'")
        ' B-2 has no CalDueDate, so that field is Null.
        trans.InsertRecordToTable("Assets", "AssetNumber,IsCalRequired", "'B-2',False")
        ' Dates in Access SQL can also be written as literals between # marks.
        trans.InsertRecordToTable("CharDataInfo", "AssetID,DateCharacterized", "1,#12/24/2024 10:30:00#")
        trans.InsertRecordToTable("CharData", "InfoID,Frequency", "1,5E9")

        Dim joined As New DataTable
        ' Access needs the nested joins in parentheses when three tables are joined. 'a-1' matches
        ' 'A-1' because Access compares text without case.
        trans.QueryRecordFromTable(joined, "SELECT CharData.* FROM CharData INNER JOIN (CharDataInfo INNER JOIN Assets ON CharDataInfo.AssetID=Assets.AssetID) ON CharData.InfoID=CharDataInfo.InfoID WHERE AssetNumber='a-1' AND IsCalRequired=True AND DateCharacterized < #1/1/2025#")
        Assert.Equal(5000000000.0, joined.Rows.Cast(Of DataRow).Single()("Frequency"))

        ' Access LIKE uses * as its wildcard. The return value is the number of rows changed, here
        ' only B-2.
        Assert.Equal(1, trans.UpdateRecordInTable("Assets", "IsCalRequired=True", "AssetNumber LIKE 'B*'"))
        Dim due As New DataTable
        ' Both assets now match. Access sorts Null lowest, so descending order puts A-1 and its
        ' date first.
        trans.QueryRecordFromTable(due, "SELECT TOP 1 AssetNumber, CalDueDate FROM Assets WHERE IsCalRequired=True ORDER BY CalDueDate DESC")
        Assert.Equal(#3/1/2025#, due.Rows(0)("CalDueDate"))
    End Sub

    <Fact>
    Public Sub InsertFieldToAccessTableFromAccessSchema_CopiesAColumnDefinitionToAnotherFile()
        Dim source As New Transaction(NewStationDb())
        Dim columns As DataTable = Nothing
        ' GetSchemaForTable fills one row per column with fields such as COLUMN_NAME, IS_NULLABLE
        ' and CHARACTER_MAXIMUM_LENGTH.
        source.GetSchemaForTable(columns, "Assets")
        Dim target = FileIn("Characterization.mdb")
        Dim ds As New DataSet
        ' The target Assets table starts with the counter key only.
        ds.Tables.Add("Assets").Columns.Add(Column("AssetID", GetType(Integer), False, True))
        Assert.True(_builder.CreateAccessDBFromDataset(ds, target))
        Dim trans As New Transaction(target)

        ' Each remaining column row is replayed as a column definition on the target file.
        For Each row As DataRow In columns.Select("COLUMN_NAME <> 'AssetID'")
            trans.InsertFieldToAccessTableFromAccessSchema("Assets", row)
        Next

        Dim copied As DataTable = Nothing
        trans.GetSchemaForTable(copied, "Assets")
        Assert.Equal({"AssetID", "AssetNumber", "CalDueDate", "IsCalRequired"}, copied.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("COLUMN_NAME"))).OrderBy(Function(n) n))
        ' AssetNumber was not nullable in the source, and that rule is copied with the column.
        Assert.False(CBool(copied.Select("COLUMN_NAME = 'AssetNumber'")(0)("IS_NULLABLE")))
    End Sub

    <Fact>
    Public Sub ConvertAccessDatabaseToAccess_CopiesRequiredTablesWithRowsAndOthersEmpty()
        ' These tables are copied with their rows. Measurements is not in the list, so it arrives
        ' empty but keeps its key.
        Dim required = {"Models", "TestGroup", "TestListModifiers", "TestFlow", "TestResultType", "ExtReportDetail", "TestSetup", "TestPoints", "Tests", "Specifications", "ModelSpecsJoin", "TestSetupJoin", "TestPointSet", "ModelSpecsFilter", "ProductStatus", "AssetGroups"}
        Dim ds As New DataSet
        ' Every table gets a counter key named after itself plus a nullable Description.
        For Each name In required.Concat({"Measurements"})
            Dim t = ds.Tables.Add(name)
            t.Columns.Add(Column(name & "ID", GetType(Integer), False, True))
            t.Columns.Add(Column("Description", GetType(String), True, maxLength:=50))
            t.PrimaryKey = {t.Columns(0)}
        Next
        Dim source = FileIn("vnapvs.mdb")
        Assert.True(_builder.CreateAccessDBFromDataset(ds, source))
        Dim src As New Transaction(source)
        src.InsertRecordToTable("Models", "Description", "'VNA'")
        src.InsertRecordToTable("Measurements", "Description", "'result'")

        ' The backup file does not exist yet, so the conversion creates it.
        Assert.True(_builder.ConvertAccessDatabaseToAccess(source, FileIn("Backup.mdb")), String.Join(vbCrLf, _errors))

        Dim copy As New Transaction(FileIn("Backup.mdb"))
        Dim models As New DataTable
        ' The one Models row is copied, and the key survives the copy.
        Assert.Equal(1, copy.QueryRecordFromTable(models, "SELECT * FROM Models", CommandBehavior.KeyInfo))
        Assert.Equal("ModelsID", models.PrimaryKey.Single().ColumnName)
        Dim measurements As New DataTable
        ' Measurements comes over with no rows but with its primary key.
        Assert.Equal(0, copy.QueryRecordFromTable(measurements, "SELECT * FROM Measurements", CommandBehavior.KeyInfo))
        Assert.Equal("MeasurementsID", measurements.PrimaryKey.Single().ColumnName)
    End Sub

    <Fact>
    Public Sub ConvertAccessDatabaseToAccess_KeepsATwoColumnKey()
        ' ModelSpecsJoin is left out of the loop because it gets a two-column key and no counter.
        Dim required = {"Models", "TestGroup", "TestListModifiers", "TestFlow", "TestResultType", "ExtReportDetail", "TestSetup", "TestPoints", "Tests", "Specifications", "TestSetupJoin", "TestPointSet", "ModelSpecsFilter", "ProductStatus", "AssetGroups"}
        Dim ds As New DataSet
        For Each name In required
            ds.Tables.Add(name).Columns.Add(Column(name & "ID", GetType(Integer), False, True))
        Next
        Dim join = ds.Tables.Add("ModelSpecsJoin")
        ' Columns.Add returns the new column, so the key is built inline in column order.
        join.PrimaryKey = {join.Columns.Add("ModelID", GetType(Integer)), join.Columns.Add("SpecsID", GetType(Integer))}
        Dim source = FileIn("vnapvs.mdb")
        Assert.True(_builder.CreateAccessDBFromDataset(ds, source))
        Dim src As New Transaction(source)
        src.InsertRecordToTable("ModelSpecsJoin", "ModelID,SpecsID", "1,1")
        src.InsertRecordToTable("ModelSpecsJoin", "ModelID,SpecsID", "1,2")

        Assert.True(_builder.ConvertAccessDatabaseToAccess(source, FileIn("Backup.mdb")), String.Join(vbCrLf, _errors))

        Dim copied As New DataTable
        ' Both rows arrive, and the key keeps its order, ModelID then SpecsID.
        Assert.Equal(2, New Transaction(FileIn("Backup.mdb")).QueryRecordFromTable(copied, "SELECT * FROM ModelSpecsJoin", CommandBehavior.KeyInfo))
        Assert.Equal({"ModelID", "SpecsID"}, copied.PrimaryKey.Select(Function(c) c.ColumnName))
    End Sub

    <Fact>
    Public Sub BadSqlOrMissingFile_SurfaceAsTheLibrarysExceptions()
        Dim trans As New Transaction(NewStationDb())
        Dim table As New DataTable
        ' SQL errors come out wrapped as TransactionException, and a missing file fails in the
        ' constructor with FileNotFoundException.
        Assert.Throws(Of Transaction.TransactionException)(Sub() trans.QueryRecordFromTable(table, "SELECT * FROM NoSuchTable"))
        Assert.Throws(Of FileNotFoundException)(Function() New Transaction(FileIn("missing.mdb")))
    End Sub
End Class
