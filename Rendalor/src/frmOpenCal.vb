''' <summary>
''' Lists open calibrations in a grid that the user narrows with four combo boxes: model, serial
''' number, customer and reference. On load the table is fetched through the adapter, rows whose
''' model the license does not enable are removed, a revision column is added and the grid is
''' filled. populateGrid records the current combo texts, binds either the whole table or a filtered
''' copy, and sets column order and headers. It then refills the combo lists from the same filter,
''' so each list offers only values that still match the other boxes.
''' </summary>
Public Class frmOpenCal
    Const MODEL_DESC_COL_NAME As String = "Model"
    Const SERIAL_NUM_DESC_COL_NAME As String = "SerialNumber"
    Const CUSTOMER_DESC_COL_NAME As String = "Customer"
    Const RENDALOR_REF_REVISED_COL_NAME As String = "RendalorReference"

    Private adapter As DatabaseLibrary.Adapter
    Private tableCalibrations As DataTable
    ''' <summary>
    ''' Combo texts last applied by populateGrid; the SelectedIndexChanged handlers compare against
    ''' these to skip a rebuild when the text has not changed.
    ''' </summary>
    Dim gModel As String
    Dim gSerial As String
    Dim gCustomer As String
    Dim gRendalorRef As String

    Public Sub New(ByRef execAdapter As DatabaseLibrary.Adapter)
        InitializeComponent()
        CenterToParent()
        ' The adapter is kept for the lookups made while the form loads.
        adapter = execAdapter
    End Sub

    Private Sub frmOpenCal_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim row As DataRow
        Dim modelID As Long
        tableCalibrations = New DataTable
        Dim isSQL As Boolean = My.Settings.IsSQLAdapter

        ' On failure the form closes and returns, so no filtering or grid setup runs against an
        ' empty table.
        If Not adapter.GetOpenCalibrations(tableCalibrations, "") Then
            MsgBox("Failed to get Open Calibrations!", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Error")
            Me.Close()
            Return
        End If

        ' remove calibrations that are not allowed by the user's license
        For Each row In tableCalibrations.Rows
            ' Each row's model description is resolved to an ID so the license can be checked per
            ' model.
            If Not adapter.GetModelID(modelID, CStr(row("ModelDescription"))) Then
                Throw New Exception("Unknown error while filtering list of open calibrations")
            End If

            If Not myLicense.IsEnabledModelID(modelID) Then
                ' Delete only marks the row, so the For Each over Rows can keep enumerating.
                row.Delete()
            End If
        Next
        ' Removes the rows marked as deleted, so the later Copy, Select and DefaultView no longer
        ' see them.
        tableCalibrations.AcceptChanges()
        ' Adds the Revision column that populateGrid later sizes and relabels.
        frmMain.AddRevisionColumnToModelsDataTable(tableCalibrations, 2)
        populateGrid()
    End Sub

    Private Sub cmbModel_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles cmbModel.KeyDown
        If e.KeyCode = Keys.Enter Then
            populateGrid()
        End If
    End Sub

    Private Sub cmbModel_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbModel.SelectedIndexChanged
        If gModel.Equals(cmbModel.Text) Then
            Exit Sub
        End If
        populateGrid()
    End Sub

    Private Sub cmbSerial_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles cmbSerial.KeyDown
        If e.KeyCode = Keys.Enter Then
            populateGrid()
        End If
    End Sub

    Private Sub cmbSerial_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbSerial.SelectedIndexChanged
        If gSerial.Equals(cmbSerial.Text) Then
            Exit Sub
        End If
        populateGrid()
    End Sub

    Private Sub cmbCustomer_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles cmbCustomer.KeyDown
        If e.KeyCode = Keys.Enter Then
            populateGrid()
        End If
    End Sub

    Private Sub cmbCustomer_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbCustomer.SelectedIndexChanged
        If gCustomer.Equals(cmbCustomer.Text) Then
            Exit Sub
        End If
        populateGrid()
    End Sub

    Private Sub cmbRendalorRef_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles cmbRendalorRef.KeyDown
        If e.KeyCode = Keys.Enter Then
            populateGrid()
        End If
    End Sub

    Private Sub cmbRendalorRef_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbRendalorRef.SelectedIndexChanged
        If gRendalorRef.Equals(cmbRendalorRef.Text) Then
            Exit Sub
        End If
        populateGrid()
    End Sub

    Private Sub populateComboBoxes()
        Dim tableTemp As DataTable = New DataTable
        ' The filter is applied to a copy so that setting RowFilter and Sort leaves
        ' tableCalibrations.DefaultView, which the grid may be bound to, unchanged.
        tableTemp = tableCalibrations.Copy
        Dim viewCalibrations As DataView = New DataView
        viewCalibrations = tableTemp.DefaultView
        viewCalibrations.RowFilter = GetGridFilter()
        fillComboBox("ModelDescription", cmbModel, viewCalibrations)
        fillComboBox(SERIAL_NUM_DESC_COL_NAME, cmbSerial, viewCalibrations)
        fillComboBox(CUSTOMER_DESC_COL_NAME, cmbCustomer, viewCalibrations)
        fillComboBox(RENDALOR_REF_REVISED_COL_NAME, cmbRendalorRef, viewCalibrations)
    End Sub

    Private Sub fillComboBox(ByVal column As String, ByVal cmbBox As ComboBox, ByVal view As DataView)
        ' Sorting before ToTable(True, column) gives distinct values in ascending order.
        view.Sort = column & " asc"
        Dim tableUnique As DataTable = New DataTable
        tableUnique = view.ToTable(True, column)
        Dim row As DataRow
        cmbBox.Items.Clear()
        ' Adds a blank first entry so a filter can be cleared, unless the first sorted value is
        ' already empty. For the values "", "A" no extra blank is added; for "A", "B" the list
        ' becomes "", "A", "B".
        If tableUnique.Rows.Count = 0 OrElse tableUnique.Rows(0).Item(0) <> String.Empty Then
            cmbBox.Items.Add("")
        End If
        For Each row In tableUnique.Rows
            cmbBox.Items.Add(row(0))
        Next
    End Sub

    Private Sub populateGrid()
        gModel = cmbModel.Text
        gSerial = cmbSerial.Text
        gCustomer = cmbCustomer.Text
        gRendalorRef = cmbRendalorRef.Text

        ' With all four boxes empty, the grid binds to the full table's default view.
        If gModel.Equals(String.Empty) And gSerial.Equals(String.Empty) And gCustomer.Equals(String.Empty) And gRendalorRef.Equals(String.Empty) Then
            dgvCalibrationsGrid.DataSource = tableCalibrations.DefaultView
        Else
            ' Matching rows are imported into a clone, so the grid shows a separate table with the
            ' same columns.
            Dim rowsFiltered() As DataRow = tableCalibrations.Select(GetGridFilter())
            Dim tableFiltered As DataTable = New DataTable
            tableFiltered = tableCalibrations.Clone
            Dim row As DataRow
            For Each row In rowsFiltered
                tableFiltered.ImportRow(row)
            Next

            dgvCalibrationsGrid.DataSource = tableFiltered
        End If

        ' These column names must exist in the adapter's table or in the added Revision column;
        ' Columns(name) returns Nothing for an unknown name, and setting a property on it fails.
        dgvCalibrationsGrid.Columns("ModelDescription").DisplayIndex = 1
        dgvCalibrationsGrid.Columns("ModelDescription").HeaderText = "Model Description"
        dgvCalibrationsGrid.Columns(SERIAL_NUM_DESC_COL_NAME).DisplayIndex = 2
        dgvCalibrationsGrid.Columns(SERIAL_NUM_DESC_COL_NAME).HeaderText = "Serial Number"
        dgvCalibrationsGrid.Columns(CUSTOMER_DESC_COL_NAME).DisplayIndex = 3
        dgvCalibrationsGrid.Columns(RENDALOR_REF_REVISED_COL_NAME).DisplayIndex = 4
        dgvCalibrationsGrid.Columns(RENDALOR_REF_REVISED_COL_NAME).HeaderText = "Rendalor Reference"
        dgvCalibrationsGrid.Columns("CalStatus").Visible = False
        dgvCalibrationsGrid.Columns("Revision").Width = 50
        dgvCalibrationsGrid.Columns("Revision").HeaderText = "Rev."

        dgvCalibrationsGrid.ColumnHeadersVisible = True
        ' The combo lists are refilled after every grid change so they follow the current filter.
        populateComboBoxes()
    End Sub

    Private Function GetGridFilter() As String
        ' Each box becomes a prefix LIKE test with a trailing *, and quotes are doubled. Typing
        ' O'Br gives SerialNumber like 'O''Br*'. An empty box becomes '*', which matches any text
        ' value in that column.
        Return String.Format("ModelDescription like '{0}*' and SerialNumber like '{1}*' and Customer like '{2}*' and RendalorReference like '{3}*'", cmbModel.Text.Replace("'", "''"), cmbSerial.Text.Replace("'", "''"), cmbCustomer.Text.Replace("'", "''"), cmbRendalorRef.Text.Replace("'", "''"))
    End Function

End Class
