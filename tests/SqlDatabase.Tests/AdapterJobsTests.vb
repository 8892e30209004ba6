''' <summary>
''' The Adapter's jobs on a SQL Server database (the stand-in), through the Adapter as the
''' program builds it.
''' </summary>
<Collection("SqlServer stand-in")>
Public Class AdapterJobsTests

    ''' <summary>
    ''' The server comes from the xUnit collection fixture and is shared by every test in the
    ''' collection. Tests therefore create their own uniquely named rows instead of clearing tables.
    ''' </summary>
    Private ReadOnly _server As StandInServer
    Private ReadOnly _adapter As Adapter
    ''' <summary>
    ''' Every AdapterError message is collected here and joined into assertion messages, so a failed
    ''' call shows the server's text.
    ''' </summary>
    Private ReadOnly _errors As New List(Of String)

    Public Sub New(server As StandInServer)
        _server = server
        ' xUnit builds a new class instance for each test, so each test gets its own Adapter and
        ' its own error list.
        _adapter = server.NewAdapter()
        AddHandler _adapter.AdapterError, Sub(message) _errors.Add(message)
    End Sub

    Private Shared Function Unique(prefix As String) As String
        ' The prefix is followed by eight hex digits of a new Guid, as in MS46-1a2b3c4d. Names
        ' then don't collide between tests or between runs against the same database.
        Return prefix & "-" & Guid.NewGuid().ToString("N").Substring(0, 8)
    End Function

    Private Function NewModel() As (Name As String, ID As Long)
        Dim name = Unique("MS46")
        ' The description is quoted by hand for the SQL text. The value returned for ModelID
        ' becomes the tuple's ID.
        Return (name, _server.Insert("Models", "ModelDescription", "'" & name & "'", "ModelID"))
    End Function

    ''' <summary>A test with a spec joined to the model for production at the given sequence.</summary>
    Private Function NewSpec(modelID As Long, test As String, sequence As Integer, Optional production As Boolean = True) As Long
        ' Each spec gets its own TestGroup row, all described as Group, which is the group name
        ' the options queries later filter on.
        Dim groupID = _server.Insert("TestGroup", "GroupDescription", "'Group'", "GroupID")
        Dim testID = _server.Insert("Tests", "Test,Measurement,GroupID,TestListModID,TestFlowID,ResultTypeID",
                                    "'" & test & "','Return Loss'," & groupID & ",1,1,2", "TestID")
        ' The limits are -10 upper and -40 lower, in dB. The sequence test reads back -10 as
        ' TestSpecUpperLimit.
        Dim specsID = _server.Insert("Specifications", "TestID,TestSpecUpperLimit,TestSpecLowerLimit,SpecUnits",
                                     testID & ",-10,-40,'dB'", "SpecsID")
        ' ProductionTest is stored as the text 'True' or 'False'. The sequence value sets the
        ' order in which the station's tests come back.
        _server.Insert("ModelSpecsJoin", "ModelID,SpecsID,Revision,ProductionTest,ProductionSequence",
                       modelID & "," & specsID & ",1," & If(production, "'True'", "'False'") & "," & sequence)
        Return specsID
    End Function

    Private Function NewProduct(modelID As Long, serial As String) As Long
        Dim products As New DataTable
        ' The schema call yields an empty table with the Products columns, so the new row carries
        ' every column AddProducts reads.
        Assert.True(_adapter.GetTableColumnSchema(products, "Products"))
        Dim row = products.NewRow()
        row("ModelID") = modelID
        row("SerialNumber") = serial
        row("FWVersion") = "1.0.0"
        row("FirstPassYield") = True
        row("ProductStatus") = Adapter.ProductStatus.Production
        products.Rows.Add(row)
        Assert.True(_adapter.AddProducts(products), String.Join(vbLf, _errors))
        Dim productID As Long
        ' AddProducts reports only success, so the new key is read back by serial and model.
        Assert.True(_adapter.GetProductID(productID, serial, modelID))
        Return productID
    End Function

    <Fact>
    Public Sub GetProductModels_ListsTheModelsByDescription()
        Dim model = NewModel()

        Dim table As New DataTable
        Assert.True(_adapter.GetProductModels(table))

        Assert.Contains(table.Rows.Cast(Of DataRow)(), Function(r) CStr(r("ModelDescription")) = model.Name AndAlso CLng(r("ModelID")) = model.ID)
        Dim id As Long
        Assert.True(_adapter.GetModelID(id, model.Name.ToLowerInvariant()))   ' SQL Server compares text without case
        Assert.Equal(model.ID, id)
    End Sub

    <Fact>
    Public Sub AddProducts_SavesTheProductAndItsManufacturingRecordOnce()
        Dim model = NewModel()
        Dim productID = NewProduct(model.ID, "SN1001")

        Assert.True(productID > 0)
        ' There must be exactly one Manufacturing row per product, holding the FirstPassYield
        ' value given on the product.
        Dim manufacturing = _server.Query("SELECT FirstPassYield FROM Manufacturing WHERE ProductID=" & productID)
        Assert.Equal(1, manufacturing.Rows.Count)
        Assert.Equal(True, manufacturing.Rows(0)(0))

        ' Saving the same serial again finds the product and adds nothing.
        Assert.Equal(productID, NewProduct(model.ID, "SN1001"))
    End Sub

    <Fact>
    Public Sub AddCalibration_OpensOneCalibrationPerProduct()
        Dim model = NewModel()
        Dim calibration As New DataTable
        Assert.True(_adapter.GetTableColumnSchema(calibration, "Calibrations"))
        Dim row = calibration.NewRow()
        ' Column names come from the names of the Calibration enum members, so an enum member and
        ' its column must be renamed together.
        row(Adapter.Calibration.ModelID.ToString()) = model.ID
        row(Adapter.Calibration.SerialNumber.ToString()) = "SN2001"
        ' The apostrophe checks that the text reaches the database intact instead of ending a
        ' quoted SQL string.
        row(Adapter.Calibration.Customer.ToString()) = "O'Brien Labs"
        row(Adapter.Calibration.CalStatus.ToString()) = Adapter.CalibrationStatus.PreCal
        ' A value with hours and minutes checks that the whole timestamp survives the round trip,
        ' not just the day.
        row(Adapter.Calibration.CalDate.ToString()) = New Date(2024, 3, 1, 10, 30, 0)
        calibration.Rows.Add(row)

        Assert.True(_adapter.AddCalibration(calibration), String.Join(vbLf, _errors))

        Dim calibrationID As Long
        ' The calibration just added is still open, so it is the one found by serial and model.
        Assert.True(_adapter.GetActiveCalibrationID(calibrationID, "SN2001", model.ID))
        Assert.True(calibrationID > 0)
        Dim info As New DataTable
        Assert.True(_adapter.GetCalibrationInformation(info, calibrationID))
        Assert.Equal("O'Brien Labs", info.Rows(0)("Customer"))
        Assert.Equal(New Date(2024, 3, 1, 10, 30, 0), info.Rows(0)("CalDate"))
        ' An open calibration for the product refuses a second one.
        Assert.False(_adapter.AddCalibration(calibration))
    End Sub

    <Fact>
    Public Sub GetAllProductTestSpecifications_ReturnsTheStationsTestsInSequence()
        Dim model = NewModel()
        ' The specs are created in reverse order, so the row order of the result can only come
        ' from the sequence, not from insertion order.
        Dim second = NewSpec(model.ID, "Second", 2)
        Dim first = NewSpec(model.ID, "First", 1)
        ' This test is not marked for production, so the Production station query must leave it
        ' out.
        NewSpec(model.ID, "NotOnThisStation", 3, production:=False)

        Dim table As New DataTable
        Assert.True(_adapter.GetAllProductTestSpecifications(table, model.Name, Adapter.StationType.Production, "", "*", True),
                    String.Join(vbLf, _errors))

        ' Exactly two rows come back, First then Second: sequence 1 before 2, and the
        ' non-production test dropped.
        Assert.Equal({"First", "Second"}, table.Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("Test"))).ToArray())
        Assert.Equal(first, CLng(table.Rows(0)("SpecsID")))
        Assert.Equal(-10.0, CDbl(table.Rows(0)("TestSpecUpperLimit")))
        ' The report-titles variant with its default fields, which hold no TestID.
        Dim titled As New DataTable
        Assert.True(_adapter.GetAllProductTestSpecificationsWithReportTitles(titled, model.Name, Adapter.StationType.Production),
                    String.Join(vbLf, _errors))
        Assert.Equal({"First", "Second"}, titled.Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("Test"))).ToArray())
    End Sub

    <Fact>
    Public Sub AddMeasurements_SavesAResultThatReadsBackAsTheLatest()
        Dim model = NewModel()
        Dim specsID = NewSpec(model.ID, "Return Loss Port 1", 1)
        Dim productID = NewProduct(model.ID, "SN3001")
        ' The bytes span both ends of the range, so the blob must round-trip byte for byte.
        Dim file As Byte() = {0, 1, 2, 250, 255}

        Dim measurements As New DataTable
        Assert.True(_adapter.GetTableColumnSchema(measurements, "Measurements"))
        Dim row = measurements.NewRow()
        row("ProductID") = productID
        row("SpecsID") = specsID
        row("DateRevised") = New Date(2024, 5, 6, 7, 8, 9)
        row("Passed") = True
        row("MoreTesting") = False
        row("Result") = -21.5
        row("TestTime") = 1.6
        row("Station") = "Station 1"
        row("LibraryVersion") = "Lib 2.1"
        ' This firmware version is what the final assertion expects to find on the product
        ' afterwards.
        row("FirmwareVersion") = "1.2.3"
        row("AMSVersion") = "4.5"
        row("MeasurementFile") = file
        measurements.Rows.Add(row)
        Dim products As New DataTable
        ' An empty products table is passed as the second argument, and the test does not inspect
        ' it.
        Assert.True(_adapter.AddMeasurements(measurements, products), String.Join(vbLf, _errors))

        Dim latest As New DataTable
        Assert.True(_adapter.GetMeasurementResultLatest(latest, "SN3001", model.Name, Adapter.StationType.Production,
                                                        "Test,Result,Passed,DateRevised,Station,MeasurementFile"), String.Join(vbLf, _errors))
        Assert.Equal(1, latest.Rows.Count)
        Assert.Equal(-21.5, latest.Rows(0)("Result"))
        Assert.Equal(True, latest.Rows(0)("Passed"))
        Assert.Equal(New Date(2024, 5, 6, 7, 8, 9), latest.Rows(0)("DateRevised"))
        Assert.Equal("Station 1", latest.Rows(0)("Station"))
        ' The column value comes back as Object, so it is cast to Byte() before comparing.
        Assert.Equal(file, CType(latest.Rows(0)("MeasurementFile"), Byte()))
        ' The measurement carries the product's firmware version back to the product.
        Assert.Equal("1.2.3", _server.Query("SELECT FWVersion FROM Products WHERE ProductID=" & productID).Rows(0)(0))
    End Sub

    <Fact>
    Public Sub UpdateMeasurement_OverwritesTheLatestResultAndItsFile()
        Dim model = NewModel()
        Dim specsID = NewSpec(model.ID, "Insertion Loss", 1)
        Dim productID = NewProduct(model.ID, "SN3501")
        Dim measurements As New DataTable
        Assert.True(_adapter.GetTableColumnSchema(measurements, "Measurements"))
        Dim row = measurements.NewRow()
        row("ProductID") = productID
        row("SpecsID") = specsID
        row("DateRevised") = New Date(2024, 7, 1, 8, 0, 0)
        row("Passed") = False
        row("MoreTesting") = False
        row("Result") = 3.25
        row("Station") = "Station 1"
        measurements.Rows.Add(row)
        Assert.True(_adapter.AddMeasurements(measurements, New DataTable), String.Join(vbLf, _errors))

        ' As the test library overwrites a record: the latest row, imported, accepted, then changed.
        Dim latest As New DataTable
        Assert.True(_adapter.GetMeasurementResultLatest(latest, "SN3501", model.Name, Adapter.StationType.Production, "MeasurementID"))
        Dim update As New DataTable
        Assert.True(_adapter.GetTableColumnSchema(update, "Measurements"))
        ' ImportRow copies the existing MeasurementID into a table with the full Measurements
        ' schema. AcceptChanges marks the row Unchanged, so the assignments below leave it
        ' Modified rather than Added.
        update.ImportRow(latest.Rows(0))
        update.AcceptChanges()
        update.Rows(0)("ProductID") = productID
        update.Rows(0)("SpecsID") = specsID
        update.Rows(0)("FirmwareVersion") = "1.0.1"
        update.Rows(0)("Result") = 0.5
        update.Rows(0)("Passed") = True
        update.Rows(0)("DateRevised") = New Date(2024, 7, 2, 9, 30, 0)
        update.Rows(0)("MeasurementFile") = New Byte() {7, 8, 9}
        ' The update must rewrite the same MeasurementID, which is why the next read still finds
        ' only one row.
        Assert.True(_adapter.UpdateMeasurement(update), String.Join(vbLf, _errors))

        latest = New DataTable
        Assert.True(_adapter.GetMeasurementResultLatest(latest, "SN3501", model.Name, Adapter.StationType.Production, "Result,Passed,DateRevised,MeasurementFile"))
        Assert.Equal(1, latest.Rows.Count)
        Assert.Equal(0.5, latest.Rows(0)("Result"))
        Assert.Equal(True, latest.Rows(0)("Passed"))
        Assert.Equal(New Date(2024, 7, 2, 9, 30, 0), latest.Rows(0)("DateRevised"))
        Assert.Equal(New Byte() {7, 8, 9}, CType(latest.Rows(0)("MeasurementFile"), Byte()))
    End Sub

    <Fact>
    Public Sub ShipProduct_SetsShippedDateAndStatusTogether()
        Dim model = NewModel()
        Dim productID = NewProduct(model.ID, "SN4001")

        Assert.True(_adapter.ShipProduct(productID))

        ' Status lives on Products and the shipped date on Manufacturing, and the single call must
        ' change both.
        Assert.Equal(CInt(Adapter.ProductStatus.Shipped), CInt(_server.Query("SELECT ProductStatus FROM Products WHERE ProductID=" & productID).Rows(0)(0)))
        Dim shipped = CDate(_server.Query("SELECT ShippedDate FROM Manufacturing WHERE ProductID=" & productID).Rows(0)(0))
        ' The shipped date comes from the clock at the moment of shipping, so it is checked to be
        ' within five minutes of now rather than matched exactly.
        Assert.True(Math.Abs((Now - shipped).TotalMinutes) < 5)
    End Sub

    <Fact>
    Public Sub RunInTransaction_RollsBackEveryStatementWhenOneFails()
        Dim model = NewModel()
        Dim productID = NewProduct(model.ID, "SN5001")

        Dim message As String = ""
        ' The first statement is valid and the second names a missing table. The call must return
        ' False and fill the message.
        Assert.False(_server.NewTransaction().RunInTransaction(New List(Of String) From {
            "update Products set ProductStatus = 4 where ProductID = " & productID,
            "update NoSuchTable set x = 1"}, message))

        Assert.NotEmpty(message)
        ' The status still reads Production, which shows the valid first update was undone along
        ' with the failed one.
        Assert.Equal(CInt(Adapter.ProductStatus.Production), CInt(_server.Query("SELECT ProductStatus FROM Products WHERE ProductID=" & productID).Rows(0)(0)))
    End Sub

    <Fact>
    Public Sub TableAndColumnChecks_ReadTheCatalog()
        Assert.True(_adapter.TableExists("TestPointsExtension"))
        Assert.False(_adapter.TableExists("NoSuchTable"))
        Assert.True(_adapter.ColumnExists("TestPointResults", "PassFlag"))
        Assert.False(_adapter.ColumnExists("TestPointResults", "NoSuchColumn"))
    End Sub

    <Fact>
    Public Sub AFailingQuery_ReportsTheServersErrorAndReturnsFalse()
        Dim table As New DataTable
        ' For a missing table the call returns False and raises AdapterError with the server's
        ' text, which names that table.
        Assert.False(_adapter.GetTableColumnSchema(table, "NoSuchTable"))
        Assert.Contains(_errors, Function(e) e.Contains("NoSuchTable"))
    End Sub

    <Fact>
    Public Sub TransactionWithLogging_InsertReturnsZeroWhenTheServerIsGone()
        ' A separate server is created so the shared one keeps running. It is disposed before the
        ' insert so the connection fails.
        Dim server As New StandInServer()
        Dim logging As New TransactionWithLogging(server.Source, StandInServer.Database, StandInServer.User, StandInServer.Password)
        server.Dispose()

        ' InsertRecordToTable signals failure by returning 0, not by letting an exception escape.
        Assert.Equal(0, logging.InsertRecordToTable("Models", "ModelDescription", "'MS46A'"))
    End Sub

    ''' <summary>A measurement of the spec for the product, saved through the Adapter with its session.</summary>
    Private Sub AddMeasurement(productID As Long, specsID As Long, revised As Date, Optional moreTesting As Boolean = False)
        Dim measurements As New DataTable
        Assert.True(_adapter.GetTableColumnSchema(measurements, "Measurements"))
        Dim row = measurements.NewRow()
        row("ProductID") = productID
        row("SpecsID") = specsID
        row("DateRevised") = revised
        ' Passed is the opposite of moreTesting, so a run flagged for more testing never also
        ' counts as a pass.
        row("Passed") = Not moreTesting
        row("MoreTesting") = moreTesting
        row("Result") = -21.5
        row("Station") = "Station 1"
        measurements.Rows.Add(row)
        Assert.True(_adapter.AddMeasurements(measurements, New DataTable), String.Join(vbLf, _errors))
    End Sub

    <Fact>
    Public Sub OptionsFilteredMeasurementQueries_KeepTheProductsWithTheOptionWithTheDefaultFields()
        Dim model = NewModel()
        Dim specsID = NewSpec(model.ID, "Directivity", 1)
        For Each serial In {"SN6001", "SN6002"}
            ' Both products get one measurement of the same spec, so only their options will tell
            ' them apart.
            AddMeasurement(NewProduct(model.ID, serial), specsID, New Date(2024, 8, 1))
        Next
        ' Only SN6001 gets options, and Opt2 is the second item of a comma list, so the match has
        ' to find it inside that list.
        _server.NewTransaction().UpdateRecordInTable("Products", "Options='Opt1,Opt2'", "SerialNumber='SN6001'")
        _server.NewTransaction().UpdateRecordInTable("ModelSpecsJoin", "DateEffective='2024-01-01'", "SpecsID=" & specsID)

        Dim table As New DataTable
        ' Both serials are requested, but only SN6001 carries Opt2, so it alone comes back.
        Assert.True(_adapter.GetMeasurementResultBaseOnOptionsSelectedSN(table, model.Name, "Group", "Directivity", "Return Loss", "Opt2", "SN6001,SN6002"),
                    String.Join(vbLf, _errors))
        Assert.Equal({"SN6001"}, table.Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("SerialNumber"))).ToArray())

        table = New DataTable
        ' The NoDuplicateSN variant gives the same single serial here, since each product has only
        ' one measurement.
        Assert.True(_adapter.GetMeasurementResultBasedOnOptionsSelectedSNNoDuplicateSN(table, model.Name, "Group", "Directivity", "Return Loss", "Opt2", "SN6001,SN6002", True),
                    String.Join(vbLf, _errors))
        Assert.Equal({"SN6001"}, table.Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("SerialNumber"))).ToArray())
    End Sub

    <Fact>
    Public Sub GetYieldData_CountsAProductWhoseFirstRunWasFlaggedForMoreTesting()
        Dim model = NewModel()
        Dim specsID = NewSpec(model.ID, "Load Match", 1)
        Dim productID = NewProduct(model.ID, "SN6201")
        ' The first run is flagged for more testing and so not passed. A passing run follows on a
        ' later date.
        AddMeasurement(productID, specsID, New Date(2024, 8, 1), moreTesting:=True)
        AddMeasurement(productID, specsID, New Date(2024, 8, 2))

        Dim table As New DataTable
        ' The filter is SQL text on Models.ModelDescription, so only this test's model is counted.
        Assert.True(_adapter.GetYieldData(table, 1, True, "Models.ModelDescription='" & model.Name & "'"), String.Join(vbLf, _errors))

        ' The product is counted once in Sample and once in Passed. The run flagged for more
        ' testing does not count against it as a failed first pass.
        Assert.Equal(1, table.Rows.Count)
        Assert.Equal(1, CInt(table.Rows(0)("Sample")))
        Assert.Equal(1, CInt(table.Rows(0)("Passed")))
    End Sub
End Class
