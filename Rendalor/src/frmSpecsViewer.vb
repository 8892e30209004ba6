''' <summary>
''' Shows the test specifications of a product model in a grid and lets the user narrow them down.
''' The constructors store the adapter and an optional model; Load fills the model list, and the
''' View button or a preset model runs SetupBindingSources, which fills a DataTable and both check
''' lists, then SetViewerDataSource binds the grid and adds the link column. The check lists, the
''' select-all boxes and the toolbar text filter each rebuild the Filter on the shared
''' BindingSource. Clicking a "View" link opens a modal grid of that test's test points.
''' </summary>
Public Class frmSpecsViewer
    ''' <summary>
    ''' These names must match the aliases in the column list built in SetupBindingSources, because
    ''' rows and grid cells are looked up by them.
    ''' </summary>
    Private Const GROUP_DESC_COL_NAME As String = "Test Group"
    Private Const TEST_DESC_COL_NAME As String = "Test"
    ''' <summary>
    ''' TestID is not among the aliases, so it has to arrive with the other Tests columns.
    ''' </summary>
    Private Const TEST_ID_COL_NAME As String = "TestID"
    Private Const MEAS_DESC_COL_NAME As String = "Measurement"
    Private Const TEST_SPEC_UPPER_COL_NAME As String = "Upper Spec"
    Private Const TEST_SPEC_LOWER_COL_NAME As String = "Lower Spec"
    Private Const SPEC_UNIT_COL_NAME As String = "Unit"
    Private Const RESULT_TYPE_DESC_COL_NAME As String = "Result Type"
    ''' <summary>
    ''' Used both as the name of the added link column and as the Result Type text that marks a row
    ''' as having test points.
    ''' </summary>
    Private Const TP_COL_NAME As String = "TestPoints"

    Private m_adapter As DatabaseLibrary.Adapter
    Private m_ModelNumber As String

    ''' <summary>
    ''' The single binding source shared by the grid, the check-list filters and the toolbar filter,
    ''' so each of them overwrites the same Filter.
    ''' </summary>
    Private bndSrcSpecifications As New BindingSource

    ''' <summary>
    ''' Each holds an OR list for one check list; an empty string means that list adds no condition
    ''' when the two are combined.
    ''' </summary>
    Private testFilterString As String
    Private groupFilterString As String

    Sub New(ByVal adapter As DatabaseLibrary.Adapter)

        ' Llamada necesaria para el diseñador.
        InitializeComponent()

        ' Agregue código de inicialización después de la llamada a InitializeComponent().
        m_adapter = adapter
        ' Without a model the label starts blank and Load shows no data until View is pressed.
        Me.lblModelNumber.Text = ""
    End Sub

    Sub New(ByVal adapter As DatabaseLibrary.Adapter, ByVal modelNumber As String)

        ' Llamada necesaria para el diseñador.
        InitializeComponent()

        ' Agregue código de inicialización después de la llamada a InitializeComponent().
        m_adapter = adapter
        m_ModelNumber = modelNumber
        ' This only sets the combo's text; Load adds the model items later without changing it.
        cmbModel.Text = modelNumber
        lblModelNumber.Text = modelNumber
    End Sub

    Private Sub frmSpecsViewer_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Cursor = Cursors.WaitCursor

        Dim a As Object
        Dim pt As New DataTable

        ' The adapter fills pt and returns a value that is converted with CBool, so a failure
        ' shows the message and leaves the combo empty.
        a = m_adapter.GetProductModels(pt)

        If CBool(a) = True Then
            For Each rw As DataRow In pt.Rows
                cmbModel.Items.Add(rw("ModelDescription").ToString)
            Next rw
        Else
            MsgBox("Failed to get Model Number from database!", MsgBoxStyle.Critical, "Get Products Models")
        End If

        ' In VB a Nothing string compares equal to "", so a form built by the one-argument
        ' constructor skips this block.
        If m_ModelNumber <> "" Then
            SetupBindingSources(m_ModelNumber)
            SetViewerDataSource(bndSrcSpecifications)
        End If

        Cursor = Cursors.Default
    End Sub

    Private Sub SetupBindingSources(ByVal modelNumber As String)
        Try
            Dim pt As New DataTable("SpecsTable")
            Dim cl As String

            cl = _
                "GroupDescription AS [Test Group], " & _
                "TestDescription AS [Test], " & _
                "MeasurementDescription AS [Measurement], " & _
                "Test AS TestName, " & _
                "Measurement AS MeasurementName, " & _
                "ProductionSequence AS Sequence, " & _
                "TestSpecUpperLimit AS [Upper Spec], " & _
                "TestSpecLowerLimit AS [Lower Spec], " & _
                "SpecUnits AS [Unit], " & _
                "FlowDescription AS [Test Flow], " & _
                "ResultTypeDescription AS [Result Type], " & _
                "Specifications.SpecsID AS [Specs ID], " & _
                "Tests.*"

            ' Fills pt with one row per specification of the model, using the aliased column list
            ' above.
            m_adapter.GetAllProductTestSpecifications(pt, modelNumber, stnType, "", cl, True)

            'make a list of test names and group descriptions
            chkLstGroupDesc.Items.Clear()
            chkLstTestDesc.Items.Clear()

            For Each rw As DataRow In pt.Rows
                ' FindStringExact keeps each group and test name once, and each is added checked,
                ' so a fresh load shows every row.
                If chkLstGroupDesc.FindStringExact(CStr(rw(GROUP_DESC_COL_NAME))) = ListBox.NoMatches Then chkLstGroupDesc.Items.Add(rw(GROUP_DESC_COL_NAME), True)
                If chkLstTestDesc.FindStringExact(CStr(rw(TEST_DESC_COL_NAME))) = ListBox.NoMatches Then chkLstTestDesc.Items.Add(rw(TEST_DESC_COL_NAME), True)
            Next rw

            bndSrcSpecifications.DataSource = pt

            ' Sequence is the alias of ProductionSequence, so rows appear in production order.
            bndSrcSpecifications.Sort = "Sequence ASC"

        Catch ex As Exception
            ' Any failure is logged and reported; the lists may then be cleared while the old
            ' table stays bound.
            WriteLog(ex.ToString, TraceEventType.Error)
            MsgBox("Unexpected problem occurred. Please contact support group.", MsgBoxStyle.Critical, "Rendalor Test Executive")
        End Try
    End Sub

    Private Sub SetViewerDataSource(ByVal bindSource As BindingSource)
        Try
            ' Current is Nothing when the view holds no rows, for example when a filter matches
            ' nothing, and then the grid is left unchanged.
            If IsNothing(bindSource.Current) Then
                Return
            End If

            Dim addTestPointLinkColumn As Boolean = False

            ' Columns are cleared only when a different source is bound, so the link column is
            ' added once per source and not again on each filter change.
            If IsNothing(Me.DataGridViewer.DataSource) Then
                addTestPointLinkColumn = True
                Me.DataGridViewer.Columns.Clear()
            Else
                If Me.DataGridViewer.DataSource.Equals(bindSource) Then
                    addTestPointLinkColumn = False
                Else
                    addTestPointLinkColumn = True
                    Me.DataGridViewer.Columns.Clear()
                End If
            End If

            ' The columns generated for the table exist only after this assignment, which is why
            ' hiding and adding follow it.
            Me.DataGridViewer.DataSource = bindSource

            'hide these columns for they are meant only to be used for data manipulation
            If addTestPointLinkColumn = True Then
                ' These columns are used for lookups such as ResultTypeID in the click handler, so
                ' they stay in the grid but hidden.
                Dim columnsToHide As IList(Of String) = New String() {"TestName", "MeasurementName", "TestDescription", "MeasurementDescription", "Test1", "Measurement1", "GroupID", "TestListModID", "ResultTypeID", "TestFlowID"}

                For Each hiddenColnName As String In columnsToHide
                    Me.DataGridViewer.Columns(hiddenColnName).Visible = False
                Next hiddenColnName

                'Add the Test Point link column in the column listing
                AddLinkColumn()
            End If

            'Set the Test Point column cells' text
            SetupTestPointsCellText()

        Catch ex As Exception
            WriteLog(ex.ToString, TraceEventType.Error)
            MsgBox("Unexpected problem occurred. Please contact support group.", MsgBoxStyle.Critical, "Rendalor Test Executive")
        End Try
    End Sub

    Private Sub SetupTestPointsCellText()
        ' Runs after every rebind because a filter change can rebuild the rows and drop cell
        ' values set earlier.
        For i As Integer = 0 To DataGridViewer.Rows.Count - 1
            ' Only rows whose Result Type reads "TestPoints" get the link text; other link cells
            ' stay empty.
            If DataGridViewer(RESULT_TYPE_DESC_COL_NAME, i).Value = TP_COL_NAME Then
                With DataGridViewer(TP_COL_NAME, i)
                    .Value = "View"
                End With
            End If
        Next i
    End Sub

    Private Sub AddLinkColumn()
        Dim dgvLink As New DataGridViewLinkColumn

        With dgvLink
            .Name = TP_COL_NAME
            .HeaderText = "Test Points"
            ' Lets a clicked link change color.
            .TrackVisitedState = True
        End With

        Me.DataGridViewer.Columns.Add(dgvLink)

        Me.DataGridViewer.Columns(TP_COL_NAME).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

    End Sub

    Private Sub btnView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnView.Click
        ' An empty combo text does nothing, so the current grid and filters stay as they are.
        If cmbModel.Text <> "" Then
            m_ModelNumber = cmbModel.Text

            Call SetupBindingSources(m_ModelNumber)
            Call SetViewerDataSource(bndSrcSpecifications)

            DataGridViewer.AutoResizeColumns()

            lblModelNumber.Text = m_ModelNumber
            ' The filter strings are cleared first so the handlers that follow do not combine a
            ' filter from the previous model.
            testFilterString = ""
            groupFilterString = ""
            ' Setting Checked to a value it already has raises no CheckedChanged, so these lines
            ' only matter if a box was cleared.
            chkAllTest.Checked = True
            chkAllTestGroup.Checked = True
            ' Ends with no filter at all: the toolbar text is emptied and Clear sets Filter to
            ' Nothing.
            ToolStripButtonClear_Click(sender, e)
        End If
    End Sub

    Private Sub DataGridViewer_CellContentClick(ByVal sender As System.Object, ByVal e As DataGridViewCellEventArgs) Handles DataGridViewer.CellContentClick
        Try
            If Me.IsANonHeaderLinkCell(e) Then
                ' A link cell on a row that is not of type TestPoints is logged as an invalid
                ' ResultTypeID.
                If CInt(DataGridViewer("ResultTypeID", e.RowIndex).Value) = DatabaseLibrary.Adapter.TestResultType.TestPoints Then
                    Dim ID As Long = CLng(DataGridViewer(TEST_ID_COL_NAME, e.RowIndex).Value)
                    Dim test As String = CStr(DataGridViewer(TEST_DESC_COL_NAME, e.RowIndex).Value)
                    Dim meas As String = CStr(DataGridViewer(MEAS_DESC_COL_NAME, e.RowIndex).Value)

                    Dim a As Boolean
                    Dim pt As New DataTable

                    a = m_adapter.GetTestPoints(pt, ID)

                    If a = True Then
                        Dim f As New frmDataGridViewer
                        ' For ID 42, test "Leak" and measurement "Flow" the title reads "Test ID
                        ' #42: Leak (Flow)".
                        f.Text = "Test ID #" & ID.ToString & ": " & test & " (" & meas & ")"
                        f.DataGridView1.DataSource = pt
                        f.ShowDialog()
                        ' A form shown with ShowDialog is not disposed on close, so it is disposed
                        ' here.
                        f.Dispose()
                    End If
                Else
                    WriteLog("Invalid ResultTypeID (" & Me.DataGridViewer("ResultTypeID", e.RowIndex).Value.ToString & ")", TraceEventType.Error)
                    MsgBox("Unexpected problem occurred. Please contact support group.", MsgBoxStyle.Critical, "Rendalor Test Executive")
                    Exit Sub
                End If
            End If

        Catch ex As Exception
            WriteLog(ex.ToString, TraceEventType.Error)
            MsgBox("Unexpected problem occurred. Please contact support group.", MsgBoxStyle.Critical, "Rendalor Test Executive")
        End Try
    End Sub

    Private Function IsANonHeaderLinkCell(ByVal cellEvent As DataGridViewCellEventArgs) As Boolean
        ' RowIndex -1 is the header row, so clicking a link column header is ignored.
        If (TypeOf (Me.DataGridViewer.Columns(cellEvent.ColumnIndex)) Is DataGridViewLinkColumn) AndAlso (cellEvent.RowIndex <> -1) Then
            Return True
        End If

        Return False
    End Function

    Private Sub chkLstTestDesc_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkLstTestDesc.SelectedValueChanged
        testFilterString = ""

        If chkLstTestDesc.CheckedItems.Count = 0 Then
            ' With nothing checked the filter matches only rows whose Test is an empty string,
            ' which normally hides every row.
            testFilterString = "[Test] = ''"
        Else
            For Each strObj As String In chkLstTestDesc.CheckedItems
                ' Doubling single quotes keeps a name such as O'Ring a valid string literal in the
                ' filter expression.
                testFilterString &= "[Test] = '" & Replace(strObj, "'", "''") & "' OR "
            Next strObj

            If testFilterString <> "" Then
                ' Removes the trailing "OR " only; for A and B the result is "[Test] = 'A' OR
                ' [Test] = 'B' " with one space left.
                testFilterString = testFilterString.Remove(testFilterString.Length - 3, 3)
            End If
        End If

        If groupFilterString = "" Then
            bndSrcSpecifications.Filter = testFilterString
        Else
            ' Each OR list is wrapped in parentheses so the AND joins the two lists and not their
            ' last terms.
            bndSrcSpecifications.Filter = "(" & groupFilterString & ") AND (" & testFilterString & ")"
        End If

        SetViewerDataSource(bndSrcSpecifications)

        ' When select-all is on but some items are unchecked, the box shows the mixed state while
        ' Checked stays True, so no CheckedChanged is raised.
        If chkAllTest.Checked Then
            If chkLstTestDesc.CheckedItems.Count <> chkLstTestDesc.Items.Count Then
                chkAllTest.CheckState = CheckState.Indeterminate
            End If
        End If
    End Sub

    Private Sub chkLst_ItemCheck(ByVal sender As Object, ByVal e As ItemCheckEventArgs) Handles chkLstTestDesc.ItemCheck, chkLstGroupDesc.ItemCheck
        ' ItemCheck fires before the check state changes, so the rebuild is queued until after it.
        ' Only the selected item's toggle is handled; items checked while a list is filled or by
        ' the select-all boxes are rebuilt elsewhere.
        If e.Index <> CType(sender, CheckedListBox).SelectedIndex Then Return
        ' The handler is called through BeginInvoke with the list as sender, so it reads
        ' CheckedItems after the new state applies.
        If sender Is chkLstTestDesc Then
            Me.BeginInvoke(New EventHandler(AddressOf chkLstTestDesc_SelectedValueChanged), sender, EventArgs.Empty)
        Else
            Me.BeginInvoke(New EventHandler(AddressOf chkLstGroupDesc_SelectedValueChanged), sender, EventArgs.Empty)
        End If
    End Sub

    Private Sub chkLstGroupDesc_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkLstGroupDesc.SelectedValueChanged
        groupFilterString = ""

        If chkLstGroupDesc.CheckedItems.Count = 0 Then
            groupFilterString = "[Test Group] = ''"
        Else

            For Each strObj As String In chkLstGroupDesc.CheckedItems
                groupFilterString &= "[Test Group] = '" & Replace(strObj, "'", "''") & "' OR "
            Next strObj

            If groupFilterString <> "" Then
                groupFilterString = groupFilterString.Remove(groupFilterString.Length - 3, 3)
            End If
        End If

        If testFilterString = "" Then
            bndSrcSpecifications.Filter = groupFilterString
        Else
            bndSrcSpecifications.Filter = "(" & groupFilterString & ") AND (" & testFilterString & ")"
        End If

        SetViewerDataSource(bndSrcSpecifications)

        If chkAllTestGroup.Checked Then
            If chkLstGroupDesc.CheckedItems.Count <> chkLstGroupDesc.Items.Count Then
                chkAllTestGroup.CheckState = CheckState.Indeterminate
            End If
        End If
    End Sub

    Private Sub chkAllTestGroup_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAllTestGroup.CheckedChanged
        Dim i As Integer 'index counter
        If Me.chkAllTestGroup.Checked Then
            For i = 0 To chkLstGroupDesc.Items.Count - 1
                ' SetItemChecked raises ItemCheck, but chkLst_ItemCheck ignores every index other
                ' than the selected one, so the filter is built once at the end.
                chkLstGroupDesc.SetItemChecked(i, True)
            Next i
        Else
            For i = 0 To chkLstGroupDesc.Items.Count - 1
                chkLstGroupDesc.SetItemChecked(i, False)
            Next i
        End If
        ' Rebuilds the group filter once after all items have changed.
        chkLstGroupDesc_SelectedValueChanged(sender, e)
    End Sub

    Private Sub chkAllTest_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAllTest.CheckedChanged
        Dim i As Integer 'index counter
        If Me.chkAllTest.Checked Then
            For i = 0 To chkLstTestDesc.Items.Count - 1
                chkLstTestDesc.SetItemChecked(i, True)
            Next i
        Else
            For i = 0 To chkLstTestDesc.Items.Count - 1
                chkLstTestDesc.SetItemChecked(i, False)
            Next i
        End If
        chkLstTestDesc_SelectedValueChanged(sender, e)

    End Sub

    Private Sub ToolStripButtonApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonApply.Click
        ' Apply is used as a toggle; unchecked or an empty text clears the whole Filter, including
        ' any built from the check lists.
        If Not ToolStripButtonApply.Checked Then
            bndSrcSpecifications.Filter = Nothing
        ElseIf ToolStripTextBoxFilter.Text = "" Then
            bndSrcSpecifications.Filter = Nothing
        Else
            Dim fn As String

            ' The trimmed text is wrapped in % so a match anywhere in the group, test or
            ' measurement counts; any one of the three is enough.
            fn = _
                "[Test Group] LIKE '%" & EscapeLikeValue(ToolStripTextBoxFilter.Text.Trim) & "%' OR " & _
                "[Test] LIKE '%" & EscapeLikeValue(ToolStripTextBoxFilter.Text.Trim) & "%' OR " & _
                "[Measurement] LIKE '%" & EscapeLikeValue(ToolStripTextBoxFilter.Text.Trim) & "%'"

            bndSrcSpecifications.Filter = fn
        End If

        ' Rebinding sets the link text again for the rows left after filtering.
        SetViewerDataSource(bndSrcSpecifications)
    End Sub

    Private Sub ToolStripButtonClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonClear.Click
        ToolStripTextBoxFilter.Text = ""
        ' Unchecking first makes the call below take the branch that clears the Filter.
        ToolStripButtonApply.Checked = False

        ToolStripButtonApply_Click(sender, e)
    End Sub

    Private Sub ToolStripTextBoxFilter_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ToolStripTextBoxFilter.KeyPress
        ' Character 13 is Enter, which switches filtering on and applies it at once.
        If Asc(e.KeyChar) = 13 Then
            ToolStripButtonApply.Checked = True
            ToolStripButtonApply_Click(sender, e)
        ElseIf ToolStripButtonApply.Checked Then
            ' KeyPress fires before the character reaches the text box, so while filtering is on
            ' the update is queued to run after the text has changed.
            Me.BeginInvoke(New EventHandler(AddressOf ToolStripButtonApply_Click), sender, EventArgs.Empty)
        End If
    End Sub

End Class
