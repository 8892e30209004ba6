Imports System.Windows.Forms

''' <summary>
''' The Builder's SQL Server jobs on the stand-in, as an admin tool calls them: databases made from
''' the schema on first use, filled through the library's Transaction, then listed, copied, compared
''' and cleaned by the Builder with the SQL login.
''' </summary>
<Collection("SqlServer stand-in")>
Public Class BuilderJobsTests
    Implements IDisposable

    Private ReadOnly _server As StandInServer
    ''' <summary>
    ''' xUnit builds a new instance of the class for each test, so each test gets its own Builder,
    ''' handler and empty error list.
    ''' </summary>
    Private ReadOnly _builder As New Builder
    ''' <summary>
    ''' Holds each BuilderError message. The assertions pass these messages, joined by line feeds,
    ''' as their failure text, so a job that returns False shows why.
    ''' </summary>
    Private ReadOnly _errors As New List(Of String)
    ''' <summary>
    ''' These are copied from the constants the server was started with, so every Builder call logs
    ''' in with the same SQL login.
    ''' </summary>
    Private ReadOnly _user As String = StandInServer.User
    Private ReadOnly _password As String = StandInServer.Password

    Public Sub New(server As StandInServer)
        _server = server
        ' The handler is attached before any job runs, so messages raised by any Builder call in
        ' the test end up in _errors.
        AddHandler _builder.BuilderError, Sub(message) _errors.Add(message)
    End Sub

    ''' <summary>Closes the status windows the jobs leave open on threads of their own (which keep the run alive).</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' The loop repeats until no status window with a handle is left. A close is only queued,
        ' so it can land after the next check, and a window may also appear late.
        Do
            ' Only windows that have a handle can take BeginInvoke. ToList snapshots OpenForms so
            ' the loop never walks the collection while forms are closing.
            Dim windows = Application.OpenForms.OfType(Of StatusWin)().Where(Function(w) w.IsHandleCreated).ToList()
            If windows.Count = 0 Then Exit Do
            For Each window In windows
                ' Each call runs on the window's own thread, which marks the task done and then
                ' closes the window, in that order.
                window.BeginInvoke(Sub()
                                       window.SetTaskDone()
                                       window.Close()
                                   End Sub)
            Next
            ' The pause gives the window threads time to run the queued calls before OpenForms is
            ' read again.
            Threading.Thread.Sleep(50)
        Loop
    End Sub

    ''' <summary>
    ''' Runs a spec copy job (RefillSQLTables) with its status window held busy until the job ends:
    ''' Mono's X11 driver can hang when the job thread pumps events (its Application.DoEvents) while
    ''' the window scrolls its text on a thread of its own. The window shows the text afterwards.
    ''' </summary>
    Private Shared Function WindowHeld(job As Func(Of Boolean)) As Boolean
        ' The Finally sets this event once the job returns or throws. Setting it both ends the
        ' holder's search and releases any window the holder has blocked.
        Dim done As New Threading.ManualResetEventSlim()
        Dim holder As New Threading.Thread(
            Sub()
                Dim window As StatusWin = Nothing
                ' Polls until a status window with a handle appears or the job has already ended.
                ' If the job finishes first, no window is held and the holder thread simply exits.
                While window Is Nothing AndAlso Not done.IsSet
                    ' Reading OpenForms while another thread adds or removes forms can throw
                    ' InvalidOperationException. The empty Catch lets the loop read again.
                    Try
                        window = Application.OpenForms.OfType(Of StatusWin)().FirstOrDefault(Function(w) w.IsHandleCreated)
                    Catch ex As InvalidOperationException  ' the forms changed while read
                    End Try
                End While
                ' Queues done.Wait onto the window's own message loop. This blocks that thread, so
                ' it handles no messages, scrolling included, until the Finally sets the event.
                ' Updates queued in the meantime then run.
                If window IsNot Nothing Then window.BeginInvoke(Sub() done.Wait())
            End Sub)
        ' The holder starts before the job so it can catch the window the job opens.
        holder.Start()
        Try
            ' Returns the job's result unchanged. An exception still passes out, but only after
            ' done is set in the Finally.
            Return job()
        Finally
            done.Set()
        End Try
    End Function

    ''' <summary>A database name the stand-in has no file for yet: its first login makes it from the schema.</summary>
    Private Shared Function NewName() As String
        ' The "N" format gives 32 hex digits with no hyphens. The first 12, after "Db", make a
        ' 14-character name that no other test uses.
        Return "Db" & Guid.NewGuid().ToString("N").Substring(0, 12)
    End Function

    ''' <summary>
    ''' Reorders the arguments so the database comes first. It returns the new row's ID, or 0 when
    ''' no id column is named (see Insert).
    ''' </summary>
    Private Function Add(db As String, table As String, fields As String, values As String, Optional id As String = Nothing) As Long
        Return _server.Insert(table, fields, values, id, db)
    End Function

    ''' <summary>A timer that answers every modal message box the job shows with the given button; dispose it after the job.</summary>
    Private Shared Function AnswerMessageBoxes(answer As DialogResult) As Timer
        ' A Windows Forms Timer ticks through the message loop of the thread that created it. The
        ' modal loop of a box shown on the test thread keeps pumping those ticks while the box
        ' waits.
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   ' Setting DialogResult on a modal form ends its ShowDialog with
                                   ' that value. Any modal form is answered, not only message
                                   ' boxes. ToList copies OpenForms first because closing the
                                   ' forms changes it.
                                   For Each box In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Modal).ToList()
                                       box.DialogResult = answer
                                   Next
                               End Sub
        timer.Start()
        Return timer
    End Function

    Private Function Rows(db As String, sql As String) As List(Of String)
        ' Flattens each row into its values joined by "|". For example, a row (1, "RF") becomes
        ' "1|RF". A DBNull turns into an empty string and a bit turns into True or False.
        Return _server.Query(sql, db).Rows.Cast(Of DataRow)().Select(Function(r) String.Join("|", r.ItemArray)).ToList()
    End Function

    ''' <summary>
    ''' A new database with two models sharing a test group: MS46A with "Return Loss" (setup, test
    ''' points, report title) and "Insertion Loss", MS46B with "Return Loss", all for production and
    ''' service; withProduct, a product of MS46A with one measurement, its test point results and asset.
    ''' </summary>
    ''' <summary>The database's indexes as GetDatabaseIndexes lists them: primary keys only, or all.</summary>
    Private Function Indexes(db As String, primaryKeyOnly As Boolean) As DataTable
        Dim table As New DataTable
        ' Asserting success here makes a failed listing fail at this point, not later as an empty
        ' table.
        Assert.True(_builder.GetDatabaseIndexes(table, primaryKeyOnly, _server.Source, db, _user, _password))
        Return table
    End Function

    ''' <summary>The database's primary key columns, as "Table|Column".</summary>
    Private Function KeyColumns(db As String) As String()
        ' Keeps the order GetDatabaseIndexes returns. The callers compare whole arrays, so that
        ' order is part of what they check.
        Return Indexes(db, True).Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("TableName")) & "|" & CStr(r("ColumnName"))).ToArray()
    End Function

    ''' <summary>
    ''' Every row goes in through its own Transaction, and each ID is read back as the MAX of its id
    ''' column. The tests below rely on these coming out as 1, 2 and so on in insertion order, for
    ''' example SpecsID=2 is Insertion Loss and ModelID=2 is the second model.
    ''' </summary>
    Private Function Seed(Optional withProduct As Boolean = True) As String
        Dim db = NewName()
        Dim group = Add(db, "TestGroup", "GroupDescription", "'RF'", "GroupID")
        Dim modelA = Add(db, "Models", "ModelDescription", "'MS46A'", "ModelID")
        Dim modelB = Add(db, "Models", "ModelDescription", "'MS46B'", "ModelID")
        Dim specs As New List(Of Long)
        ' specs.Count is read before each Add, so it is 0 for Return Loss and 1 for Insertion
        ' Loss. That gives upper limits of 0 and -10 dB. After the Add it is 1 and then 2, which
        ' become the first model's production and service sequence numbers. The result is the
        ' "Return Loss|0|True|1" and "Insertion Loss|-10|True|2" rows the tests expect.
        For Each test In {"Return Loss", "Insertion Loss"}
            Dim testID = Add(db, "Tests", "Test,Measurement,TestDescription,MeasurementDescription,GroupID,TestListModID,TestFlowID,ResultTypeID",
                             "'" & test & "','Port 1','" & test & "','Port 1'," & group & ",1,1,4", "TestID")
            ' The argument, including -10 * specs.Count, is evaluated before specs.Add runs. The
            ' new spec's ID is then appended.
            specs.Add(Add(db, "Specifications", "TestID,TestSpecUpperLimit,TestSpecLowerLimit,SpecUnits", testID & "," & -10 * specs.Count & ",-40,'dB'", "SpecsID"))
            ' specs.Last is the spec just added, so each test is joined to the first model once,
            ' at sequence specs.Count.
            Add(db, "ModelSpecsJoin", "ModelID,SpecsID,Revision,OptionCode,ProductionTest,ProductionSequence,ServiceTest,ServiceSequence",
                modelA & "," & specs.Last & ",1,'',1," & specs.Count & ",1," & specs.Count)
        Next
        ' The second model is given only the first spec, Return Loss, at sequence 1 for both
        ' stations. That leaves Insertion Loss as the test only the first model has.
        Add(db, "ModelSpecsJoin", "ModelID,SpecsID,Revision,OptionCode,ProductionTest,ProductionSequence,ServiceTest,ServiceSequence", modelB & "," & specs(0) & ",1,'',1,1,1,1")
        ' The TestID is read back from the first spec, so the setup, the test point set and the
        ' report attribute all hang off Return Loss.
        Dim firstTest = _server.Query("SELECT TestID FROM Specifications WHERE SpecsID=" & specs(0), db).Rows(0)(0)
        Dim setup = Add(db, "TestSetup", "SetupDescription,Equipment", "'Connect port 1','Cal kit'", "SetupID")
        Add(db, "TestSetupJoin", "TestID,SetupID,SetupSequence", firstTest & "," & setup & ",1")
        Dim setID = Add(db, "TestPointSet", "TestID", firstTest, "SetID")
        ' Two reported points at sequences 1 and 2 with Parameter1 set to 1e9 and 2e9. The test
        ' copy reads them back as 1000000000 and 2000000000.
        Dim points = {Add(db, "TestPoints", "SetID,TestPointSequence,Reported,Parameter1", setID & ",1,1,1e9", "TestPointID"),
                      Add(db, "TestPoints", "SetID,TestPointSequence,Reported,Parameter1", setID & ",2,1,2e9", "TestPointID")}
        Dim report = Add(db, "ExtReportDetail", "GroupTitle,TestTitle", "'RF','Return Loss'", "ExtReportID")
        ' TestValue holds the report's ID as text. That is what lets the copy test join
        ' TestValue=ExtReportID.
        Add(db, "TestAttributes", "ModelID,TestID,TestKey,TestValue,ReportOptionCode", modelA & "," & firstTest & ",'ExtReportID','" & report & "','Opt2'")
        If Not withProduct Then Return db
        Dim product = Add(db, "Products", "ModelID,SerialNumber,ProductStatus,FWVersion", modelA & ",'SN1',2,'1.0'", "ProductID")
        Add(db, "Manufacturing", "ProductID,FirstPassYield", product & ",1")
        ' Each tuple is (table, value column, id column), and each value is the column name plus "
        ' 1", for example 'Station 1'. The five IDs fill SessionDetail's five columns in this same
        ' order.
        Dim ids = {("StationList", "Station", "StationID"), ("TesterList", "Tester", "TesterID"), ("LibraryDetail", "LibraryVersion", "LibraryID"),
                   ("ProgramDetail", "AMSVersion", "ProgramID"), ("FirmwareDetail", "FirmwareVersion", "FirmwareID")}.
            Select(Function(t) Add(db, t.Item1, t.Item2, "'" & t.Item2 & " 1'", t.Item3)).ToArray()
        Dim session = Add(db, "SessionDetail", "StationID,TesterID,LibraryID,ProgramID,FirmwareID", String.Join(",", ids), "SessionID")
        ' A passed measurement of -21.5 on the first spec, linked to the new session.
        Dim measurement = Add(db, "Measurements", "ProductID,SpecsID,SessionID,DateRevised,Result,Passed,MoreTesting",
                              product & "," & specs(0) & "," & session & ",'2024-05-06T07:08:09',-21.5,1,0", "MeasurementID")
        ' Each of the two points gets a result of -20, giving the two "-20" rows the product copy
        ' checks for.
        For Each point In points
            Add(db, "TestPointResults", "MeasurementID,TestPointID,Result", measurement & "," & point & ",-20")
        Next
        Dim asset = Add(db, "Assets", "AssetNumber,AssetDescription", "'A100','Cal kit'", "AssetID")
        Add(db, "MeasurementAssetJoin", "MeasurementID,AssetID", measurement & "," & asset)
        Return db
    End Function

    ''' <summary>
    ''' {0} takes a ModelDescription. The query yields
    ''' "Test|UpperLimit|ProductionTest|ProductionSequence" rows ordered by production sequence and
    ''' then by test name.
    ''' </summary>
    Private Const SpecsOfModel As String = "SELECT Test, TestSpecUpperLimit, ProductionTest, ProductionSequence FROM Models " &
        "INNER JOIN ModelSpecsJoin ON Models.ModelID=ModelSpecsJoin.ModelID INNER JOIN Specifications ON ModelSpecsJoin.SpecsID=Specifications.SpecsID " &
        "INNER JOIN Tests ON Specifications.TestID=Tests.TestID WHERE ModelDescription='{0}' ORDER BY ProductionSequence, Test"

    <Fact>
    Public Sub GetDatabaseList_ListsTheDatabasesOfTheServer()
        ' Seeding makes sure the new database exists on the server, since its first login creates
        ' it.
        Dim db = Seed(withProduct:=False)

        Dim databases As New DataTable
        Assert.True(_builder.GetDatabaseList(_server.Source, databases, _user, _password))

        Dim names = databases.Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("name"))).ToList()
        Assert.Contains(db, names)
        ' The expected list holds user databases only, with master left out.
        Assert.DoesNotContain("master", names)
    End Sub

    <Fact>
    Public Sub DropAllUserTablesSQL_LeavesAnEmptyDatabase()
        Dim db = Seed(withProduct:=False)

        Assert.True(_builder.DropAllUserTablesSQL(_server.Source, db, _user, _password))

        ' After the drop, GetNumberOfUserTables is expected to return False, which stands for no
        ' user tables being left.
        Assert.False(_builder.GetNumberOfUserTables(_server.Source, db, _user, _password))
    End Sub

    <Fact>
    Public Sub CreateSQLDBFromDataset_CreatesTheTablesWithTheirKeysAndTypes()
        Dim source = Seed(withProduct:=False)
        Dim schema As New DataSet
        For Each table In {"Tests", "ModelSpecsJoin", "TestSetup"}
            Dim t As New DataTable(table)
            ' WHERE NULL=NULL matches no rows, so only the columns arrive. KeyInfo adds the
            ' primary key and column details to the DataTable.
            _server.NewTransaction(source).QueryRecordFromTable(t, "SELECT * FROM [" & table & "] WHERE NULL=NULL", CommandBehavior.KeyInfo)
            schema.Tables.Add(t)
        Next
        ' two tables of the DataSet's own, joined by a relation
        Dim fixtures = schema.Tables.Add("LbFixtures"), parts = schema.Tables.Add("LbFixtureParts")
        fixtures.PrimaryKey = {fixtures.Columns.Add("FixtureID", GetType(Integer))}
        fixtures.Columns.Add("Label", GetType(String)).MaxLength = 50
        fixtures.Columns.Add("Loss", GetType(Double))
        fixtures.Columns.Add("Active", GetType(Boolean))
        fixtures.Columns.Add("Since", GetType(Date))
        parts.PrimaryKey = {parts.Columns.Add("PartID", GetType(Integer))}
        parts.Columns.Add("FixtureID", GetType(Integer))
        parts.Columns.Add("PartName", GetType(String)).MaxLength = 50
        ' Links parent FixtureID to child FixtureID. The sp_fkeys check below expects this
        ' relation to become a foreign key.
        schema.Relations.Add(fixtures.Columns("FixtureID"), parts.Columns("FixtureID"))
        ' The source's primary keys are passed to the create call and cover the three tables read
        ' from the source.
        Dim keys = Indexes(source, True)
        Dim dest = NewName()
        ' On a new name the first login creates the database from the schema. Dropping every user
        ' table then lets the create start from nothing.
        Assert.True(_builder.DropAllUserTablesSQL(_server.Source, dest, _user, _password))

        Assert.True(_builder.CreateSQLDBFromDataset(schema, _server.Source, dest, _user, _password, keys), String.Join(vbLf, _errors))

        ' A 9000-character Stimulas value is longer than a sized varchar can hold, so the insert
        ' shows how wide the column was created.
        Dim testID = Add(dest, "Tests", "Test,Stimulas", "'Return Loss','" & New String("x"c, 9000) & "'", "TestID")
        ' The text 'True' is inserted and read back as True, showing ProductionTest was created as
        ' a bit column.
        Add(dest, "ModelSpecsJoin", "ModelID,SpecsID,ProductionTest", "1," & testID & ",'True'")
        Assert.Equal({"1|" & testID & "|True"}, Rows(dest, "SELECT ModelID, SpecsID, ProductionTest FROM ModelSpecsJoin"))
        ' Both key columns of ModelSpecsJoin are expected, along with one key column for each
        ' other table, in the listing's order.
        Assert.Equal({"LbFixtureParts|PartID", "LbFixtures|FixtureID", "ModelSpecsJoin|ModelID", "ModelSpecsJoin|SpecsID", "Tests|TestID", "TestSetup|SetupID"}, KeyColumns(dest))
        Add(dest, "LbFixtures", "FixtureID,Label,Loss,Active,Since", "1,'Port 1 cable',0.5,'True','2024-05-06'")
        Add(dest, "LbFixtureParts", "PartID,FixtureID,PartName", "1,1,'Adapter'")
        Assert.Equal({"Port 1 cable|0.5|True|Adapter"}, Rows(dest, "SELECT Label, Loss, Active, PartName FROM LbFixtures INNER JOIN LbFixtureParts ON LbFixtures.FixtureID=LbFixtureParts.FixtureID"))
        ' sp_fkeys on the parent lists the child table's FixtureID as referencing it, which shows
        ' the DataSet relation became a foreign key.
        Assert.Equal({"LbFixtureParts|FixtureID"}, _server.Query("exec sp_fkeys [LbFixtures]", dest).Rows.Cast(Of DataRow)().Select(Function(r) r("FKTABLE_NAME") & "|" & r("FKCOLUMN_NAME")).ToArray())
        ' Dropping again checks that the new tables, the related pair included, can be removed.
        Assert.True(_builder.DropAllUserTablesSQL(_server.Source, dest, _user, _password))
        Assert.False(_builder.GetNumberOfUserTables(_server.Source, dest, _user, _password))
    End Sub

    <Fact>
    Public Sub GetDatabaseIndexes_ListsEachKeyColumnInOrder()
        ' Nothing is inserted, so the first login made by Indexes creates the database and only
        ' the schema's own indexes are listed.
        Dim db = NewName()

        ' The filter keeps the join table's rows, and sorting by key_ordinal puts its composite
        ' key columns in key order.
        Dim join = Indexes(db, False).Select("TableName='ModelSpecsJoin'", "key_ordinal")
        Assert.Equal({"ModelID", "SpecsID"}, join.Select(Function(r) CStr(r("ColumnName"))).ToArray())
        Assert.True(CBool(join(0)("is_primary_key")))
        Assert.Equal("CLUSTERED", join(0)("type_desc"))
        Assert.Equal("PK_ModelSpecsJoin", join(0)("IndexName"))
    End Sub

    <Fact>
    Public Sub GetIndexCountByTable_CountsTheIndexesOfEachTable()
        Dim db = NewName()
        ' Tests gets a second index, so it counts its primary key plus this one, 2, while Models
        ' stays at 1.
        _server.NewTransaction(db).RunInTransaction(New List(Of String) From {"CREATE NONCLUSTERED INDEX [IX_Tests_Test] ON [Tests] ( [Test] ASC )"})

        Dim counts As New DataTable
        Assert.True(_builder.GetIndexCountByTable(counts, _server.Source, db, _user, _password))

        Assert.Equal(2, CInt(counts.Select("TableName='Tests'")(0)("IndexCount")))
        Assert.Equal(1, CInt(counts.Select("TableName='Models'")(0)("IndexCount")))
    End Sub

    <Fact>
    Public Sub CopyIndexes_FindsTheDestinationHoldsTheSourcesIndexes()
        Dim source = NewName()
        Dim dest = NewName()
        For Each db In {source, dest}
            ' Both databases get the same index beforehand, so CopyIndexes finds nothing missing
            ' and must still report True.
            _server.NewTransaction(db).RunInTransaction(New List(Of String) From {"CREATE NONCLUSTERED INDEX [IX_Tests_Test] ON [Tests] ( [Test] ASC )"})
        Next

        Assert.True(_builder.CopyIndexes(_server.Source, source, _server.Source, dest, _user, _password), String.Join(vbLf, _errors))
    End Sub

    <Fact>
    Public Sub CopyIndexes_AddsTheSourcesIndexToATableThatHasNone()
        Dim source = NewName()
        Dim dest = NewName()
        For Each db In {source, dest}
            _server.NewTransaction(db).RunInTransaction(New List(Of String) From {"CREATE TABLE [LbNotes] ([Note] varchar(50))"})
        Next
        ' Only the source gets the index. LbNotes has no key, so the destination's copy starts
        ' with no index at all.
        _server.NewTransaction(source).RunInTransaction(New List(Of String) From {"CREATE NONCLUSTERED INDEX [IX_LbNotes_Note] ON [LbNotes] ( [Note] ASC )"})

        Assert.True(_builder.CopyIndexes(_server.Source, source, _server.Source, dest, _user, _password), String.Join(vbLf, _errors))

        Assert.Equal("IX_LbNotes_Note", Indexes(dest, False).Select("TableName='LbNotes'").Single()("IndexName"))
    End Sub

    <Fact>
    Public Sub CopyIndexes_KeepsAUniqueIndexUnique()
        Dim source = NewName()
        Dim dest = NewName()
        ' Only the source gets the unique index, so the copy has to carry is_unique over.
        _server.NewTransaction(source).RunInTransaction(New List(Of String) From {"CREATE UNIQUE NONCLUSTERED INDEX [IX_Models_ModelDescription] ON [Models] ( [ModelDescription] ASC )"})

        Assert.True(_builder.CopyIndexes(_server.Source, source, _server.Source, dest, _user, _password), String.Join(vbLf, _errors))

        Assert.True(CBool(Indexes(dest, False).Select("IndexName='IX_Models_ModelDescription'").Single()("is_unique")))
    End Sub

    <Fact>
    Public Sub AddNonPrimaryIndexes_AddsTheSourcesIndexesToTheDestination()
        Dim source = NewName()
        Dim dest = NewName()
        _server.NewTransaction(source).RunInTransaction(New List(Of String) From {"CREATE NONCLUSTERED INDEX [IX_Tests_Test] ON [Tests] ( [Test] ASC )"})

        ' The source's full index list is passed in, primary keys included. The check then expects
        ' exactly one non-primary index in the destination.
        _builder.AddNonPrimaryIndexes(Indexes(source, False), _server.Source, dest, _user, _password)

        Assert.Equal("Tests|IX_Tests_Test", Indexes(dest, False).Select("is_primary_key=0").Select(Function(r) r("TableName") & "|" & r("IndexName")).Single())
    End Sub

    <Fact>
    Public Sub CreateSQLDatabaseFromAnotherSQL_CopiesTheSchemaWithTheCallersLogin()
        Dim source = Seed(withProduct:=False)
        Dim dest = NewName()
        Assert.True(_builder.DropAllUserTablesSQL(_server.Source, dest, _user, _password))

        Assert.True(_builder.CreateSQLDatabaseFromAnotherSQL(_server.Source, source, _server.Source, dest, _user, _password), String.Join(vbLf, _errors))

        ' Both databases must have the same primary key columns, in the same order.
        Assert.Equal(KeyColumns(source), KeyColumns(dest))
    End Sub

    <Fact>
    Public Sub CopySQLSpecificationsToSQL_ReplacesTheSpecificationTables()
        Dim source = Seed()
        Dim dest = NewName()
        ' The destination holds an old model that the copy has to remove.
        Add(dest, "Models", "ModelDescription", "'Old model'")

        Assert.True(WindowHeld(Function() _builder.CopySQLSpecificationsToSQL(_server.Source, source, _server.Source, dest, _user, _password, allTests:=True)), String.Join(vbLf, _errors))

        Assert.Equal(Rows(source, String.Format(SpecsOfModel, "MS46A")), Rows(dest, String.Format(SpecsOfModel, "MS46A")))
        Assert.Equal({"MS46A", "MS46B"}, Rows(dest, "SELECT ModelDescription FROM Models ORDER BY ModelID"))
        ' The source has a product, yet Products is empty here: the spec copy takes no product
        ' data.
        Assert.Empty(Rows(dest, "SELECT * FROM Products"))
    End Sub

    <Fact>
    Public Sub CopySQLSpecificationsToSQL_ClearsATrackingTableWhoseNameHasASpace()
        ' The source name starts with WIP_Tracking. Each database gets a one-row table whose name
        ' contains a space.
        Dim source = "WIP_Tracking" & NewName()
        Dim dest = NewName()
        For Each db In {source, dest}
            Assert.True(_server.NewTransaction(db).RunInTransaction(New List(Of String) From {"CREATE TABLE [Board History] (BoardID int)", "INSERT INTO [Board History] VALUES (1)"}))
        Next

        Assert.True(WindowHeld(Function() _builder.CopySQLSpecificationsToSQL(_server.Source, source, _server.Source, dest, _user, _password, clearMeasurements:=True, allTests:=True)), String.Join(vbLf, _errors))

        Assert.Empty(Rows(dest, "SELECT * FROM [Board History]"))
    End Sub

    <Fact>
    Public Sub CopySQLSpecificationsForTables_ReplacesTheListedTables()
        Dim source = Seed(withProduct:=False)
        Dim dest = NewName()
        Add(dest, "Models", "ModelDescription", "'Old model'")

        ' The table list is a quoted, comma-separated SQL list. Only Models and TestGroup are
        ' replaced, so Tests in the new database stays empty.
        Assert.True(WindowHeld(Function() _builder.CopySQLSpecificationsForTables(_server.Source, source, _server.Source, dest, "'Models','TestGroup'", _user, _password)), String.Join(vbLf, _errors))

        Assert.Equal(Rows(source, "SELECT * FROM Models"), Rows(dest, "SELECT * FROM Models"))
        Assert.Equal({"1|RF"}, Rows(dest, "SELECT * FROM TestGroup"))
        Assert.Empty(Rows(dest, "SELECT * FROM Tests"))
    End Sub

    <Fact>
    Public Sub CopySQLSpecificationsForTables_KeepsTheDatesOnADayFirstPC()
        Dim source = Seed(withProduct:=False)
        Dim dest = NewName()
        ' 2024-05-06 has a day and a month that are both 12 or under. If the day and month were
        ' swapped, the value would still parse, just as a different date, so a mismatch would
        ' show.
        _server.NewTransaction(source).UpdateRecordInTable("ModelSpecsJoin", "DateEffective='2024-05-06T07:08:09'", "ModelID=2")
        Dim culture = Threading.Thread.CurrentThread.CurrentCulture
        ' The culture is set on the test thread and restored in the Finally, so later tests on
        ' that thread are unaffected.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-GB")
        Try
            Assert.True(WindowHeld(Function() _builder.CopySQLSpecificationsForTables(_server.Source, source, _server.Source, dest, "'ModelSpecsJoin'", _user, _password)), String.Join(vbLf, _errors))
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try

        Assert.Equal(Rows(source, "SELECT DateEffective FROM ModelSpecsJoin WHERE ModelID=2"), Rows(dest, "SELECT DateEffective FROM ModelSpecsJoin WHERE ModelID=2"))
    End Sub

    <Fact>
    Public Sub UpdateSpecsFromAnotherSQL_UpdatesChangedRowsAndAddsNewOnes()
        Dim source = Seed(withProduct:=False)
        Dim dest = Seed(withProduct:=False)
        ' The source raises the first spec's limit to -5 and gains a third model. Otherwise it is
        ' the same seed as the destination.
        _server.NewTransaction(source).UpdateRecordInTable("Specifications", "TestSpecUpperLimit=-5", "SpecsID=1")
        Add(source, "Models", "ModelDescription", "'MS46C'")

        Assert.True(WindowHeld(Function() _builder.UpdateSpecsFromAnotherSQL(_server.Source, source, _server.Source, dest, False, _user, _password)), String.Join(vbLf, _errors))

        Assert.Equal(Rows(source, "SELECT * FROM Specifications"), Rows(dest, "SELECT * FROM Specifications"))
        Assert.Equal({"MS46A", "MS46B", "MS46C"}, Rows(dest, "SELECT ModelDescription FROM Models ORDER BY ModelID"))
    End Sub

    <Fact>
    Public Sub CopyProductFromSQLToSQL_CopiesTheProductWithItsMeasurements()
        Dim source = Seed()
        Dim dest = Seed(withProduct:=False)

        ' Copies serial SN1 of the first model into the destination as SN2 under the second model.
        Assert.True(_builder.CopyProductFromSQLToSQL(_server.Source, source, _server.Source, dest, "MS46A", "SN1", Adapter.ProductStatus.Production, "MS46B", "SN2", _user, _password),
                    String.Join(vbLf, _errors))

        Dim product = "SELECT ModelDescription, SerialNumber, FirstPassYield, Result, Station, AssetNumber FROM Products INNER JOIN Models ON Products.ModelID=Models.ModelID " &
            "INNER JOIN Manufacturing ON Manufacturing.ProductID=Products.ProductID INNER JOIN Measurements ON Measurements.ProductID=Products.ProductID " &
            "INNER JOIN SessionDetail ON SessionDetail.SessionID=Measurements.SessionID INNER JOIN StationList ON StationList.StationID=SessionDetail.StationID " &
            "INNER JOIN MeasurementAssetJoin ON MeasurementAssetJoin.MeasurementID=Measurements.MeasurementID INNER JOIN Assets ON Assets.AssetID=MeasurementAssetJoin.AssetID"
        ' FirstPassYield 1 reads as True. The station and asset only arrive through the session
        ' and asset joins, so those rows were copied and relinked.
        Assert.Equal({"MS46B|SN2|True|-21.5|Station 1|A100"}, Rows(dest, product))
        Assert.Equal({"-20", "-20"}, Rows(dest, "SELECT Result FROM TestPointResults"))
    End Sub

    <Fact>
    Public Sub CopyTestsSQLToSQL_CopiesTheModelsTestsIntoAnotherDatabase()
        Dim source = Seed(withProduct:=False)
        Dim dest = NewName()

        ' The list holds "1" and "2", which match both seeded tests: their TestIDs and SpecsIDs
        ' are each 1 and 2.
        Assert.True(_builder.CopyTestsSQLToSQL(_server.Source, source, _server.Source, dest, "MS46A", "MS46C", New List(Of String) From {"1", "2"},
                                               Adapter.StationType.Production, False, _user, _password), String.Join(vbLf, _errors))

        ' The new model name did not exist in the fresh database, so it comes from the copy, with
        ' both tests in the source's order.
        Assert.Equal({"Return Loss|0|True|1", "Insertion Loss|-10|True|2"}, Rows(dest, String.Format(SpecsOfModel, "MS46C")))
        Assert.Equal({"Connect port 1|1"}, Rows(dest, "SELECT SetupDescription, SetupSequence FROM TestSetup INNER JOIN TestSetupJoin ON TestSetup.SetupID=TestSetupJoin.SetupID"))
        Assert.Equal({"1000000000", "2000000000"}, Rows(dest, "SELECT Parameter1 FROM TestPoints ORDER BY TestPointSequence"))
        Assert.Equal({"Return Loss"}, Rows(dest, "SELECT TestTitle FROM ExtReportDetail INNER JOIN TestAttributes ON TestValue=ExtReportID"))
    End Sub

    <Fact>
    Public Sub FixTestSequenceSQLToSQL_GivesTheDestinationTheSourcesOrder()
        Dim source = Seed(withProduct:=False)
        Dim dest = Seed(withProduct:=False)
        ' 3-ProductionSequence turns 1 into 2 and 2 into 1, reversing the first model's order in
        ' the destination.
        _server.NewTransaction(dest).UpdateRecordInTable("ModelSpecsJoin", "ProductionSequence=3-ProductionSequence", "ModelID=1")

        Assert.True(_builder.FixTestSequenceSQLToSQL(_server.Source, source, _server.Source, dest, "MS46A", "MS46A", True, False, False, False, _user, _password),
                    String.Join(vbLf, _errors))

        Assert.Equal(Rows(source, String.Format(SpecsOfModel, "MS46A")), Rows(dest, String.Format(SpecsOfModel, "MS46A")))
    End Sub

    <Fact>
    Public Sub FixTestSequenceSQLToSQL_KeepsTheOrderWhenTheSourceHasNoTestsForTheStation()
        Dim db = Seed(withProduct:=False)
        ' The second model has only Return Loss, so clearing its ProductionTest leaves that source
        ' model with no production tests at all.
        _server.NewTransaction(db).UpdateRecordInTable("ModelSpecsJoin", "ProductionTest=0", "ModelID=2")

        Assert.True(_builder.FixTestSequenceSQLToSQL(_server.Source, db, _server.Source, db, "MS46B", "MS46A", True, False, False, False, _user, _password),
                    String.Join(vbLf, _errors))

        Assert.Equal({"Return Loss|0|True|1", "Insertion Loss|-10|True|2"}, Rows(db, String.Format(SpecsOfModel, "MS46A")))
    End Sub

    <Fact>
    Public Sub MergeTestsSQLToSQL_CopiesUnmatchedTestsIntoAFreshModel()
        Dim source = Seed(withProduct:=False)
        Dim dest = Seed(withProduct:=False)
        ' The new model has no specs, so both source tests are unmatched and must be copied in.
        Add(dest, "Models", "ModelDescription", "'MS46C'")
        Dim failed As DataTable = Nothing

        Assert.True(_builder.MergeTestsSQLToSQL(_server.Source, source, _server.Source, dest, "MS46A", "MS46C", New List(Of String),
                                                {"TestSpecUpperLimit"}, New List(Of String), {"TestDescription", "MeasurementDescription"},
                                                True, False, False, False, "", True, True, False, failed, _user, _password), String.Join(vbLf, _errors))

        Assert.Equal({"Return Loss|0|True|1", "Insertion Loss|-10|True|2"}, Rows(dest, String.Format(SpecsOfModel, "MS46C")))
        ' failed is filled by the call and must come back with no rows.
        Assert.Empty(failed.Rows)
    End Sub

    <Fact>
    Public Sub GetDatabaseDiffs_ListsTheTestsOnlyOneModelHas()
        Dim source = Seed(withProduct:=False)
        Dim dest = Seed(withProduct:=False)
        Dim toCopy As New DataTable, toMove As New DataTable

        _builder.GetDatabaseDiffs(_server.Source, source, dest, "MS46A", "MS46B", toCopy, toMove, _user, _password)

        ' Insertion Loss is the one test only the first model has. The empty field between "Port
        ' 1" and the flags is a DBNull.
        Assert.Equal({"RF|Insertion Loss|Port 1||True|True|2"}, toCopy.Rows.Cast(Of DataRow)().Select(Function(r) String.Join("|", r.ItemArray)).ToArray())
        Assert.Empty(toMove.Rows)
    End Sub

    <Fact>
    Public Sub MoveToNonTested_ClearsTheStationFlagsOfTheSpecs()
        Dim db = Seed(withProduct:=False)
        ' Holds spec 2's row for the first model. Afterwards only that spec has its flags cleared,
        ' and spec 1 keeps True.
        Dim specs = _server.Query("SELECT SpecsID, ServiceTest, ProductionTest FROM ModelSpecsJoin WHERE ModelID=1 AND SpecsID=2", db)

        _builder.MoveToNonTested(_server.Source, db, "MS46A", specs, _user, _password)

        Assert.Equal({"1|True|True", "2|False|False"}, Rows(db, "SELECT SpecsID, ProductionTest, ServiceTest FROM ModelSpecsJoin WHERE ModelID=1 ORDER BY SpecsID"))
    End Sub

    <Fact>
    Public Sub CleanUpNonTested_DeletesTheUntestedSpecsAndLogsThem()
        Dim db = Seed(withProduct:=False)
        ' Only the first model uses spec 2, so Insertion Loss is left untested at both stations
        ' and is what the cleanup deletes.
        _server.NewTransaction(db).UpdateRecordInTable("ModelSpecsJoin", "ProductionTest=0, ServiceTest=0", "SpecsID=2")
        Dim log = Path.GetTempFileName()
        ' Answers the job's confirmations with Yes. The timer is disposed afterwards so it cannot
        ' answer boxes in later tests.
        Dim answer = AnswerMessageBoxes(DialogResult.Yes)

        Assert.True(_builder.CleanUpNonTested(_server.Source, db, "MS46A", log, _user, _password))

        answer.Dispose()
        Assert.Equal({"Return Loss"}, Rows(db, "SELECT Test FROM Tests"))
        ' The double space is part of the text the log is expected to hold.
        Assert.Contains("INSERT INTO  Specifications", File.ReadAllText(log))
        File.Delete(log)
    End Sub

    <Fact>
    Public Sub ReSequenceTestsAsInATE_FailsWhenServiceTestsLackTheirType()
        Dim db = Seed(withProduct:=False)
        ' Dismisses the failure message with OK. The call goes straight to a Transaction, not
        ' through the Builder.
        Dim answer = AnswerMessageBoxes(DialogResult.OK)

        Assert.False(_server.NewTransaction(db).ReSequenceTestsAsInATE("MS46A", Adapter.StationType.Service))

        answer.Dispose()
    End Sub

    <Fact>
    Public Sub MergeTestsSQLToSQL_UpdatesAnEditedTestThatHasNoServiceGroup()
        Dim source = Seed(withProduct:=False)
        Dim dest = Seed(withProduct:=False)
        ' The source's first test gets a MethodName, and MethodName is among the fields the merge
        ' updates.
        _server.NewTransaction(source).UpdateRecordInTable("Tests", "MethodName='ReturnLoss'", "TestID=1")
        Dim failed As DataTable = Nothing

        Assert.True(_builder.MergeTestsSQLToSQL(_server.Source, source, _server.Source, dest, "MS46A", "MS46A", New List(Of String) From {"1"},
                                                {"TestSpecUpperLimit"}, {"MethodName"}, {"TestDescription", "MeasurementDescription"},
                                                True, False, False, False, "", True, False, False, failed, _user, _password), String.Join(vbLf, _errors))

        Assert.Equal({"ReturnLoss"}, Rows(dest, "SELECT MethodName FROM Tests WHERE TestID=1"))
    End Sub
End Class
