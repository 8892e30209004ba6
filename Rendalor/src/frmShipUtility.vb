Imports System.Runtime.InteropServices

Public Class frmShipUtility

#Region "Constants"
    Private Const DGV_COLUMN_NAME_SERIAL_NUMBER As String = "SerialNumber"
    Private Const DGV_COLUMN_NAME_INTERFACE_TYPE As String = "InterfaceType"
    Private Const DGV_COLUMN_NAME_INTERFACE_ADDRESS As String = "Address"
    Private Const DGV_COLUMN_NAME_STATUS As String = "Status"
#End Region

#Region "Private member variables"
    ''' <summary>
    ''' WithEvents is needed so that AdapterError reaches adapter_AdapterError.
    ''' </summary>
    Private WithEvents adp As Rendalor.DatabaseLibrary.Adapter
    Private currentRow As DataGridViewRow
    Private shipped As Boolean = False
    Private stopSearching As Boolean
#End Region

#Region "Private events"
    Private Event WorkerComplete()
#End Region

#Region "Forms methods"
#Region "Constructors"
    ' Description: Initializes the form and required pragma.
    ' Inputs: [form], dbAdapter: connectivity to in-house database
    ' Output: [form]
    ' Remarks: -
    Sub New(ByRef dbAdapter As Rendalor.DatabaseLibrary.Adapter)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.adp = dbAdapter
    End Sub
#End Region

    ' Description: Performs the extra initializations on the form
    ' Inputs: sender, e
    ' Output: -
    ' Remarks: -
    Private Sub frmShipUtility_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        Me.StatusLabel.Text = "Loading Model Number list..."
        ' DoEvents lets the status text paint before the blocking database query.
        Application.DoEvents()

        ' Set the cursor
        Me.Cursor = Cursors.WaitCursor

        ' Populate the model type combo box
        FillModelComboBox()

        Me.StatusLabel.Text = "Ready"
        Application.DoEvents()

        ' Restore the cursor
        Me.ProgressBar.Visible = False
        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' This only drops the reference. The adapter was handed in by the caller through the
    ''' constructor.
    ''' </summary>
    Private Sub frmShipUtility_Disposed(sender As Object, e As System.EventArgs) Handles Me.Disposed
        ' Dispose the adapter
        Me.adp = Nothing
    End Sub
#End Region

#Region "Control methods"
    ' Description: Performs a search for the specified unit for ship status.
    ' Inputs: sender, e
    ' Output: -
    ' Remarks: -
    Private Sub btnStart_Click(sender As System.Object, e As System.EventArgs) Handles btnStart.Click
        Try
            Me.StatusLabel.Text = "Loading Serial Number list..."
            Application.DoEvents()

            ' Set the cursor
            Me.Cursor = Cursors.AppStarting

            ' it's only used when user clicks 'stop searching'
            Me.stopSearching = False

            ' don't show a stop button when not searching. doh!
            If True Then
                With Me.btnStop
                    .Visible = True
                End With
            End If

            ' Disable the buttons
            Me.btnShip.Enabled = False
            Me.btnClose.Enabled = False
            Me.btnStart.Enabled = False
            Me.cmbModel.Enabled = False

            ' An empty S/N box searches every fully tested unit of the model. Otherwise only the
            ' typed serial is checked.
            If (String.IsNullOrEmpty(Me.cmbSN.Text)) Then
                Me.PopulateNonShippedSerials(Me.cmbModel.Text.Trim())
            Else
                ' initialize/clear the datagridview's grid
                InitializeDataGridView(Me.DataGridViewer)

                ' get the status
                Dim status As String = ""
                Dim failReason As String = ""
                Dim result As Boolean
                result = GetUnitStatus(status, Me.cmbModel.Text, Me.cmbSN.Text, failReason)

                ' The row is still added after a failed lookup and shows status "ERROR".
                If (result = False) Then
                    MsgBox(failReason, MsgBoxStyle.Exclamation, Me.cmbModel.Text)
                End If

                ' place a row in the grid
                Dim row() As String = New String() {False, Me.cmbSN.Text, status}
                Me.DataGridViewer.Rows.Add(row)

                For Each dgvr As DataGridViewRow In Me.DataGridViewer.Rows
                    ' Only rows whose status is exactly "PASSED" get an editable checkbox. Every
                    ' other row keeps the read-only setting of the column.
                    If (dgvr.Cells(DGV_COLUMN_NAME_STATUS).Value = "PASSED") Then
                        dgvr.Cells(0).ReadOnly = False
                    End If
                Next dgvr

                ' reset the datagridview
                Me.DataGridViewer.ResumeLayout()
            End If

            ' Hide the stop button
            If True Then
                With Me.btnStop
                    .Visible = False
                End With
            End If

            ' Enable the buttons
            Me.btnShip.Enabled = True
            Me.btnClose.Enabled = True
            Me.btnStart.Enabled = True
            Me.cmbModel.Enabled = True

            Me.StatusLabel.Text = "Ready"
            Application.DoEvents()

            ' Restore the cursor
            Me.ProgressBar.Visible = False
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            WriteLog("Error occured in btnStart_Click method: " & ex.Message, TraceEventType.Critical)
            Me.btnStop.Visible = False
            Me.btnShip.Enabled = True
            Me.btnClose.Enabled = True
            Me.btnStart.Enabled = True
            Me.cmbModel.Enabled = True
            Me.ProgressBar.Visible = False
            Me.Cursor = Cursors.Default
            MsgBox("Some error occured.", MsgBoxStyle.Critical, "Contact Support Group")
        End Try
    End Sub

    ' Description: Clears the grid when another serial number is selected.
    ' Inputs: sender, e
    ' Output: -
    ' Remarks: -
    Private Sub cmbSN_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles cmbSN.SelectedIndexChanged
        ' Changing serial clears rows that belonged to the previous selection.
        DataGridViewer.Rows.Clear()
    End Sub

    ' Description: Ships all checked units in the grid
    ' Inputs: sender, e
    ' Output: -
    ' Remarks: -
    Private Sub btnShip_Click(sender As System.Object, e As System.EventArgs) Handles btnShip.Click
        Dim atLeastOneUnitShipped As Boolean = False
        For Each dgvr As DataGridViewRow In Me.DataGridViewer.Rows
            ' A fresh row holds the string "False", which CBool parses. A row the user ticked
            ' holds a Boolean.
            If (CBool(dgvr.Cells(0).Value)) Then
                ' set the sentinel flag to True
                atLeastOneUnitShipped = True

                ' ship the unit
                If (Me.ShipProduct(dgvr.Cells(DGV_COLUMN_NAME_SERIAL_NUMBER).Value.ToString(), Me.cmbModel.Text) = False) Then
                    ' Shipping stops at the first failure. Rows checked above it are already
                    ' shipped, and rows below it are not attempted.
                    Exit For
                End If
            End If
        Next

        ' refresh
        If (atLeastOneUnitShipped) Then
            ' Reloading via the model handler clears the grid and the S/N list, so shipped units
            ' drop out of view. The grid stays empty until the next search.
            Me.cmbModel_SelectedIndexChanged(sender, e)
        End If
    End Sub

    ' Description: Closes the 'Ship Utility' form.
    ' Inputs: sender, e
    ' Output: -
    ' Remarks: -
    Private Sub btnClose_Click(sender As System.Object, e As System.EventArgs) Handles btnClose.Click
        ' Dispose closes the form, which also raises the Disposed handler.
        Me.Dispose()
    End Sub

    ' Description: Stops searching for 'passed' units.
    ' Inputs: sender, e
    ' Output: -
    ' Remarks: -
    Private Sub btnStop_Click(sender As System.Object, e As System.EventArgs) Handles btnStop.Click
        Me.stopSearching = True
    End Sub

    ' Description: Populates the serial numbers respective to the given model number
    ' Inputs: sender, e
    ' Output: -
    ' Remarks: -
    Private Sub cmbModel_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbModel.SelectedIndexChanged
        ' Clear everything
        Me.cmbSN.Items.Clear()
        Me.DataGridViewer.Rows.Clear()
        ' Clearing the S/N text makes Start Search go the all-units path.
        Me.cmbSN.Text = ""

        Dim tableSN As New DataTable
        Dim result As Boolean = False

        result = Me.adp.GetSerialNumberFromModel(tableSN, cmbModel.Text, DatabaseLibrary.Adapter.ProductStatus.FullyTested, False)
        If (result) Then
            Me.PopulateSerialNumberComboBox(tableSN)
        Else
            MsgBox("Failed to get S/N from database!", MsgBoxStyle.Critical, cmbModel.Text)
        End If
    End Sub

    ' Description: Populates the 'cmbSN' combo box
    ' Inputs: Reference of datatable class (tableSN)
    ' Output: -
    ' Remarks: -
    Private Sub PopulateSerialNumberComboBox(ByRef tableSN As DataTable)
        Try
            'fill it
            Dim strSerialNumber As New List(Of String)

            For Each dr As DataRow In tableSN.Rows
                ' Only the first column of each row is taken as the serial number.
                strSerialNumber.Add(dr.Item(0).ToString())
            Next dr

            ' sort the list
            strSerialNumber.Sort()

            Me.cmbSN.Items.AddRange(strSerialNumber.ToArray)

        Catch ex As Exception
            WriteLog("Error occured in PopulateSerialNumberComboBox method", TraceEventType.Critical)
            MsgBox("Error occured while Populating SerialNumber from ComboBox", MsgBoxStyle.Critical)
        End Try
    End Sub

    ' Description: Shows the 'Status Viewer' of the current unit.
    ' Inputs: sender, e
    ' Output: -
    ' Remarks: Also must be visible only for after-shipment state of the unit.
    Private Sub DataGridViewer_CellClick(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridViewer.CellClick
        ' check if Don't Know cell was selected
        If (e.RowIndex >= 0 AndAlso TypeOf DataGridViewer.Columns(e.ColumnIndex) Is DataGridViewButtonColumn) Then
            Me.Cursor = Cursors.WaitCursor

            Dim modelNumber As String = Me.cmbModel.Text
            Dim serialNumber As String = DataGridViewer(DGV_COLUMN_NAME_SERIAL_NUMBER, e.RowIndex).Value.ToString().Trim()

            Dim groupDesc As String
            Dim measDesc As String
            Dim TestStatus As String
            Dim TestStatusList As String

            ' Fill the table with meas specs and results
            Dim tableSpecs As New DataTable
            Dim tableResults As New DataTable
            Dim failReason As String = ""
            If (Me.GetTestSpecsAndResults(modelNumber, serialNumber, tableSpecs, tableResults, , failReason) = False) Then
                MsgBox(failReason, MsgBoxStyle.Exclamation, modelNumber + ": S/N " + serialNumber)
                Me.Cursor = Cursors.Default
                Me.StatusLabel.Text = "Ready"
                Application.DoEvents()
                Exit Sub
            End If

            Me.StatusLabel.Text = "Getting test results for S/N: " + serialNumber + "..."
            Application.DoEvents()

            ' init progressbar
            Dim currentRowCtr As Integer = 0
            Me.ProgressBar.Visible = True

            ' Output the measurements and specs
            Dim frm As New frmTestStatusViewer
            frm.lblModelSerialNumber.Text = modelNumber + " (S/N: " + serialNumber + ")"
            frm.lvResults.Items.Clear()
            Me.InitializeListView(frm.lvResults)

            currentRowCtr = 0
            For Each dr As DataRow In tableSpecs.Rows
                currentRowCtr += 1
                ' VB's / divides as floating point, so 1 of 3 rows gives 33 and the last row gives
                ' 100.
                Me.ProgressBar.Value = CInt(currentRowCtr / tableSpecs.Rows.Count() * 100)
                groupDesc = dr.Item("GroupDescription")
                TestStatus = dr.Item("Test")
                TestStatusList = dr.Item("TestDescription")
                measDesc = dr.Item("Measurement")
                Dim measDescList As String = dr.Item("MeasurementDescription")

                ' Get results for the selected unit.
                ' first fill the spec
                frm.lvResults.Items.Add(groupDesc & "_" & TestStatus & "_" & measDesc, groupDesc, "")
                frm.lvResults.Items(groupDesc & "_" & TestStatus & "_" & measDesc).SubItems.Add(TestStatusList)
                frm.lvResults.Items(groupDesc & "_" & TestStatus & "_" & measDesc).SubItems.Add(measDescList)
                ' Subitem 3 starts as "MORE" and stays so when no result arrives. The PASS/FAIL
                ' update below relies on this index.
                frm.lvResults.Items(groupDesc & "_" & TestStatus & "_" & measDesc).SubItems.Add("MORE")
            Next dr

            For Each dr As DataRow In tableResults.Rows
                groupDesc = dr.Item("GroupDescription")
                TestStatus = dr.Item("Test")
                TestStatusList = dr.Item("TestDescription")
                measDesc = dr.Item("Measurement")

                If (frm.lvResults.Items.ContainsKey(groupDesc & "_" & TestStatus & "_" & measDesc)) Then
                    ' When several result rows share a key, the last one read decides the status
                    ' shown.
                    If dr.Item("Passed") Then
                        frm.lvResults.Items(groupDesc & "_" & TestStatus & "_" & measDesc).SubItems(3).Text = "PASS"
                        frm.lvResults.Items(groupDesc & "_" & TestStatus & "_" & measDesc).ForeColor = Color.Green
                        frm.lvResults.Items(groupDesc & "_" & TestStatus & "_" & measDesc).ImageIndex = 0
                    Else
                        frm.lvResults.Items(groupDesc & "_" & TestStatus & "_" & measDesc).SubItems(3).Text = "FAIL"
                        frm.lvResults.Items(groupDesc & "_" & TestStatus & "_" & measDesc).ForeColor = Color.Red
                        frm.lvResults.Items(groupDesc & "_" & TestStatus & "_" & measDesc).ImageIndex = 1
                    End If
                End If
            Next dr

            Me.CreateListViewGroups(frm.lvResults)
            ' This blocks until the viewer is closed, then the status bar and cursor are reset.
            frm.ShowDialog()
            frm.Dispose()

            Me.StatusLabel.Text = "Ready"
            Me.ProgressBar.Visible = False
            Me.Cursor = Cursors.Default
            Application.DoEvents()
        End If
    End Sub

    ' Description: Changes the font-color of the row to green if the unit is in "PASSED" state
    ' Inputs: sender, e
    ' Output: -
    ' Remarks: -
    Private Sub DataGridViewer_CellFormatting(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DataGridViewer.CellFormatting
        ' This runs for every painted cell and compares case-insensitively. The status cell is
        ' always filled when a row is added.
        If (DataGridViewer.Rows(e.RowIndex).Cells(DGV_COLUMN_NAME_STATUS).Value.ToString().ToUpper() = "PASSED") Then
            DataGridViewer.Rows(e.RowIndex).DefaultCellStyle.ForeColor = Color.Green
        Else
            DataGridViewer.Rows(e.RowIndex).DefaultCellStyle.ForeColor = Color.Black
        End If
    End Sub
#End Region

#Region "Private functions"
    ' Description: Populates the model types available in database
    ' Inputs: -
    ' Output: -
    ' Remarks: Does not include the "DESIGN" model.
    Private Sub FillModelComboBox()
        Dim dt As New DataTable
        If (Not Me.adp.GetProductModels(dt)) Then
            MsgBox("Failed to get product models from database", MsgBoxStyle.Exclamation, "Database Query Failed")
            Exit Sub
        End If

        'Clean
        Me.cmbModel.Text = vbNullString
        Me.cmbModel.Items.Clear()

        'Fill
        For Each dr As DataRow In dt.Rows
            ' DESIGN is excluded whatever its letter case.
            If (Not dr.Item("ModelDescription").ToString().ToUpper() = "DESIGN") Then
                Me.cmbModel.Items.Add(dr.Item("ModelDescription"))
            End If
        Next dr
    End Sub

    ' Description: Populates the DataGridView, i.e. fully tested or hold units
    ' Inputs: modelNumber
    ' Output: -
    ' Remarks: -
    Private Sub PopulateNonShippedSerials(ByVal modelNumber As String)
        ' get the list of serial numbers
        Dim tableSN As New DataTable
        If (Not Me.adp.GetSerialNumberFromModel(tableSN, modelNumber, DatabaseLibrary.Adapter.ProductStatus.FullyTested, False)) Then
            MsgBox("Failed to get S/N from database!", MsgBoxStyle.Exclamation, modelNumber)
            Exit Sub
        End If

        ' initialize/clear the datagridview's grid
        InitializeDataGridView(Me.DataGridViewer)

        ' With no units, the grid keeps its new columns and no rows, and the progress bar is not
        ' shown.
        If (tableSN.Rows.Count = 0) Then
            Me.StatusLabel.Text = "Ready"
            Application.DoEvents()
            Exit Sub
        End If

        Me.DataGridViewer.SuspendLayout()

        ' start the search
        Me.StatusLabel.Text = "Getting unit(s) status..."
        Application.DoEvents()

        ' initialize the progress bar
        Dim delta As Single = 98 / tableSN.Rows.Count()
        Dim value As Single = 1
        Me.ProgressBar.Visible = True
        Me.ProgressBar.Value = CInt(value)

        For Each dr As DataRow In tableSN.Rows
            ' check if searching stopped
            If (Me.stopSearching) Then
                Exit For
            End If

            ' get the status of the unit
            Dim serialNumber As String = dr.Item(0).ToString()
            Dim status As String = ""
            Dim failReason As String = ""
            ' A failed lookup ends the whole search, leaving the rows gathered so far.
            If (Not GetUnitStatus(status, modelNumber, serialNumber, failReason)) Then
                MsgBox(failReason, MsgBoxStyle.Exclamation, modelNumber)
                Exit For
            End If

            ' add the unit to dgview
            Dim row() As String = New String() {False, serialNumber, status}
            Me.DataGridViewer.Rows.Add(row)

            ' add the progressbar's value
            value += delta
            Me.ProgressBar.Value = CInt(value)
            Application.DoEvents()
        Next dr


        ' sort the dataview
        Me.DataGridViewer.Sort(Me.DataGridViewer.Columns(DGV_COLUMN_NAME_SERIAL_NUMBER), System.ComponentModel.ListSortDirection.Ascending)

        For Each dgvr As DataGridViewRow In Me.DataGridViewer.Rows
            If (dgvr.Cells(DGV_COLUMN_NAME_STATUS).Value = "PASSED") Then
                dgvr.Cells(0).ReadOnly = False
            End If
        Next dgvr

        ' reset the datagridview
        Me.DataGridViewer.ResumeLayout()
    End Sub

    ' Description: Initializes the DataGridView object
    ' Inputs: ref dgView: Datagridview object
    ' Output: -
    ' Remarks: -
    Private Sub InitializeDataGridView(ByRef dgView As DataGridView)
        ' clear the datagridview
        dgView.Rows.Clear()
        dgView.Columns.Clear()

        ' allocate a checkbox column in dgview
        Dim ChcekBoxColumn = New DataGridViewCheckBoxColumn
        With ChcekBoxColumn
            .Width = 20
            ' The column starts read-only so that nothing can be ticked unless its row was
            ' unlocked as "PASSED". Code elsewhere finds this column by index 0.
            .ReadOnly = True
            .SortMode = DataGridViewColumnSortMode.NotSortable
        End With
        dgView.Columns.Add(ChcekBoxColumn)

        ' allocate serial-number column in dgview
        Dim SerialNumberColumn = New DataGridViewTextBoxColumn
        With SerialNumberColumn
            .Name = DGV_COLUMN_NAME_SERIAL_NUMBER
            .HeaderText = "Serial Number"
            .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            .ReadOnly = True
            ' NotSortable only stops header clicks. The programmatic Sort after a search still
            ' orders rows by serial.
            .SortMode = DataGridViewColumnSortMode.NotSortable
        End With
        dgView.Columns.Add(SerialNumberColumn)

        ' allocate ship-status column in dgview
        Dim ShipStatusColumn = New DataGridViewTextBoxColumn
        With ShipStatusColumn
            .Name = DGV_COLUMN_NAME_STATUS
            .HeaderText = DGV_COLUMN_NAME_STATUS
            .Width = 100
            .SortMode = DataGridViewColumnSortMode.NotSortable
        End With
        dgView.Columns.Add(ShipStatusColumn)

        'allocate a button column
        Dim ResultColumn = New DataGridViewButtonColumn
        With ResultColumn
            .Width = 20
            .SortMode = DataGridViewColumnSortMode.NotSortable
        End With
        dgView.Columns.Add(ResultColumn)
    End Sub

    ' Description: Gets the status for the unit
    ' Inputs: ref status: current status of unit, modelnumber, serialnumber
    '         ref failreason: reason why function may be fail to execute
    ' Output: boolean
    ' Remarks: -
    Private Function GetUnitStatus(ByRef status As String, modelNumber As String, serialNumber As String, Optional ByRef failReason As String = "") As Boolean
        ' "ERROR" is the value callers see whenever this returns False.
        status = "ERROR"

        ' Fill the table with meas specs and results
        Dim tableSpecs As New DataTable
        Dim tableResults As New DataTable
        Dim productStatus As Rendalor.DatabaseLibrary.Adapter.ProductStatus
        If (Me.GetTestSpecsAndResults(modelNumber, serialNumber, tableSpecs, tableResults, productStatus, failReason) = False) Then
            Return False
        End If

        ' check if the unit is 'HOLD'
        If (productStatus = DatabaseLibrary.Adapter.ProductStatus.Hold) Then
            status = "HOLD"
            Return True
        End If

        ' check the unit's status
        If (tableResults.Rows.Count() >= tableSpecs.Rows.Count()) Then
            For Each dr As DataRow In tableSpecs.Rows
                ' define the search criteria
                Dim searchQuery As String = _
                    "Test='" & dr.Item("Test").ToString().Replace("'", "''") & _
                    "' AND Measurement='" & dr.Item("Measurement").ToString().Replace("'", "''") & _
                    "' AND GroupDescription='" & dr.Item("GroupDescription").ToString().Replace("'", "''") & "'"

                ' lookup the results
                Dim foundRows() As DataRow = tableResults.Select(searchQuery)
                ' A spec counts as passed only when exactly one result row matches its Test,
                ' Measurement and GroupDescription and that row's Passed is true. No match, or two
                ' or more matches, gives "MORE".
                If ((foundRows.Length() <> 1) OrElse (Not CBool(foundRows(0).Item("Passed")))) Then
                    status = "MORE"
                    Return True
                End If
            Next dr

            ' if program reached this point then it means all tests were passed
            status = "PASSED"
        Else
            status = "MORE"
        End If
        Return True
    End Function

    ' Description: Ships the unit... as the name says!
    ' Inputs: Model Number and Serial Number
    ' Output: -
    ' Remarks: -
    Private Function ShipProduct(extSerial As String, modelNumber As String) As Boolean
        ' get the product ID
        Dim tableProducts As New DataTable
        If (Not Me.adp.GetProductInformation(tableProducts, extSerial, modelNumber, DatabaseLibrary.Adapter.ProductStatus.FullyTested, "")) Then
            MsgBox("Failed to get product information" + ControlChars.NewLine + ControlChars.NewLine + "The unit " + modelNumber + " (S/N: " + extSerial + ") is NOT shipped.", MsgBoxStyle.Critical, modelNumber + " (S/N: " + extSerial + ")")
            Return False
        End If

        ' Exactly one product row is required. Zero or duplicate matches refuse to ship rather
        ' than pick a row.
        If (tableProducts.Rows.Count <> 1) Then
            MsgBox("Product information was unavailable" + ControlChars.NewLine + ControlChars.NewLine + "The unit " + modelNumber + " (S/N: " + extSerial + ") is NOT shipped.", MsgBoxStyle.Critical, modelNumber + " (S/N: " + extSerial + ")")
            Return False
        End If
        Dim productID As Long = tableProducts.Rows(0).Item("ProductID")

        ' marks the unit as shipped
        If (Not Me.adp.SetManufacturingField(productID, "ShippedDate", Now.ToString())) Then
            MsgBox("Failed to set 'Product Status' in Products table!" + ControlChars.NewLine + ControlChars.NewLine + "The unit with ProductID = " & productID & " is NOT shipped.", MsgBoxStyle.Critical, "Contact Support Group")
            Return False
        End If

        ' changes the status of unit to 'shipped'
        If (Not Me.adp.SetProductsField(productID, "ProductStatus", DatabaseLibrary.Adapter.ProductStatus.Shipped)) Then
            MsgBox("Failed to set 'Product Status' in Products table!" + ControlChars.NewLine + ControlChars.NewLine + "The unit with ProductID = " & productID & " is NOT shipped.", MsgBoxStyle.Critical, "Contact Support Group")
            Return False
        End If

        ' all done
        Return True
    End Function

    ' Description: Gets the test specification and the respective unit results
    ' Inputs: modelNumber, serialNumber, ref datatable for Test Specs and results
    '         ref productStatus returns the productStatus of the unit
    '         ref failReason returns the failure reason
    ' Output: boolean
    ' Remarks: -
    Private Function GetTestSpecsAndResults(modelNumber As String, serialNumber As String, ByRef tableSpecs As DataTable, ByRef measResults As DataTable, Optional ByRef productStatus As Rendalor.DatabaseLibrary.Adapter.ProductStatus = DatabaseLibrary.Adapter.ProductStatus.FullyTested, Optional ByRef failReason As String = "") As Boolean
        Me.StatusLabel.Text = "Getting test specifications and results..."
        Application.DoEvents()

        ' get the product options in case model has options
        Dim tableProducts As New DataTable
        If (Not adp.GetProductInformation(tableProducts, serialNumber, modelNumber, DatabaseLibrary.Adapter.ProductStatus.FullyTested, "Options,ProductStatus")) Then
            failReason = "Failed to get product information for " & modelNumber & " S/N: " & serialNumber & "!"
            Return False
        End If
        ' Zero rows is a failure. With several rows, only the first one's Options and
        ' ProductStatus are used.
        If (tableProducts.Rows.Count() = 0) Then
            failReason = "Product information unavailable for " & modelNumber & " S/N: " & serialNumber & "!"
            Return False
        End If
        Dim options As String = ""
        ' Options may be DBNull, in which case an empty string is passed on to the spec query.
        If (Not tableProducts.Rows(0).IsNull("Options")) Then
            options = tableProducts.Rows(0).Item("Options")
        End If
        ' This overwrites the caller's productStatus. Callers that omit the argument fall back to
        ' the FullyTested default, and the value is discarded.
        productStatus = CInt(tableProducts.Rows(0).Item("ProductStatus"))

        ' Get the product specifications
        tableSpecs = New DataTable
        If (Not Me.adp.GetAllRequiredProductTestSpecifications(tableSpecs, modelNumber, stnType, options, "*", True)) Then
            failReason = "Failed to get product test specifications for " & modelNumber & "(" & options & ")"
            Return False
        End If
        ' Rejecting an empty spec list keeps GetUnitStatus from reporting "PASSED" with nothing
        ' checked. It also keeps tableSpecs.Rows.Count above zero for the progress division in the
        ' viewer.
        If (tableSpecs.Rows.Count = 0) Then
            failReason = modelNumber & "(" & options & ") does not have a specifications list."
            Return False
        End If

        ' get the test results of the serial number
        measResults = New DataTable()
        ' The requested column list must include every column read later: Test, Measurement and
        ' GroupDescription for the lookup, Passed, and TestDescription for the viewer.
        If (Not Me.adp.GetMeasurementResultLatest(measResults, serialNumber, modelNumber, stnType, "Test,TestDescription,Measurement,MeasurementDescription,GroupDescription,Passed", 0, DatabaseLibrary.Adapter.ProductStatus.FullyTested)) Then
            failReason = "Failed to get latest results for " & modelNumber & " S/N: " & serialNumber & "!"
            Return False
        End If

        ' success
        Return True
    End Function

    ' Description: Initializes the ListView object
    ' Inputs: ListView object - lView
    ' Output: -
    ' Remarks: -
    Private Sub InitializeListView(lView As ListView)
        lView.Columns.Add("Group", 120, HorizontalAlignment.Left)
        lView.Columns.Add("Test", 250, HorizontalAlignment.Left)
        lView.Columns.Add("Measurement", 150, HorizontalAlignment.Left)
        lView.Columns.Add(DGV_COLUMN_NAME_STATUS, 60, HorizontalAlignment.Left)
        Return
    End Sub

    ' Description: Assigns the groups to respective list item
    ' Inputs: ListView object - lView
    ' Output: -
    ' Remarks: -
    Private Sub CreateListViewGroups(lView As ListView)
        Dim groupDictionary As New Dictionary(Of String, ListViewGroup)
        lView.Groups.Clear()

        For Each item As ListViewItem In lView.Items
            ' Subitem 0 is the item text, which is the group description. Groups are created in
            ' the order first seen.
            Dim groupDesc As String = item.SubItems(0).Text

            If (Not groupDictionary.ContainsKey(groupDesc)) Then
                groupDictionary.Add(groupDesc, New ListViewGroup(groupDesc, HorizontalAlignment.Left))
                lView.Groups.Add(groupDictionary(groupDesc))
            End If

            item.Group = groupDictionary(groupDesc)
        Next item
    End Sub

    ' Description: Write the error message to log
    ' Inputs: message
    ' Output: -
    ' Remarks: -
    Private Sub adapter_AdapterError(message As String) Handles adp.AdapterError
        WriteLog("Adapter Error: " & vbCrLf & "Description: " & message, TraceEventType.Error)
    End Sub
#End Region

End Class
