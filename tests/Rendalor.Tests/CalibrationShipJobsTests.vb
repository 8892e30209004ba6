Imports Rendalor

''' <summary>
''' Jobs 7 (calibration flow: new / open calibration, previous / next step, abort, edit calibration
''' info, tool and verification modes) and 10 (ship utility), driven from the main window's and the
''' forms' handlers on rows put in through the program's Adapter.
''' </summary>
Public Class CalibrationShipJobsTests

    Private Const Model As String = "MS2038C"
    Private Const Serial As String = "1234567"
    Private Const GpibAddress As String = "17"

    ''' <summary>A Service licence that enables the test model, as the licensing library would grant it.</summary>
    Private Class ServiceLicense
        Inherits License
        Public Sub New(models As DataTable)
            registered = True
            installMode = InstallModeEnum.Service
            licensedModels.Add(modelMap.GetLicenseModelIDFromModelDesc(Model))
            UpdateServiceModelsList(models)
        End Sub
    End Class

    ''' <summary>
    ''' The operator at the modal dialogs: a timer on the UI thread hands each new dialog to the
    ''' current answer; message boxes are answered by the button the answer names and their text is
    ''' kept in <see cref="Messages"/>.
    ''' </summary>
    Private NotInheritable Class OperatorAtDialogs
        Implements IDisposable
        Private ReadOnly timer As New System.Windows.Forms.Timer With {.Interval = 50}
        Private ReadOnly handled As New HashSet(Of Form)
        Public ReadOnly Messages As New List(Of String)
        ''' <summary>Message text to the button to press; Nothing presses Yes, else OK.</summary>
        Public MessageAnswer As Func(Of String, String) = Function(text) Nothing
        ''' <summary>What to do with a dialog that is not a message box; False: not ready yet, ask again.</summary>
        Public DialogAnswer As Func(Of Form, Boolean) = Function(f)
                                                             f.Close()
                                                             Return True
                                                         End Function

        Public Sub New(main As Form)
            AddHandler timer.Tick,
                Sub()
                    For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                        If f Is main OrElse Not f.Visible OrElse Not f.Modal OrElse handled.Contains(f) Then Continue For
                        handled.Add(f)
                        Dim text As String = MessageText(f)
                        If text Is Nothing Then
                            ' Answered from the dialog's own message loop, so the timer keeps ticking for the
                            ' dialogs this answer opens in turn.
                            Dim dialog As Form = f
                            dialog.BeginInvoke(New MethodInvoker(
                                Sub()
                                    If DialogAnswer(dialog) Then Messages.Add("[" & dialog.GetType().Name & "]") Else handled.Remove(dialog)
                                End Sub))
                        Else
                            Messages.Add(text)
                            Dim buttons = f.Controls.OfType(Of Button)().ToList()
                            Dim wanted As String = MessageAnswer(text)
                            Dim press As Button = buttons.FirstOrDefault(Function(b) b.Text.Replace("&", "") = If(wanted, "Yes"))
                            If press Is Nothing Then press = buttons.FirstOrDefault(Function(b) b.Text.Replace("&", "") = "OK")
                            press.PerformClick()
                        End If
                    Next
                End Sub
            timer.Start()
        End Sub

        ''' <summary>The text of a message box, or Nothing for another form.</summary>
        Private Shared Function MessageText(f As Form) As String
            If Not f.GetType().Name.Contains("MessageBox") Then Return Nothing
            Dim field = f.GetType().GetField("msgbox_text", RunningProgram.Any)
            Return If(field Is Nothing, f.Text, CStr(field.GetValue(f)))
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            timer.Stop()
            timer.Dispose()
        End Sub
    End Class

    ''' <summary>
    ''' Under Mono, opening the WCF service host (StartWCF) leaves an ambient System.Transactions
    ''' transaction on the UI thread: every SQL connection opened on that thread then tries to enlist
    ''' in it and asks the server for a DTC address. The jobs run without it.
    ''' </summary>
    Private Shared Sub DropAmbientTransactionOfServiceHost()
        Type.GetType("System.Transactions.Transaction, System.Transactions, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b77a5c561934e089") _
            .GetProperty("Current").SetValue(Nothing, Nothing)
    End Sub

    ''' <summary>The station in Service mode (the mode the calibration steps belong to), with the model row and a Service licence.</summary>
    Private Shared Function PrepareServiceStation(program As RunningProgram) As Long
        DropAmbientTransactionOfServiceHost()
        Dim db = program.Form.GetAdapter()
        Dim modelID As Long = Insert(program, "Models", "ModelID", "ModelDescription", Model, "Service", True)

        Dim serviceModels As New DataTable
        Assert.True(db.GetServiceProductModels(serviceModels))
        myLicense = New ServiceLicense(serviceModels)
        appMode = Services.ApplicationModeEnum.Service
        stnType = GetStationTypeFromAppMode(appMode)
        CType(program.Field("cmbInterface"), ToolStripComboBox).Text = "Gpib"
        CType(program.Field("txtAddress"), ToolStripTextBox).Text = GpibAddress
        Return modelID
    End Function

    Private Shared Function Calibration(program As RunningProgram, calibrationID As Long) As DataRow
        Dim table As New DataTable
        Assert.True(program.Form.GetAdapter().GetCalibrationInformation(table, calibrationID))
        Return table.Rows(0)
    End Function

    Private Shared Function ProductStatusOf(program As RunningProgram, productID As Object) As Integer
        Dim table As New DataTable
        Dim trans = CType(RunningProgram.FieldOf(program.Form.GetAdapter(), "trans"), Transaction)
        trans.QueryRecordFromTable(table, "SELECT ProductStatus FROM Products WHERE ProductID=" & CLng(productID))
        Return CInt(table.Rows(0)(0))
    End Function

    ''' <summary>A product record (firmware 2.00, first pass) through the Adapter; returns its ID.</summary>
    Private Shared Function AddProduct(db As Adapter, modelID As Long, serial As String, status As Adapter.ProductStatus) As Long
        Dim products As New DataTable
        Assert.True(db.GetTableColumnSchema(products, "Products"))
        Dim product = products.NewRow()
        product("ModelID") = modelID
        product("SerialNumber") = serial
        product("Options") = ""
        product("FWVersion") = "2.00"
        product("FirstPassYield") = True
        product("ProductStatus") = status
        products.Rows.Add(product)
        Assert.True(db.AddProducts(products))
        Dim productID As Long
        Assert.True(db.GetProductID(productID, serial, modelID, status))
        Return productID
    End Function

    ''' <summary>A calibration left open at Pre Cal by an earlier session, with its Pre Cal product.</summary>
    Private Shared Function OpenCalibration(program As RunningProgram, modelID As Long) As Long
        Dim db = program.Form.GetAdapter()
        Dim cal As New DataTable
        Assert.True(db.GetTableColumnSchema(cal, "Calibrations"))
        Dim row = cal.NewRow()
        row("ModelID") = modelID
        row("SerialNumber") = Serial
        row("Customer") = "Customer A"
        row("RendalorReference") = "REF-1"
        row("CalStatus") = 1
        row("CalDate") = Date.Now
        cal.Rows.Add(row)
        Assert.True(db.AddCalibration(cal))
        Dim productID As Long = AddProduct(db, modelID, Serial, Adapter.ProductStatus.PreCal)
        Dim calibrationID As Long
        Assert.True(db.GetActiveCalibrationID(calibrationID, Serial, modelID))
        Assert.True(db.SetCalibrationField(calibrationID, "PreCalProductID", productID))
        Return calibrationID
    End Function

    <Fact>
    Public Sub CalibrationFlow_NewCalStepsModesEditInfoAndAbort()
        RunningProgram.Run(
            Sub(program)
                Dim db = program.Form.GetAdapter()
                Dim modelID As Long = PrepareServiceStation(program)
                Using dut As New FakeDut(New Dictionary(Of String, String) From {{"*IDN?", "Rendalor," & Model & "," & Serial & ",2.00"}}, "GPIB0::" & GpibAddress & "::INSTR", "0"), answers As New OperatorAtDialogs(program.Form)
                    Dim noArgs As Object() = {Nothing, EventArgs.Empty}

                    ' New Cal: the operator picks the model, types serial, customer and reference.
                    answers.DialogAnswer =
                        Function(f)
                            Dim dialog = CType(f, frmNewCal)
                            If dialog.dgvModelNumber.Rows.Count = 0 Then Return False
                            dialog.dgvModelNumber.Rows(0).Selected = True
                            dialog.txtSerNum.Text = Serial
                            dialog.txtCustName.Text = "Customer A"
                            dialog.txtRendalorRef.Text = "REF-1"
                            dialog.btnOK.PerformClick()
                            Return True
                        End Function
                    program.Invoke("btnNewCal_Click", noArgs)

                    Dim calibrationID As Long
                    Assert.True(db.GetActiveCalibrationID(calibrationID, Serial, modelID))
                    Assert.NotEqual(0L, calibrationID)
                    Dim cal = Calibration(program, calibrationID)
                    Assert.Equal(1, CInt(cal("CalStatus")))
                    Assert.Equal("Customer A", cal("Customer"))
                    Assert.Equal(CInt(Adapter.ProductStatus.PreCal), ProductStatusOf(program, cal("PreCalProductID")))
                    Dim tabs = CType(program.Field("tabDevices"), TabControl)
                    Assert.Equal(Model & "_" & Serial, tabs.SelectedTab.Name)
                    Dim calStep = CType(program.Field("txtCalStep"), ToolStripTextBox)
                    Assert.Equal("Pre Cal", CStr(tabs.SelectedTab.Tag))
                    ' The operator looks at the DUT tab (under Mono a hidden tab strip raises no change event).
                    program.Invoke("tabDevices_SelectedIndexChanged", tabs, EventArgs.Empty)
                    Assert.Equal("Pre Cal", calStep.Text)

                    ' Next step: Pre Cal to Repair and Adjustment (not closing the calibration at once), then Post Cal.
                    answers.MessageAnswer = Function(text) If(text.StartsWith("All tests passed"), "No", "Yes")
                    program.Invoke("btnNextCalStep_Click", noArgs)
                    Assert.Equal("Repair and Adjustment", calStep.Text)
                    cal = Calibration(program, calibrationID)
                    Assert.Equal(2, CInt(cal("CalStatus")))
                    Assert.Equal(CInt(Adapter.ProductStatus.MidCal), ProductStatusOf(program, cal("MidCalProductID")))
                    program.Invoke("btnNextCalStep_Click", noArgs)
                    Assert.Equal("Post Cal", calStep.Text)
                    cal = Calibration(program, calibrationID)
                    Assert.Equal(3, CInt(cal("CalStatus")))
                    Dim postCalProduct = cal("PostCalProductID")
                    Assert.Equal(CInt(Adapter.ProductStatus.PostCal), ProductStatusOf(program, postCalProduct))

                    ' Previous step: back to Repair and Adjustment, the Post Cal product abandoned and unlinked.
                    program.Invoke("btnPrevCalStep_Click", noArgs)
                    Assert.Equal("Repair and Adjustment", calStep.Text)
                    cal = Calibration(program, calibrationID)
                    Assert.Equal(2, CInt(cal("CalStatus")))
                    Assert.True(cal.IsNull("PostCalProductID"))
                    Assert.Equal(CInt(Adapter.ProductStatus.Abandoned), ProductStatusOf(program, postCalProduct))

                    ' Tool and verification modes: the DUT's worker switches its Repair and Adjustment test list.
                    Dim worker = Function() workerLookup(Model & "_" & Serial)
                    program.Invoke("btnVerifMode_Click", noArgs)
                    Assert.True(worker().MidCalVerificationMode)
                    Assert.True(CType(program.Field("btnVerifMode"), ToolStripButton).Checked)
                    program.Invoke("btnToolMode_Click", noArgs)
                    Assert.False(worker().MidCalVerificationMode)
                    Assert.True(CType(program.Field("btnToolMode"), ToolStripButton).Checked)

                    ' Edit calibration info: the dialog shows the active calibration and saves what the operator changes.
                    Dim shown As String = Nothing
                    answers.DialogAnswer =
                        Function(f)
                            Dim dialog = CType(f, frmEditCalInfo)
                            shown = dialog.txtCustName.Text & "/" & dialog.txtRendalorRef.Text
                            dialog.txtCustName.Text = "Customer B"
                            dialog.txtNotes.Text = "Cable replaced"
                            dialog.btnOK.PerformClick()
                            Return True
                        End Function
                    program.Invoke("btnEditCalInfo_Click", noArgs)
                    Assert.Equal("Customer A/REF-1", shown)
                    cal = Calibration(program, calibrationID)
                    Assert.Equal("Customer B", cal("Customer"))
                    Assert.Equal("Cable replaced", cal("Notes"))

                    ' Abort: every product of the calibration abandoned, the calibration aborted, the DUT tab closed.
                    answers.MessageAnswer = Function(text) "Yes"
                    program.Invoke("btnAbortCal_Click", noArgs)
                    cal = Calibration(program, calibrationID)
                    Assert.Equal(5, CInt(cal("CalStatus")))
                    Assert.Equal(CInt(Adapter.ProductStatus.Abandoned), ProductStatusOf(program, cal("PreCalProductID")))
                    Assert.Equal(CInt(Adapter.ProductStatus.Abandoned), ProductStatusOf(program, cal("MidCalProductID")))
                    Assert.Equal(0, workerLookup.Count)
                    Assert.NotEqual(Model & "_" & Serial, tabs.SelectedTab.Name)
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub OpenCal_ContinuesTheOpenCalibration_NewCalRefusesASecond()
        RunningProgram.Run(
            Sub(program)
                Dim modelID As Long = PrepareServiceStation(program)
                Dim calibrationID As Long = OpenCalibration(program, modelID)
                Using dut As New FakeDut(New Dictionary(Of String, String) From {{"*IDN?", "Rendalor," & Model & "," & Serial & ",2.00"}}, "GPIB0::" & GpibAddress & "::INSTR", "0"), answers As New OperatorAtDialogs(program.Form)
                    Dim noArgs As Object() = {Nothing, EventArgs.Empty}

                    ' New Cal on a unit whose calibration is open: refused, nothing written, no DUT tab.
                    answers.DialogAnswer =
                        Function(f)
                            Dim dialog = CType(f, frmNewCal)
                            If dialog.dgvModelNumber.Rows.Count = 0 Then Return False
                            dialog.dgvModelNumber.Rows(0).Selected = True
                            dialog.txtSerNum.Text = Serial
                            dialog.btnOK.PerformClick()
                            Return True
                        End Function
                    program.Invoke("btnNewCal_Click", noArgs)
                    Assert.Contains(answers.Messages, Function(m) m.StartsWith("There is already a calibration open for this unit."))
                    Assert.Equal(0, workerLookup.Count)

                    ' Open Cal: the operator picks the open calibration; the DUT tab opens at its step.
                    Dim offered As Integer
                    answers.DialogAnswer =
                        Function(f)
                            Dim dialog = CType(f, frmOpenCal)
                            If dialog.dgvCalibrationsGrid.Rows.Count = 0 Then Return False
                            offered = dialog.dgvCalibrationsGrid.Rows.Count
                            dialog.dgvCalibrationsGrid.Rows(0).Selected = True
                            dialog.btnOK.PerformClick()
                            Return True
                        End Function
                    program.Invoke("btnOpenCal_Click", noArgs)
                    Assert.Equal(1, offered)
                    Dim tabs = CType(program.Field("tabDevices"), TabControl)
                    Assert.Equal(Model & "_" & Serial, tabs.SelectedTab.Name)
                    Assert.Equal("Pre Cal", CStr(tabs.SelectedTab.Tag))
                    Assert.True(CType(program.Field("CalibrationControlToolStrip"), ToolStrip).Enabled)
                    Dim active As Long
                    Assert.True(program.Form.GetAdapter().GetActiveCalibrationID(active, Serial, modelID))
                    Assert.Equal(calibrationID, active)
                End Using
            End Sub)
    End Sub

    ''' <summary>One row put in through the Adapter's own transaction; returns the table's newest identity.</summary>
    Private Shared Function Insert(program As RunningProgram, table As String, identity As String, ParamArray values As Object()) As Long
        Return AddRow(CType(RunningProgram.FieldOf(program.Form.GetAdapter(), "trans"), Transaction), table, identity, values)
    End Function

    ''' <summary>
    ''' A production model with two required pass/fail tests (result type, flow and modifier 1, which the schema holds), and two of its units on the shelf, tested
    ''' (status Production): 1001 passed both tests, 1002 failed the second; 1003 passed both but is on hold.
    ''' </summary>
    Private Shared Function TestedUnits(program As RunningProgram) As Long
        Dim db = program.Form.GetAdapter()
        Dim modelID As Long = Insert(program, "Models", "ModelID", "ModelDescription", Model, "Service", False)
        Dim groupID As Long = Insert(program, "TestGroup", "GroupID", "GroupDescription", "RF")
        Dim specs As New List(Of Long)
        For Each test In {"Return Loss", "Insertion Loss"}
            Dim testID As Long = Insert(program, "Tests", "TestID", "Test", test, "Measurement", "Port 1", "TestDescription", test & " test",
                                        "MeasurementDescription", "Port 1 sweep", "GroupID", groupID, "TestListModID", 1, "TestFlowID", 1, "ResultTypeID", 1)
            Dim specsID As Long = Insert(program, "Specifications", "SpecsID", "TestID", testID)
            Insert(program, "ModelSpecsJoin", Nothing, "ModelID", modelID, "SpecsID", specsID, "ProductionTest", True, "ProductionSequence", specs.Count + 1)
            specs.Add(specsID)
        Next
        For Each unit In {"1001", "1002", "1003"}
            Dim productID As Long = AddProduct(db, modelID, unit, If(unit = "1003", Adapter.ProductStatus.Hold, Adapter.ProductStatus.Production))
            For i As Integer = 0 To specs.Count - 1
                Insert(program, "Measurements", Nothing, "ProductID", productID, "SpecsID", specs(i), "DateRevised", Date.Now,
                       "Passed", unit <> "1002" OrElse i = 0, "MoreTesting", False)
            Next
        Next
        Return modelID
    End Function

    <Fact>
    Public Sub ShipUtility_SearchesTestedUnitsShowsTheirTestStatusAndShipsAPassedOne_NotOneOnHold()
        RunningProgram.Run(
            Sub(program)
                DropAmbientTransactionOfServiceHost()
                Dim modelID As Long = TestedUnits(program)
                Dim db = program.Form.GetAdapter()
                Dim found As New Dictionary(Of String, String)
                Dim locked As New Dictionary(Of String, Boolean)
                Dim statusShown As New List(Of String)
                Using answers As New OperatorAtDialogs(program.Form)
                    answers.DialogAnswer =
                        Function(f)
                            If TypeOf f Is frmTestStatusViewer Then
                                ' The test status viewer of the unit whose status button was clicked.
                                Dim viewer = CType(f, frmTestStatusViewer)
                                statusShown.Add(viewer.lblModelSerialNumber.Text)
                                For Each item As ListViewItem In viewer.lvResults.Items
                                    statusShown.Add(item.SubItems(1).Text & "=" & item.SubItems(3).Text)
                                Next
                                viewer.btnClose.PerformClick()
                                Return True
                            End If
                            Dim ship = CType(f, frmShipUtility)
                            ' Its Load pumps messages after filling the models; it is done once the cursor is back.
                            If ship.cmbModel.Items.Count = 0 OrElse ship.Cursor Is Cursors.WaitCursor Then Return False
                            ' Search all fully tested units of the model.
                            ship.cmbModel.SelectedItem = Model
                            ship.btnStart.PerformClick()
                            For Each row As DataGridViewRow In ship.DataGridViewer.Rows
                                found(CStr(row.Cells("SerialNumber").Value)) = CStr(row.Cells("Status").Value)
                                locked(CStr(row.Cells("SerialNumber").Value)) = row.Cells(0).ReadOnly
                            Next
                            ' The status button of unit 1002.
                            Dim failed = ship.DataGridViewer.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells("SerialNumber").Value) = "1002")
                            ship.GetType().GetMethod("DataGridViewer_CellClick", RunningProgram.Any).Invoke(ship, {ship.DataGridViewer, New DataGridViewCellEventArgs(3, failed.Index)})
                            ' Tick the passed unit and ship it.
                            Dim passed = ship.DataGridViewer.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells("SerialNumber").Value) = "1001")
                            passed.Cells(0).Value = True
                            ship.btnShip.PerformClick()
                            ship.btnClose.PerformClick()
                            Return True
                        End Function
                    program.Invoke("ShipUtilityToolStripMenuItem_Click", Nothing, EventArgs.Empty)
                End Using

                Assert.Equal("PASSED", found("1001"))
                Assert.Equal("MORE", found("1002"))
                Assert.Equal("HOLD", found("1003"))
                ' Only a passed unit can be ticked for shipping.
                Assert.False(locked("1001"))
                Assert.True(locked("1002"))
                Assert.True(locked("1003"))
                Assert.Equal({Model & " (S/N: 1002)", "Return Loss test=PASS", "Insertion Loss test=FAIL"}, statusShown)
                Dim shipped As New DataTable
                Assert.True(db.GetProductInformation(shipped, "1001", Model, Adapter.ProductStatus.Shipped, "ShippedDate"))
                Assert.Equal(1, shipped.Rows.Count)
                Assert.False(shipped.Rows(0).IsNull("ShippedDate"))
                Dim onShelf As New DataTable
                Assert.True(db.GetProductInformation(onShelf, "1002", Model, Adapter.ProductStatus.Production, "ProductStatus"))
                Assert.Equal(1, onShelf.Rows.Count)
            End Sub)
    End Sub

End Class
