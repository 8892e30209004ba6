''' <summary>
''' Lets the user pick one calibration record from the calibration history of one or more databases
''' and hands the choice back through public getters. On load, it builds a list of adapters,
''' starting with the one given to the constructor, merges each database's non-aborted calibrations
''' into one table, and tags every row with its adapter's list position. It then fills the grid and
''' the model and serial combos. The model and serial fields hold the current filters, which the
''' combo handlers set and PopulateCalInfoGrid applies. Selecting a row refills the status combo; OK
''' and ViewData close the dialog only once that combo has text.
''' </summary>
Public Class frmSelectCalibration

    Private m_adapter As Rendalor.DatabaseLibrary.Adapter
    ''' <summary>
    ''' Index order matters: position 0 is always the adapter passed to the constructor, and the
    ''' DBIndex value stored in each row points back into this list.
    ''' </summary>
    Private databases As New List(Of Rendalor.DatabaseLibrary.Adapter)
    ''' <summary>
    ''' Merged rows from every database, built during Load; the grid, both combos and all filters
    ''' read from it.
    ''' </summary>
    Private calibrations As DataTable
    Private Const DB_INDEX As String = "DBIndex"

    Private model As String = ""
    Private serial As String = ""

    Private Sub frmSelectCalibration_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Cursor = Cursors.WaitCursor
        ConstructDatabaseList()

        Dim index As Integer = 0
        For Each db As Rendalor.DatabaseLibrary.Adapter In databases
            Dim calsToAdd As New DataTable()
            ' Rows with the aborted status are excluded here, so they never reach the grid.
            db.GetCalHistory(calsToAdd, String.Empty, String.Empty, "Customer,RendalorReference,CalDate,CalStatus,PreCalProductID,MidCalProductID,PostCalProductID, ModelDescription, Calibrations.SerialNumber", "CalStatus <> " & DatabaseLibrary.Adapter.CalibrationStatus.Aborted)
            calsToAdd.Columns.Add(DB_INDEX)
            'Copy the columns for the first db.
            If (index = 0) Then
                ' The clone copies only the schema, DBIndex included, so later databases' rows are
                ' imported into the first database's column layout.
                calibrations = calsToAdd.Clone()
            End If
            For Each calToAdd As DataRow In calsToAdd.Rows()
                ' For example, rows from the second adapter get 1, which GetDBAdapter later maps
                ' back to databases(1).
                calToAdd(DB_INDEX) = index
                calibrations.ImportRow(calToAdd)
            Next
            index += 1
        Next

        'If there are no rows, don't bother showing anything
        If (calibrations.Rows.Count = 0) Then
            Me.Cursor = Cursors.Default
            Exit Sub
        End If

        frmMain.AddRevisionColumnToModelsDataTable(calibrations, 8)    ' Add the Revision column to the calibrations datatable

        PopulateCalInfoGrid()

        'Populate the models

        Dim dv As New DataView()
        dv = calibrations.DefaultView
        dv.Sort = "ModelDescription asc"
        Dim modelTable As New DataTable
        modelTable = dv.ToTable(True, "ModelDescription")

        ' The leading blank item lets the user clear the model filter.
        cmbModel.Items.Add("")
        For Each model As DataRow In modelTable.Rows()
            cmbModel.Items.Add(model.Item(0))
        Next

        reportStartPage.Value = 3

        populateSNcombobox()
        Me.Width = 650
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub populateSNcombobox()
        Dim dv As New DataView()
        ' This is the table's shared DefaultView, not a copy, so its filter and sort also show in
        ' the grid whenever PopulateCalInfoGrid has bound the grid to DefaultView.
        dv = calibrations.DefaultView
        If model.Equals(String.Empty) Then
            dv.RowFilter = String.Empty
        Else
            ' Model matching is by prefix, so a model "AB" also lists serials of "ABC".
            dv.RowFilter = String.Format("ModelDescription like '{0}*'", model)
        End If
        dv.Sort = "SerialNumber asc"
        ' This local table hides the serial field of the same name; the field is not changed here.
        Dim serial As New DataTable
        serial = dv.ToTable(True, "SerialNumber")

        cmbSN.Items.Clear()
        cmbSN.Items.Add("")
        ' When no rows match, the upper bound is -1, which gives an empty array, and only the
        ' blank item remains.
        Dim sn(serial.Rows.Count - 1) As String
        For i As Integer = 0 To (serial.Rows.Count - 1)
            sn(i) = serial.Rows(i).Item("SerialNumber")
        Next
        cmbSN.Items.AddRange(sn)
    End Sub

    Private Sub ConstructDatabaseList()
        ' Clearing first keeps indexes starting at 0 with the constructor's adapter.
        databases.Clear()
        databases.Add(m_adapter)

        ' Add any extra mdb files that Service Mode files that might be in the Open mode database directory
        If ((modGlobal.InstallMode() = modGlobal.InstallModeEnum.Service Or modGlobal.InstallMode() = InstallModeEnum.Open) AndAlso m_adapter.TransactionType = Rendalor.DatabaseLibrary.Transaction.TransactionType.Old) Then
            Dim dbDir As String = System.IO.Path.GetDirectoryName(modGlobal.GetDatabaseNameFromSettings())
            ' With a configured name of "Cal.mdb", the pattern becomes "Cal_V*.mdb" and matches
            ' files such as "Cal_V2.mdb" in the same folder, searched at the top level only.
            Dim filter = System.IO.Path.GetFileNameWithoutExtension(My.Settings.DatabaseName) + "_V" + "*.mdb"
            For Each file As String In My.Computer.FileSystem.GetFiles(dbDir, FileIO.SearchOption.SearchTopLevelOnly, filter)
                ' Create an Adapter for this file
                databases.Add(New Rendalor.DatabaseLibrary.Adapter(Rendalor.DatabaseLibrary.Transaction.TransactionType.Old, file, "", "", "", "", False))
            Next
        End If
    End Sub

    Public Function GetDBAdapter() As Rendalor.DatabaseLibrary.Adapter
        ' The selection also replaces m_adapter, so later calls without a selection return the
        ' adapter of the last selected row.
        If (dgvCalInfoGrid.SelectedRows.Count > 0) Then
            Dim dbIndex As Integer = dgvCalInfoGrid.SelectedRows(0).Cells(DB_INDEX).Value
            m_adapter = databases(dbIndex)
        End If
        Return m_adapter
    End Function

    Public Function getModel() As String
        Dim theModel As String = String.Empty
        If (dgvCalInfoGrid.SelectedRows.Count > 0) Then
            ' Combines the row's model description with its revision column, which the Load step
            ' added.
            theModel = modGlobal.ModelDescriptionFromModelAndRevision(dgvCalInfoGrid.SelectedRows(0).Cells("ModelDescription").Value, dgvCalInfoGrid.SelectedRows(0).Cells("Revision").Value)
        End If
        Return theModel
    End Function

    Public Function getSN() As String
        Dim SerialNumber As String = String.Empty
        If (dgvCalInfoGrid.SelectedRows.Count > 0) Then
            SerialNumber = dgvCalInfoGrid.SelectedRows(0).Cells("SerialNumber").Value
        End If
        Return SerialNumber
    End Function

    Public Function getRendalorRef() As String
        Dim rendalorRef As String = String.Empty
        If (dgvCalInfoGrid.SelectedRows.Count > 0) Then
            rendalorRef = dgvCalInfoGrid.SelectedRows(0).Cells("RendalorReference").Value
        End If
        Return rendalorRef
    End Function

    Public Function getCustomer() As String
        Dim customer As String = String.Empty
        If (dgvCalInfoGrid.SelectedRows.Count > 0) Then
            customer = dgvCalInfoGrid.SelectedRows(0).Cells("Customer").Value
        End If
        Return customer
    End Function

    Public Function getCalDate() As Date
        Dim calDate As Date
        If (dgvCalInfoGrid.SelectedRows.Count > 0) Then
            ' With no selection, this returns the default Date value.
            calDate = dgvCalInfoGrid.SelectedRows(0).Cells("CalDate").Value
        End If
        Return calDate
    End Function

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        If Not cmbStatus.Text.Equals(String.Empty) Then
            ' Records which button closed the dialog, since both this handler and ViewData_Click
            ' return DialogResult.OK.
            lblChoice.Text = "OK_Button_Click"
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' The adapter is only stored here; the database list is built during Load.
    ''' </summary>
    Public Sub New(ByVal adapter As Rendalor.DatabaseLibrary.Adapter)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        m_adapter = adapter
    End Sub

    Private Sub cmbModel_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbModel.SelectedIndexChanged
        ' Skips reloading when the text already matches the active filter; choosing the blank item
        ' sets the model to an empty string, which removes the model filter.
        If Not model.Equals(cmbModel.Text) Then
            model = cmbModel.SelectedItem
            PopulateCalInfoGrid()
            populateSNcombobox()
        End If
    End Sub

    Private Sub cmbSN_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbSN.SelectedIndexChanged
        ' Only the grid is refreshed; the serial combo's list depends only on the model.
        If Not serial.Equals(cmbSN.Text) Then
            serial = cmbSN.SelectedItem
            PopulateCalInfoGrid()
        End If
    End Sub

    Private Sub PopulateCalInfoGrid()

        ' When both filters are empty, the grid is bound to the live DefaultView; otherwise it
        ' gets a separate copy of the matching rows.
        If (model.Equals(String.Empty) And serial.Equals(String.Empty)) Then
            dgvCalInfoGrid.DataSource = calibrations.DefaultView
        Else
            Dim filter As String
            If (model.Equals(String.Empty) And Not serial.Equals(String.Empty)) Then
                ' The serial uses "like" with no wildcard, so it matches exactly unless the value
                ' itself contains wildcard characters. The model gets a trailing "*" for prefix
                ' matching.
                filter = String.Format("SerialNumber like '{0}'", serial)
            ElseIf (Not model.Equals(String.Empty) And serial.Equals(String.Empty)) Then
                filter = String.Format("ModelDescription like '{0}*'", model)
            Else
                filter = String.Format("ModelDescription like '{0}*' and SerialNumber like '{1}'", model, serial)
            End If

            Dim rows As DataRow() = calibrations.Select(filter)
            Dim table As New DataTable
            ' Cloning keeps the DBIndex and Revision columns, so the getters work the same way on
            ' filtered rows.
            table = calibrations.Clone()
            For Each row As DataRow In rows
                table.ImportRow(row)
            Next
            dgvCalInfoGrid.DataSource = table
        End If
        ' These settings are reapplied after every rebinding, and each named column must exist in
        ' calibrations.
        dgvCalInfoGrid.Columns("CalDate").DisplayIndex = 1
        dgvCalInfoGrid.Columns("CalDate").HeaderText = "Calibration Date"
        dgvCalInfoGrid.Columns("Customer").Visible = False
        dgvCalInfoGrid.Columns("RendalorReference").Visible = False
        dgvCalInfoGrid.Columns("CalStatus").Visible = False
        dgvCalInfoGrid.Columns("PreCalProductID").Visible = False
        dgvCalInfoGrid.Columns("MidCalProductID").Visible = False
        dgvCalInfoGrid.Columns("PostCalProductID").Visible = False
        dgvCalInfoGrid.Columns(DB_INDEX).Visible = False

        'turn on the column headers
        dgvCalInfoGrid.ColumnHeadersVisible = True
        dgvCalInfoGrid.Columns("Revision").Visible = False

        ' re-name the displayed Column Headers
        dgvCalInfoGrid.Columns("ModelDescription").HeaderText = "Model Description"
        dgvCalInfoGrid.Columns("SerialNumber").HeaderText = "Serial Number"
        dgvCalInfoGrid.Columns("PreCalibrationType").Visible = False
        dgvCalInfoGrid.Columns("MidCalibrationType").Visible = False
        dgvCalInfoGrid.Columns("PostCalibrationType").Visible = False
        dgvCalInfoGrid.Columns("Cal Type").Visible = False  ' This is the joined PreCalibrationType, MidCalibrationType and PostCalibrationType columns

    End Sub

    Private Sub dgvCalInfoGrid_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvCalInfoGrid.SelectionChanged
        ' Runs on every selection change, including the ones caused by rebinding the grid.
        fillCmbStatus()
    End Sub

    Private Sub fillCmbStatus()
        cmbStatus.Items.Clear()
        ' "Pre-Cal" is always added, so the status combo is never empty after a refill.
        cmbStatus.Items.Add("Pre-Cal")

        Dim status As New List(Of String)

        If (dgvCalInfoGrid.SelectedRows.Count > 0) Then
            cmbStatus.Items.AddRange(status.ToArray())
        End If

        If (cmbStatus.Items.Count > 0) Then
            ' Selecting the first item gives cmbStatus text, which is the condition that
            ' OK_Button_Click and ViewData_Click check.
            cmbStatus.SelectedIndex = 0
        End If
    End Sub

    Private Sub ViewData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewData.Click
        If Not cmbStatus.Text.Equals(String.Empty) Then
            ' Leaves this handler's name in lblChoice so the caller can tell it apart from OK,
            ' since both return OK.
            lblChoice.Text = "ViewData_Click"
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

End Class
