Imports Rendalor

''' <summary>
''' The data jobs of the main window on rows the test saves through the program's Adapter: the
''' calibration data viewer (the service report beside it needs a default printer to choose its paper),
''' the production DUT tabs with their data and specs viewers, and the reports menu.
''' </summary>
Public Class DataJobsTests

    ''' <summary>
    ''' Answers the first form of type T that the next handler shows, from a timer on the UI thread, once
    ''' the form's own message loop runs it (not while a Load or a DoEvents pumps messages).
    ''' </summary>
    Private Shared Sub Answer(Of T As Form)(answerIt As Action(Of T))
        Dim timer As New Timer With {.Interval = 20}
        AddHandler timer.Tick, Sub()
                                   Dim shown = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(f) f.Visible)
                                   If shown Is Nothing OrElse New Diagnostics.StackTrace().GetFrames().Any(Function(f) f.GetMethod().Name = "DoEvents" OrElse f.GetMethod().Name = "OnLoad") Then Return
                                   timer.Dispose()
                                   answerIt(shown)
                               End Sub
        timer.Start()
    End Sub

    ''' <summary>Answers the next file dialog with the file, from a timer on the UI thread.</summary>
    Private Shared Sub SaveAs(file As String)
        Dim choose = AssetJobsTests.ChooseFile(file)
        Dim timer As New Timer With {.Interval = 20}
        AddHandler timer.Tick, Sub() If choose() Then timer.Dispose()
        timer.Start()
    End Sub

    ''' <summary>Clicks the Chart link of the grid's row, as the operator would.</summary>
    Private Shared Sub ClickChart(viewer As Form, row As Integer)
        Dim grid = CType(RunningProgram.FieldOf(viewer, "DataGridViewer"), DataGridView)
        viewer.GetType().GetMethod("DataGridViewer_CellContentClick", RunningProgram.Any).Invoke(viewer, {grid, New DataGridViewCellEventArgs(grid.Columns("Chart").Index, row)})
    End Sub

    ''' <summary>The title and points of each chart window the job opened; closes them.</summary>
    Private Shared Function ChartsShown() As String
        Dim charts = Application.OpenForms.OfType(Of frmChart)().ToList()
        ChartsShown = String.Join(vbLf, charts.Select(Function(chart) chart.Text & ": " & String.Join(" ", chart.chartResult.Series("Y").Points.Select(Function(p) p.XValue & "," & p.YValues(0)))))
        charts.ForEach(Sub(chart) chart.Close())
    End Function

    ''' <summary>Calls a handler (or other method) of a form by name, as its control would.</summary>
    Private Shared Sub Click(target As Object, handler As String)
        target.GetType().GetMethod(handler, RunningProgram.Any).Invoke(target, {Nothing, EventArgs.Empty})
    End Sub

    ''' <summary>
    ''' Closes every message box the job shows and keeps its text, so a job that warns fails the test
    ''' instead of waiting for an operator.
    ''' </summary>
    Private NotInheritable Class MessageBoxes
        Implements IDisposable
        Public ReadOnly Texts As New List(Of String)
        ''' <summary>The button the operator presses on a question (none: the box is closed).</summary>
        Public Reply As DialogResult = DialogResult.None
        Private ReadOnly _timer As New Timer With {.Interval = 20}

        Public Sub New()
            AddHandler _timer.Tick, Sub()
                                        For Each box In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name = "MessageBoxForm" AndAlso f.Visible).ToList()
                                            Dim text = box.GetType().GetFields(RunningProgram.Any).Where(Function(f) f.FieldType Is GetType(String)).Select(Function(f) CStr(f.GetValue(box)))
                                            Texts.Add(box.Text & ": " & String.Join(" | ", text))
                                            box.DialogResult = Reply
                                            box.Close()
                                        Next
                                    End Sub
            _timer.Start()
        End Sub

        ''' <summary>The one open form of type T the job showed; fails with the messages shown instead.</summary>
        Public Function Shown(Of T As Form)() As T
            Dim forms = Application.OpenForms.OfType(Of T)().ToList()
            Assert.True(forms.Count = 1, GetType(T).Name & " shown " & forms.Count & " times; messages: " & String.Join(vbLf, Texts))
            Return forms(0)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            _timer.Dispose()
        End Sub
    End Class

    ''' <summary>The rows of the database a job reads, saved through the program's Adapter.</summary>
    Private NotInheritable Class Rows
        Private ReadOnly _adapter As Adapter
        Private ReadOnly _trans As Transaction
        Public ReadOnly Errors As New List(Of String)

        Public Sub New(adapter As Adapter)
            _adapter = adapter
            ' Models, tests and specifications have no Add call of their own: the Adapter's
            ' transaction writes them.
            _trans = CType(RunningProgram.FieldOf(adapter, "trans"), Transaction)
            AddHandler adapter.AdapterError, Sub(message) Errors.Add(message)
        End Sub

        ''' <summary>One row of name/value pairs; returns the new row's ID in idColumn.</summary>
        Public Function Add(table As String, idColumn As String, ParamArray values() As Object) As Long
            Return AddRow(_trans, table, idColumn, values)
        End Function

        Public Function Model(description As String) As Long
            Return Add("Models", "ModelID", "ModelDescription", description)
        End Function

        ''' <summary>A test with its specification, joined to the model for the station given.</summary>
        Public Function Spec(modelID As Long, test As String, station As String, sequence As Integer, Optional resultType As Integer = 2) As (TestID As Long, SpecsID As Long)
            Dim groupID = Add("TestGroup", "GroupID", "GroupDescription", "RF")
            Dim serviceGroupID = Add("ServiceTestGroup", "ServiceGroupID", "ServiceGroupDescription", "RF Service")
            Dim testID = Add("Tests", "TestID", "Test", test, "Measurement", "S11", "TestDescription", test, "MeasurementDescription", "S11",
                             "GroupID", groupID, "ServiceGroupID", serviceGroupID, "TestListModID", 1, "TestFlowID", 1, "ResultTypeID", resultType,
                             "TestType", Adapter.ServiceTestType.PreCalOnly)
            Dim specsID = Add("Specifications", "SpecsID", "TestID", testID, "TestSpecUpperLimit", -10.0, "TestSpecLowerLimit", -40.0,
                              "SalesSpecUpperLimit", -12.0, "SalesSpecLowerLimit", -38.0, "SpecUnits", "dB")
            Dim filterID = Add("ModelSpecsFilter", "FilterID", "MinSerialNumber", "0", "MaxSerialNumber", "99999999")
            Add("ModelSpecsJoin", Nothing, "ModelID", modelID, "SpecsID", specsID, "Revision", 1, "FilterID", filterID,
                station & "Test", True, station & "Sequence", sequence)
            ' Where the test stands in the external (customer) reports.
            Dim reportID = Add("ExtReportDetail", "ExtReportID", "GroupTitle", "RF Performance", "TestTitle", test, "ReportSequence", CStr(sequence))
            Add("TestAttributes", Nothing, "ModelID", modelID, "TestID", testID, "TestKey", "ExtReportID", "TestValue", CStr(reportID))
            Return (testID, specsID)
        End Function

        Public Function Product(modelID As Long, serial As String, status As Adapter.ProductStatus) As Long
            Dim products As New DataTable
            Assert.True(_adapter.GetTableColumnSchema(products, "Products"))
            products.Rows.Add(products.NewRow())
            products.Rows(0)("ModelID") = modelID
            products.Rows(0)("SerialNumber") = serial
            products.Rows(0)("Options") = "000"
            products.Rows(0)("FWVersion") = "1.0.0"
            products.Rows(0)("ProductStatus") = status
            Assert.True(_adapter.AddProducts(products), String.Join(vbLf, Errors))
            Dim productID As Long
            Assert.True(_adapter.GetProductID(productID, serial, modelID, status))
            Return productID
        End Function

        Public Sub Measurement(productID As Long, specsID As Long, result As Double, passed As Boolean, tested As Date, Optional measurementFile As String = Nothing)
            Dim measurements As New DataTable
            Assert.True(_adapter.GetTableColumnSchema(measurements, "Measurements"))
            measurements.Rows.Add(measurements.NewRow())
            With measurements.Rows(0)
                !ProductID = productID
                !SpecsID = specsID
                !DateRevised = tested
                !Passed = passed
                !MoreTesting = False
                !Result = result
                !TestTime = 2.5
                !Station = "STATION-1"
                !LibraryVersion = "1.0"
                !FirmwareVersion = "1.0.0"
                !AMSVersion = "2.0"
                If measurementFile IsNot Nothing Then !MeasurementFile = Text.Encoding.ASCII.GetBytes(measurementFile)
            End With
            Assert.True(_adapter.AddMeasurements(measurements, New DataTable), String.Join(vbLf, Errors))
        End Sub
    End Class

    ''' <summary>The text-list result both data viewers save.</summary>
    Private Const HarmonicsList As String = "H2,-48" & vbCrLf & "H3,-55"

    ''' <summary>A calibration of model SVC100 S/N 5001 with the measured results of its Pre-Cal product.</summary>
    Private Shared Function PreCalibration(rows As Rows, adapter As Adapter) As Long
        Dim modelID = rows.Model("SVC100")
        Dim specsID = rows.Spec(modelID, "Return Loss", "Service", 1).SpecsID
        Dim productID = rows.Product(modelID, "5001", Adapter.ProductStatus.PreCal)
        Dim calibration As New DataTable
        Assert.True(adapter.GetTableColumnSchema(calibration, "Calibrations"))
        calibration.Rows.Add(calibration.NewRow())
        With calibration.Rows(0)
            !ModelID = modelID
            !SerialNumber = "5001"
            !Customer = "Acme Labs"
            !RendalorReference = "REF-77"
            !CalStatus = Adapter.CalibrationStatus.PreCal
            !CalDate = New Date(2026, 11, 2, 9, 0, 0)
            !PreCalProductID = productID
        End With
        Assert.True(adapter.AddCalibration(calibration), String.Join(vbLf, rows.Errors))
        rows.Measurement(productID, specsID, -21.5, True, New Date(2026, 11, 2, 10, 0, 0))
        ' A trace and a text list beside it, which the data viewer plots and saves.
        Dim traceID = rows.Spec(modelID, "Insertion Loss", "Service", 2, Adapter.TestResultType.ArbMeasurementFile).SpecsID
        rows.Measurement(productID, traceID, -0.75, True, New Date(2026, 11, 2, 10, 5, 0), "1000,-0.5" & vbCrLf & "2000,-0.75")
        Dim listID = rows.Spec(modelID, "Harmonics", "Service", 3, Adapter.TestResultType.TestPointTextList).SpecsID
        rows.Measurement(productID, listID, -48.0, True, New Date(2026, 11, 2, 10, 10, 0), HarmonicsList)
        Return productID
    End Function

    <Fact>
    Public Sub ViewCalibrationData_FromTheServiceStrip()
        RunningProgram.Run(
            Sub(program)
                Dim adapter = program.Form.GetAdapter()
                Dim rows As New Rows(adapter)
                PreCalibration(rows, adapter)

                Using boxes As New MessageBoxes()
                    ' View Data/Report, View Data: the calibration chosen in the dialog opens in the data viewer.
                    Answer(Of frmSelectCalibration)(Sub(dialog)
                                                        dialog.dgvCalInfoGrid.Rows(0).Selected = True
                                                        Click(dialog, "ViewData_Click")
                                                    End Sub)
                    program.Invoke("btnViewReport_Click", Nothing, EventArgs.Empty)
                    Dim viewer = boxes.Shown(Of frmDataViewerService)()
                    Application.DoEvents()
                    Assert.Empty(boxes.Texts)
                    Dim grid = CType(RunningProgram.FieldOf(viewer, "DataGridViewer"), DataGridView)
                    Assert.Equal({"Return Loss ", "Insertion Loss View", "Harmonics Save"}, grid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) r.Cells("Test").Value & " " & r.Cells("Chart").Value).ToArray())
                    Assert.Equal(-21.5, CDbl(grid.Rows(0).Cells("Result").Value))
                    ' View plots the trace; Save writes the text list to the file chosen.
                    ClickChart(viewer, 1)
                    Assert.Equal("SVC100 S/N: 5001: 1000,-0.5 2000,-0.75", ChartsShown())
                    Dim saved = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".txt")
                    SaveAs(saved)
                    ClickChart(viewer, 2)
                    Assert.Equal(HarmonicsList, IO.File.ReadAllText(saved))
                    IO.File.Delete(saved)
                    Assert.Empty(boxes.Texts)
                    Assert.Equal("SVC100 (S/N: 5001)", viewer.Text)
                    Assert.Equal("PreCal", CType(RunningProgram.FieldOf(viewer, "tCalStep"), ToolStripItem).Text)
                    viewer.Close()

                    ' View Report: the chosen calibration's service report (needs a default printer, whose paper picks the layout).
                    Answer(Of frmSelectCalibration)(Sub(dialog)
                                                        dialog.dgvCalInfoGrid.Rows(0).Selected = True
                                                        Click(dialog, "OK_Button_Click")
                                                    End Sub)
                    program.Invoke("btnViewReport_Click", Nothing, EventArgs.Empty)
                    Dim report = boxes.Shown(Of frmReportViewer)()
                    Dim data = CType(RunningProgram.FieldOf(RunningProgram.FieldOf(RunningProgram.FieldOf(report, "CrystalReportViewer1"), "ReportSource"), "DataSource"), DataSet)
                    Assert.Equal("Test Report (SVC100 S/N: 5001)", report.Text)
                    Assert.Equal({-48.0, -21.5, -0.75}, data.Tables("Measurements").Rows.Cast(Of DataRow)().Select(Function(r) CDbl(r("Result"))).OrderBy(Function(v) v).ToArray())
                    report.Close()
                End Using
                Assert.Empty(rows.Errors)
            End Sub)
    End Sub

    <Fact>
    Public Sub Production_AddDutViewDataAndSpecsReloadAndRemove()
        RunningProgram.Run(
            Sub(program)
                Dim adapter = program.Form.GetAdapter()
                Dim rows As New Rows(adapter)
                Dim modelID = rows.Model("PRD200")
                ' Four tests saved out of sequence order: Insertion Loss with its trace (a measurement
                ' file), Supply Voltage (3), Supply Current (2), Harmonics (4, a text list), and an older failed
                ' Supply Voltage result.
                Dim specsID = rows.Spec(modelID, "Insertion Loss", "Production", 1, Adapter.TestResultType.MeasurementFile).SpecsID
                Dim voltageID = rows.Spec(modelID, "Supply Voltage", "Production", 3).SpecsID
                Dim currentID = rows.Spec(modelID, "Supply Current", "Production", 2).SpecsID
                Dim harmonicsID = rows.Spec(modelID, "Harmonics", "Production", 4, Adapter.TestResultType.TEXT).SpecsID
                Dim productID = rows.Product(modelID, "7001", Adapter.ProductStatus.Production)
                rows.Measurement(productID, specsID, -0.75, True, New Date(2026, 12, 1, 8, 0, 0), "1000,-0.5" & vbCrLf & "2000,-0.75" & vbCrLf & "3000,-0.6")
                rows.Measurement(productID, voltageID, -12.5, True, New Date(2026, 12, 1, 9, 0, 0))
                rows.Measurement(productID, currentID, -20.0, True, New Date(2026, 12, 1, 10, 0, 0))
                rows.Measurement(productID, voltageID, -45.0, False, New Date(2026, 11, 30, 9, 0, 0))
                rows.Measurement(productID, harmonicsID, -48.0, True, New Date(2026, 12, 1, 11, 0, 0), HarmonicsList)
                Dim tabs = CType(program.Field("tabDevices"), TabControl)

                Using boxes As New MessageBoxes()
                    ' Add DUT (Test > Production): model, serial number, interface and address chosen in the dialog.
                    Answer(Of frmAddDUT)(Sub(dialog)
                                             dialog.dgvModelNumber.Rows(0).Selected = True
                                             dialog.cmbSN.Text = "7001"
                                             dialog.cmbInterface.Text = "Tcpip"
                                             dialog.txtAddress.Text = "127.0.0.1"
                                             Click(dialog, "btnOK_Click")
                                         End Sub)
                    program.Invoke("ProductionToolStripMenuItem_Click", Nothing, EventArgs.Empty)
                    Assert.Equal("PRD200_7001", tabs.SelectedTab.Name)
                    Assert.Equal("PRD200 (S/N: 7001)", tabs.SelectedTab.Text)
                    Dim tree = CType(RunningProgram.FieldOf(tabs.SelectedTab.Controls("PRD200_7001"), "tvTestStatus"), Rendalor.Forms.TreeView)
                    Assert.Equal("Insertion Loss", tree.Nodes("RF").Nodes("Insertion Loss").Text)

                    ' View Data, as on a production station (Normal mode): the DUT's latest production results
                    ' by sequence, then all results by sequence and date; the Chart link opens the trace or
                    ' saves the text list; the text filter narrows the rows.
                    appMode = Services.ApplicationModeEnum.Normal
                    Dim results As New List(Of String())
                    Dim trace As String = Nothing
                    Dim saved = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".txt")
                    Answer(Of frmDataViewer)(Sub(viewer)
                                                 Dim grid = CType(RunningProgram.FieldOf(viewer, "DataGridViewer"), DataGridView)
                                                 Dim shown = Sub() results.Add(grid.Rows.Cast(Of DataGridViewRow)().Where(Function(r) Not r.IsNewRow).Select(Function(r) String.Format("{0}={1} {2}", r.Cells("Test").Value, r.Cells("Result").Value, r.Cells("Chart").Value)).ToArray())
                                                 shown()
                                                 ClickChart(viewer, 0)
                                                 trace = ChartsShown()
                                                 SaveAs(saved)
                                                 ClickChart(viewer, 3)
                                                 CType(RunningProgram.FieldOf(viewer, "ShowAllResultsToolStripMenuItem"), ToolStripMenuItem).PerformClick()
                                                 shown()
                                                 CType(RunningProgram.FieldOf(viewer, "ToolStripTextBoxFilter"), ToolStripTextBox).Text = "Supply"
                                                 CType(RunningProgram.FieldOf(viewer, "ToolStripButtonApply"), ToolStripButton).PerformClick()
                                                 shown()
                                                 viewer.Close()
                                             End Sub)
                    program.Invoke("btnViewData_Click", Nothing, EventArgs.Empty)
                    appMode = Services.ApplicationModeEnum.Simulation
                    Assert.Empty(boxes.Texts)
                    Assert.Equal({"Insertion Loss=-0.75 View", "Supply Current=-20 ", "Supply Voltage=-12.5 ", "Harmonics=-48 Save"}, results(0))
                    Assert.Equal("PRD200 S/N: 7001: 1000,-0.5 2000,-0.75 3000,-0.6", trace)
                    Assert.Equal(HarmonicsList, IO.File.ReadAllText(saved))
                    IO.File.Delete(saved)
                    Assert.Equal({"Insertion Loss=-0.75 View", "Supply Current=-20 ", "Supply Voltage=-45 ", "Supply Voltage=-12.5 ", "Harmonics=-48 Save"}, results(1))
                    Assert.Equal({"Supply Current=-20 ", "Supply Voltage=-45 ", "Supply Voltage=-12.5 "}, results(2))

                    ' View Specs: the model's specifications.
                    Dim specs As String() = Nothing
                    Answer(Of frmSpecsViewer)(Sub(viewer)
                                                  Dim grid = CType(RunningProgram.FieldOf(viewer, "DataGridViewer"), DataGridView)
                                                  specs = grid.Rows.Cast(Of DataGridViewRow)().Where(Function(r) Not r.IsNewRow).Select(Function(r) String.Format("{0} {1}..{2}", r.Cells("Test").Value, r.Cells("Lower Spec").Value, r.Cells("Upper Spec").Value)).ToArray()
                                                  viewer.Close()
                                              End Sub)
                    program.Invoke("btnViewSpecs_Click", Nothing, EventArgs.Empty)
                    Assert.Equal({"Insertion Loss -40..-10", "Supply Current -40..-10", "Supply Voltage -40..-10", "Harmonics -40..-10"}, specs)

                    ' Reload the test list, then remove the DUT (confirmed).
                    program.Invoke("btnReload_Click", Nothing, EventArgs.Empty)
                    Assert.Equal(4, tree.Nodes("RF").Nodes.Count)
                    boxes.Reply = DialogResult.Yes
                    program.Invoke("btnRemoveDUT_Click", Nothing, EventArgs.Empty)
                    Assert.Equal("TabPage1", tabs.SelectedTab.Name)
                    Assert.Empty(workerLookup)
                End Using
                Assert.Empty(rows.Errors)
            End Sub)
    End Sub

    ''' <summary>Chooses the model and serial number in the report dialog and presses OK.</summary>
    Private Shared Sub ChooseUnit(model As String, serial As String)
        Answer(Of frmSelectModelSerialNumber)(Sub(dialog)
                                                  dialog.cmbModel.SelectedItem = model
                                                  dialog.cmbSN.SelectedItem = serial
                                                  Click(dialog, "OK_Button_Click")
                                              End Sub)
    End Sub

    ''' <summary>The title of the report viewer the job showed and the rows of the report's data; closes it.</summary>
    Private Shared Function ReportShown(boxes As MessageBoxes) As String
        Dim viewer = boxes.Shown(Of frmReportViewer)()
        Dim report = RunningProgram.FieldOf(RunningProgram.FieldOf(viewer, "CrystalReportViewer1"), "ReportSource")
        ReportShown = viewer.Text & ": " & CType(RunningProgram.FieldOf(report, "DataSource"), DataTable).Rows.Count
        viewer.Close()
    End Function

    <Fact>
    Public Sub Reports_ManufacturingTestTimeAndOption99And97()
        RunningProgram.Run(
            Sub(program)
                Dim adapter = program.Form.GetAdapter()
                Dim rows As New Rows(adapter)
                Dim modelID = rows.Add("Models", "ModelID", "ModelDescription", "OPT300", "ExtProductDescription", "Vector network analyser")
                Dim specsID = rows.Spec(modelID, "Return Loss", "Production", 1).SpecsID
                ' A unit shipped a few days ago, with its latest result, and the completed product record
                ' the customer reports read.
                Dim shipped = rows.Product(modelID, "9001", Adapter.ProductStatus.Shipped)
                rows.Measurement(shipped, specsID, -22.0, True, Date.Today.AddDays(-4))
                Assert.True(adapter.SetManufacturingField(shipped, "ShippedDate", Date.Today.AddDays(-3).ToString()))
                rows.Product(modelID, "9001", Adapter.ProductStatus.Complete)

                Using boxes As New MessageBoxes()
                    ' Reports > Shipped Test Report: the unit's latest results.
                    ChooseUnit("OPT300", "9001")
                    program.Invoke("ShippedTestReportToolStripMenuItem_Click", Nothing, EventArgs.Empty)
                    Assert.Equal("Manufacturing Test Report (OPT300 S/N: 9001): 1", ReportShown(boxes))

                    ' Reports > Test Time Report: the shipped units of the models checked, over the last month.
                    Answer(Of frmSelectTestTimeReportParam)(Sub(dialog)
                                                                dialog.chkListModel.SetItemChecked(dialog.chkListModel.Items.IndexOf("OPT300"), True)
                                                                dialog.btnOK.PerformClick()
                                                            End Sub)
                    program.Invoke("TestTimeReportToolStripMenuItem_Click", Nothing, EventArgs.Empty)
                    Assert.Equal("Test Time Report: 1", ReportShown(boxes))

                    ' Reports > Option 99 and Option 97: the customer reports of the unit.
                    ChooseUnit("OPT300", "9001")
                    program.Invoke("CustomerTestReportOption99ToolStripMenuItem_Click", Nothing, EventArgs.Empty)
                    Assert.Equal("Option 99 Report (OPT300 S/N: 9001): 1", ReportShown(boxes))
                    ChooseUnit("OPT300", "9001")
                    program.Invoke("AccreditedCalTestReportOption97ToolStripMenuItem_Click", Nothing, EventArgs.Empty)
                    Assert.Equal("Option 97 Report (OPT300 S/N: 9001): 1", ReportShown(boxes))
                    Assert.Empty(boxes.Texts)
                End Using
                Assert.Empty(rows.Errors)
            End Sub)
    End Sub

End Class
