' Lets a user pick a product model, status and serial number, loads that unit's measurement
' results through the database adapter, and shows them in a grid that can be filtered, charted,
' exported to Excel or printed as a Crystal Reports document. Picking a model or status refills
' the serial list; picking a serial or pressing View goes through ViewReport, which rebuilds two
' binding sources (latest results and all results) in SetupBindingSources and binds one of them to
' the grid through SetViewerDataSource. Both binding sources always get the same Filter string, so
' toggling "Show All Results" keeps the current filter. The check-list handlers and the toolbar
' filter all write that one Filter property, so whichever ran last decides what is shown. The
' fields m_ModelNumber and m_SerialNumber hold the unit last loaded and feed the export sheet,
' chart titles and report caption.
Imports Microsoft.Office.Interop
Imports System.IO
Imports System.ComponentModel
Imports System.Xml.Xsl
Imports System.Xml
Imports System.Text
Imports CrystalDecisions.CrystalReports.Engine
Imports Rendalor.DatabaseLibrary
Public Class frmDataViewer
    
#Region "Class ENUMs"

    ''' <summary>
    ''' These names match the aliases in the select list built by SetupBindingSources. The grid
    ''' creates its columns from those aliases, and SetupViewerColumns, the check lists and the
    ''' filter strings look columns up by the same text, so renaming one means changing the alias
    ''' too.
    ''' </summary>
    Private Const GROUP_DESC_COL_NAME As String = "Test Group"
    Private Const TEST_DESC_COL_NAME As String = "Test"
    Private Const MEAS_DESC_COL_NAME As String = "Measurement"
    Private Const DATE_REVISED_COL_NAME As String = "Date Tested"
    Private Const TEST_SPEC_UPPER_COL_NAME As String = "Upper Spec"
    Private Const TEST_SPEC_LOWER_COL_NAME As String = "Lower Spec"
    Private Const RESULT_DESC_COL_NAME As String = "Result Description"
    Private Const SPEC_UNIT_COL_NAME As String = "Unit"
    Private Const RESULT_LOCATION_COL_NAME As String = "Location"
    Private Const RESULT_LOCATION_DESC_COL_NAME As String = "Location Description"
    Private Const FW_VER_COL_NAME As String = "FW Ver"
    Private Const TL_VER_COL_NAME As String = "Test Lib Ver"
    Private Const ATE_VER_COL_NAME As String = "ATE Ver"
    ''' <summary>
    ''' Names an unbound link column added by AddLinkColumn, not a database field. Export skips it
    ''' by header text, and cells in it read "View" or "Save" depending on the result type.
    ''' </summary>
    Private Const CHART_COL_NAME As String = "Chart"
    ''' <summary>
    ''' Compared with each subreport's SubreportName in btnViewReport_Click. A match gets the
    ''' test-point table, and every other subreport gets the latest-results table.
    ''' </summary>
    Private Const MFG_TEST_POINT_RESULTS_SUBREPORT_NAME As String = "TestPointResultsReport_Landscape.rpt"
#End Region

    ''' <summary>
    ''' Every database query in this form goes through this adapter, which is given to both
    ''' constructors.
    ''' </summary>
    Dim m_adapter As Rendalor.DatabaseLibrary.Adapter
    ''' <summary>
    ''' Set by the second constructor, ViewReport and btnViewReport_Click, and read by export, chart
    ''' titles and the report caption. These two fields may differ from what the combo boxes
    ''' currently show.
    ''' </summary>
    Dim m_ModelNumber As String
    Dim m_SerialNumber As String
    ''' <summary>
    ''' Hold the last expression each check list built. An empty string means that list adds no
    ''' condition. Each list's handler ANDs its own expression with the other one.
    ''' </summary>
    Dim testFilterString As String
    Dim groupFilterString As String
    ''' <summary>
    ''' Both sources live as long as the form. SetupBindingSources swaps in a new DataTable for each
    ''' unit, while the Filter property carries over until it is cleared.
    ''' </summary>
    Dim bndSrcLatestResults As New BindingSource()
    Dim bndSrcAllResults As New BindingSource()

    ''' <summary>
    ''' Leaves m_ModelNumber unset. In VB a Nothing string compares equal to "", so the Load handler
    ''' then skips binding until the user chooses a serial.
    ''' </summary>
    Public Sub New(ByVal adapter As Rendalor.DatabaseLibrary.Adapter)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        m_adapter = adapter

        lblModelSerialNumber.Text = ""
    End Sub
    ''' <summary>
    ''' Pre-fills the combo boxes so Load can bind the given unit at once. status must be a member
    ''' name of Adapter.ProductStatus, because later handlers parse cmbStatus.Text with Enum.Parse.
    ''' </summary>
    Public Sub New(ByVal adapter As Rendalor.DatabaseLibrary.Adapter, ByVal modelNumber As String, ByVal serialNumber As String, ByVal status As String)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        m_adapter = adapter
        m_ModelNumber = modelNumber
        cmbModel.Text = modelNumber
        m_SerialNumber = serialNumber
        cmbStatus.Text = status
        cmbSN.Text = serialNumber
        lblModelSerialNumber.Text = modelNumber & " (S/N: " & serialNumber & ")"

    End Sub

    ''' <summary>
    ''' Fills the model list first, then binds the results when a model was passed in. The view
    ''' shown depends on the "Show All Results" menu check at load time.
    ''' </summary>
    Private Sub frmDataViewer_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Cursor = Cursors.WaitCursor

        Dim retVal As Object, descriptionTable As DataTable
        descriptionTable = New DataTable()

        ' The result is held in an Object and compared to True. On failure only a message is
        ' shown, and loading goes on with an empty model list.
        retVal = m_adapter.GetProductModels(descriptionTable)

        If (retVal = True) Then
            For Each desc As DataRow In descriptionTable.Rows
                cmbModel.Items.Add(desc("ModelDescription").ToString())
            Next
        Else
            MsgBox("Failed to get Model Number from database!", MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "Get Products Models")
        End If

        ' True only for the four-argument constructor that received a non-empty model.
        If m_ModelNumber <> "" Then
            Call SetupBindingSources(m_ModelNumber, m_SerialNumber)
            If (ShowAllResultsToolStripMenuItem.Checked = True) Then
                Call SetViewerDataSource(DataGridViewer, bndSrcAllResults)
            Else
                Call SetViewerDataSource(DataGridViewer, bndSrcLatestResults)
            End If
        End If

        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Refills the serial list for the chosen model under the current status. cmbStatus.Text must
    ''' match a ProductStatus member exactly, since this parse has no ignore-case flag. An unmatched
    ''' text raises an exception that this handler does not catch.
    ''' </summary>
    Private Sub cmbModelNum_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbModel.SelectedIndexChanged
        Dim retVal As Boolean, tableSN As DataTable

        ' The list is cleared before querying, so a failed query leaves it empty and no serial
        ' from the previous model stays selectable.
        cmbSN.Items.Clear()
        cmbSN.Text = ""

        tableSN = New DataTable()
        retVal = m_adapter.GetSerialNumberFromModel(tableSN, cmbModel.Text, CType([Enum].Parse(GetType(Adapter.ProductStatus), cmbStatus.Text), Adapter.ProductStatus), False)

        If (retVal = True) Then

            Call PopulateSerialNumberComboBox(tableSN)
        Else
            MsgBox("Failed to get S/N from database!", MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, cmbModel.Text)
        End If
    End Sub

    Private Sub cmbSN_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbSN.SelectedIndexChanged
        ' If the Model number and serial number are selected, view the stored report.
        If (cmbModel.Text <> "" And cmbSN.Text <> "") Then
            Me.Cursor = Cursors.WaitCursor
            ' Lets the wait cursor appear before the database queries block the UI thread.
            Application.DoEvents()
            Call ViewReport(cmbModel.Text, cmbSN.Text)
            ' Runs after the new results are bound, so any filter left on the binding sources is
            ' dropped and the new serial shows unfiltered. The stored check-list filter strings
            ' are reset too.
            Call ToolStripButtonClear_Click(sender, e)
            testFilterString = ""
            groupFilterString = ""
            Me.Cursor = Cursors.Default
            Application.DoEvents()
        End If
    End Sub

    ''' <summary>
    ''' Does the same refill as the model handler, but only once a model has been typed or chosen.
    ''' Otherwise a status change does nothing.
    ''' </summary>
    Private Sub cmbStatus_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbStatus.SelectedIndexChanged
        If cmbModel.Text.Trim <> "" Then
            Dim retVal As Boolean, tableSN As DataTable

            cmbSN.Items.Clear()
            cmbSN.Text = ""

            tableSN = New DataTable()
            retVal = m_adapter.GetSerialNumberFromModel(tableSN, cmbModel.Text, CType([Enum].Parse(GetType(Adapter.ProductStatus), cmbStatus.Text), Adapter.ProductStatus), False)

            If (retVal = True) Then

                Call PopulateSerialNumberComboBox(tableSN)
            Else
                MsgBox("Failed to get S/N from database!", MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, cmbModel.Text)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Takes the first column of each row, so the serial number must be the first column the
    ''' adapter returns. Sorting is by string, not by number: "S10" and "S9" end up as "S10", "S9".
    ''' Duplicate values are kept.
    ''' </summary>
    Private Sub PopulateSerialNumberComboBox(ByRef tableSN As DataTable)
        Dim arr As New List(Of String)
        For Each row As DataRow In tableSN.Rows
            arr.Add(row(0).ToString())
        Next
        arr.Sort()
        cmbSN.Items.AddRange(arr.ToArray)
    End Sub


#Region "Data Viewer Events"
    ''' <summary>
    ''' Acts only on cells in the Chart link column, and picks the action from the row's hidden
    ''' ResultTypeID. A file series is plotted from a temp file, an XY test point is plotted from
    ''' the database, and text results are saved to disk. Any exception is logged and shown as a
    ''' generic message.
    ''' </summary>
    Private Sub DataGridViewer_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridViewer.CellContentClick
        Try
            If IsANonHeaderLinkCell(e) Then
                Dim testDescription As String = Me.DataGridViewer.Item(TEST_DESC_COL_NAME, e.RowIndex).Value
                Dim measurementDescription As String = Me.DataGridViewer.Item(MEAS_DESC_COL_NAME, e.RowIndex).Value
                ' ResultTypeID and MeasurementID stay in the grid as hidden columns (see
                ' SetViewerDataSource), which is what allows these lookups by name.
                Dim resultType As Adapter.TestResultType = DataGridViewer.Item("ResultTypeID", e.RowIndex).Value
                If resultType = Adapter.TestResultType.MEAS_FILE_DATA_SERIES Then
                    ' The stored bytes are first written to a fixed temp file, because
                    ' PlotMeasurementFile reads from a path. If that write fails an empty path
                    ' comes back, the reader below throws, and the Catch here reports it.
                    Dim measurementFile As String = GetMeasurementFile(Me.DataGridViewer.Rows(e.RowIndex))
                    PlotMeasurementFile(measurementFile, testDescription, measurementDescription)
                ElseIf resultType = Adapter.TestResultType.TEST_POINT_XY Then
                    Call PlotTestPointResults(DataGridViewer.Item("MeasurementID", e.RowIndex).Value, testDescription, measurementDescription)
                ElseIf resultType = Adapter.TestResultType.TEXT_DATA_SERIES Or _
                       resultType = Adapter.TestResultType.TEXT Then

                    ' Text results are written out byte for byte under a name the user chooses,
                    ' with no conversion. RestoreDirectory puts the working directory back after
                    ' the dialog closes.
                    Dim fileSaver As New SaveFileDialog()
                    fileSaver.Filter = "txt files (*.txt)|*.txt"
                    fileSaver.RestoreDirectory = True

                    If (fileSaver.ShowDialog = DialogResult.OK) Then
                        Dim file As String = fileSaver.FileName
                        ' DataBoundItem is the bound DataRowView, read late-bound by column name.
                        ' A DBNull file makes this cast throw, and the Catch below handles it.
                        Dim content() As Byte = DataGridViewer.Rows(e.RowIndex).DataBoundItem("MeasurementFile")

                        Dim fs As New FileStream(file, FileMode.Create, FileAccess.Write)
                        fs.Write(content, 0, content.Length)
                        fs.Close()
                    End If
                Else
                    ' Logs the numeric value of the unhandled type so it can be matched against
                    ' Adapter.TestResultType.
                    Call WriteLog("Invalid ResultTypeID (" & CInt(resultType).ToString & ")", TraceEventType.Error)
                    MsgBox("Unexpected problem occurred. Please contact support group.", MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "Rendalor Test Executive")
                    Exit Sub
                End If
            End If
        Catch ex As Exception
            Call WriteLog(ex.ToString, TraceEventType.Error)
            MsgBox("Unexpected problem occurred. Please contact support group.", MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "Rendalor Test Executive")
        End Try
    End Sub

    ''' <summary>
    ''' Colours the whole row green or red from its Passed value. It runs for every cell being
    ''' formatted, so the row style is set again for each cell in the row.
    ''' </summary>
    Private Sub DataGridViewer_CellFormatting(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DataGridViewer.CellFormatting

        If CBool(DataGridViewer.Rows(e.RowIndex).Cells("Passed").Value) Then
            DataGridViewer.Rows(e.RowIndex).DefaultCellStyle.ForeColor = Color.Green
        Else
            DataGridViewer.Rows(e.RowIndex).DefaultCellStyle.ForeColor = Color.Red
        End If

    End Sub

    Private Sub DataGridViewer_Sorted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataGridViewer.Sorted
        'The assumption is that the sort triggers a re-setup of the viewer.
        'Under the hood it seems as though the rows are left in cache until
        'the sort occurs.  The link column values are also lost in this respect.
        Call SetupChartCellText(DataGridViewer)
    End Sub
#End Region

    ''' <summary>
    ''' Reloads the selected unit like the serial combo does and clears the toolbar filter. Unlike
    ''' that handler, it leaves the stored check-list filter strings as they were.
    ''' </summary>
    Private Sub btnView_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnView.Click
        ' If the Model number and serial number are selected, view the stored report.
        If (cmbModel.Text <> "" And cmbSN.Text <> "") Then
            Me.Cursor = Cursors.WaitCursor
            Application.DoEvents()
            Call ViewReport(cmbModel.Text, cmbSN.Text)
            Call ToolStripButtonClear_Click(sender, e)
            Me.Cursor = Cursors.Default
            Application.DoEvents()
        End If
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Rebinds to whichever source matches the menu check after the click. Because the two sources
    ''' differ, SetViewerDataSource rebuilds the columns on every toggle, and the shared Filter
    ''' keeps the same rows selected.
    ''' </summary>
    Private Sub ShowAllResultsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowAllResultsToolStripMenuItem.Click
        If (ShowAllResultsToolStripMenuItem.Checked = True) Then
            Call SetViewerDataSource(DataGridViewer, bndSrcAllResults)

        Else
            Call SetViewerDataSource(DataGridViewer, bndSrcLatestResults)
        End If
    End Sub

    ''' <summary>
    ''' Copies the visible grid into a new Excel workbook and leaves Excel open for the user.
    ''' Nothing is saved. Failures are logged, the cursor is restored and a message is shown.
    ''' </summary>
    Private Sub ExportToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExportToolStripMenuItem.Click
        'Do not export chart column
        Try
            If (Me.DataGridViewer.RowCount > 0) Then
                Me.Cursor = Cursors.WaitCursor
                Application.DoEvents()
                ' Instantiate an Application object. 
                Dim myExcelApp As New Excel.Application()

                ' Create a workbook (workbooks.add doesn't take parameters in VBA) 
                Dim myWb As Excel.Workbook = myExcelApp.Workbooks.Add()

                ' Worksheets is 1-based in Excel, so Item(1) is the first sheet of the new
                ' workbook.
                Dim mySheet As Excel.Worksheet = myWb.Worksheets.Item(1)

                ' Built from the fields, not the combo boxes, so the sheet is named after the unit
                ' last loaded into the grid.
                Dim displayText As String = m_ModelNumber & "_" & m_SerialNumber

                ' Excel sheet names are limited to 31 characters. Keeping the tail keeps the
                ' serial number. For example, a 40-character name drops its first 9 characters.
                If displayText.Length > 31 Then
                    displayText = displayText.Substring(displayText.Length - 31)
                End If
                mySheet.Name = displayText
                With (mySheet)
                    .Range("A1").value = "Model Number:"
                    .Range("B1").value = m_ModelNumber
                    .Range("A1").Font.Bold = True
                    .Range("A2").value = "Serial Number:"
                    .Range("B2").value = m_SerialNumber
                    .Range("A2").Font.Bold = True
                    ' Columns are walked in collection order, not DisplayIndex order, and hidden
                    ' columns are included. Chr(65 + j) turns the index into a single letter:
                    ' column 0 is A and column 3 is D. This reaches only as far as Z.
                    For j = 0 To (DataGridViewer.ColumnCount - 1)
                        If (DataGridViewer.Columns(j).HeaderText <> CHART_COL_NAME) Then
                            .Range(CStr(Chr(65 + j)) & "4").Value = DataGridViewer.Columns(j).HeaderText
                            .Range(CStr(Chr(65 + j)) & "4").Font.Bold = True
                        End If
                    Next
                    ' Stops one before the last collection column. AddLinkColumn appends the Chart
                    ' column after the bound columns, so that is the one left out, and the header
                    ' test below skips it by name as well.
                    For j = 0 To (DataGridViewer.ColumnCount - 2) ' exclude last column because it is image column
                        For i = 0 To (DataGridViewer.RowCount - 1)
                            If (DataGridViewer.Columns(j).HeaderText <> CHART_COL_NAME) Then
                                ' Grid row 0 lands on sheet row 5, under the bold headers on row
                                ' 4. Rows are read in the grid's current sorted and filtered
                                ' order. DBNull values turn into empty text through ToString.
                                .Range(CStr(Chr(65 + j)) & (i + 5).ToString()).Value = Trim(DataGridViewer.Item(j, i).Value.ToString)
                            End If
                        Next i
                    Next j
                    .Columns.AutoFit()
                End With
                myExcelApp.Visible = True
                Me.Cursor = Cursors.Default
                Application.DoEvents()
            End If
        Catch ex As Exception
            Call WriteLog(ex.ToString, TraceEventType.Error)
            Me.Cursor = Cursors.Default
            Application.DoEvents()
            MsgBox("Unexpected problem occurred. Please contact support group.", MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "Rendalor Test Executive")
        End Try
    End Sub

    ''' <summary>
    ''' Builds a Crystal Reports document for the selected unit and opens it in a modeless viewer.
    ''' It uses its own queries and ignores the grid's filters. The Finally block puts the cursor
    ''' back whether the report opened, failed or was never attempted.
    ''' </summary>
    Private Sub btnViewReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnViewReport.Click
        Try
            If (cmbModel.Text <> "" And cmbSN.Text <> "") Then

                Me.Cursor = Cursors.WaitCursor
                Application.DoEvents()

                Dim report As Object
                ' Updates the shared fields, so a later export or chart uses this unit even if the
                ' grid was never reloaded.
                m_ModelNumber = cmbModel.Text
                m_SerialNumber = cmbSN.Text
                ' This parse ignores case, unlike the one in the combo handlers.
                Dim status As Adapter.ProductStatus = CType([Enum].Parse(GetType(Adapter.ProductStatus), cmbStatus.Text, True), Adapter.ProductStatus)

                Dim retDT_Latest As New DataTable
                ' Asks for all columns ("*"), so the report gets the raw database column names,
                ' not the aliases the grid uses. The returned success value is not checked.
                Dim retVal As Object = m_adapter.GetMeasurementResultLatest(retDT_Latest, m_SerialNumber, m_ModelNumber, GetStationTypeFromProductStatus(status), "*", 0, status)

                Dim productID As Int64
                Call m_adapter.GetProductID(productID, m_SerialNumber, m_ModelNumber, status)
                Dim retDT_Latest_TestPoints As New DataTable("TestPointResults")
                Call m_adapter.GetProductTestPointResults(retDT_Latest_TestPoints, productID, GetStationTypeFromProductStatus(status), "TestPoints.*, Specifications.*, TestPointResults.*, TestPointSet.*", False)
                report = New CrystalDecisions.CrystalReports.Engine.ReportDocument()

                ' The report file is looked up under a "Crystal Reports" folder beside the
                ' executable.
                Dim reportPath As String = Application.StartupPath & "\Crystal Reports\ManufacturingTestReport.rpt"

                report.Load(reportPath)

                report.SetDataSource(retDT_Latest)

                ' Walks every object in every section. Each subreport must be given its data
                ' separately, because SetDataSource on the main report does not reach them.
                For Each section As CrystalDecisions.CrystalReports.Engine.Section In report.ReportDefinition.Sections
                    For Each obj As CrystalDecisions.CrystalReports.Engine.ReportObject In section.ReportObjects
                        If obj.Kind = CrystalDecisions.Shared.ReportObjectKind.SubreportObject Then
                            Dim subrp As CrystalDecisions.CrystalReports.Engine.SubreportObject = _
                                    CType(obj, CrystalDecisions.CrystalReports.Engine.SubreportObject)
                            Dim subDoc As CrystalDecisions.CrystalReports.Engine.ReportDocument = _
                                    subrp.OpenSubreport(subrp.SubreportName)

                            If subrp.SubreportName = MFG_TEST_POINT_RESULTS_SUBREPORT_NAME Then
                                subDoc.SetDataSource(retDT_Latest_TestPoints)
                            Else
                                subDoc.SetDataSource(retDT_Latest)
                            End If

                        End If
                    Next
                Next

                ' Shown modeless, so several reports can be open at once while this form stays
                ' usable.
                Dim rpt As New frmReportViewer(report)
                rpt.Text = "Manufacturing Test Report (" & m_ModelNumber & " S/N: " & m_SerialNumber & ")"

                rpt.Show()
            End If
        Catch ex As Exception
            Call WriteLog(ex.ToString, TraceEventType.Error)
            MsgBox("Unexpected problem occurred. Please contact support group.", MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "Rendalor Test Executive")
        Finally
            Me.Cursor = Cursors.Default
            Application.DoEvents()
        End Try
    End Sub

    ''' <summary>
    ''' Displays the data on the screen in a data grid
    ''' </summary>
    ''' <param name="modelNumber">The instrument model number</param>
    ''' <param name="serialNumber">The S/N</param>
    ''' <remarks></remarks>
    Private Sub ViewReport(ByVal modelNumber As String, ByVal serialNumber As String)
        ' Order matters here. The fields are set, the sources are rebuilt for this unit, the
        ' chosen source is bound, then the label is set and both select-all boxes are checked.
        m_ModelNumber = modelNumber
        m_SerialNumber = serialNumber

        Call SetupBindingSources(m_ModelNumber, m_SerialNumber)

        If (ShowAllResultsToolStripMenuItem.Checked = True) Then
            Call SetViewerDataSource(DataGridViewer, bndSrcAllResults)

        Else
            Call SetViewerDataSource(DataGridViewer, bndSrcLatestResults)
        End If

        lblModelSerialNumber.Text = m_ModelNumber & " (S/N: " & m_SerialNumber & ")"

        'Set Test Description and Test Group Description Check All tick mark.
        chkAllTest.Checked = True
        chkAllTestGroup.Checked = True

    End Sub

    ''' <summary>
    ''' Sets the Data Viewer data source
    ''' </summary>
    ''' <param name="dgv">The Data Viewer that will display the data</param>
    ''' <param name="bindSource">The Data Source tied to the grid</param>
    ''' <remarks></remarks>
    Private Sub SetViewerDataSource(ByRef dgv As DataGridView, ByVal bindSource As BindingSource)

        Try
            dgv.SuspendLayout()

            ' A source with no current row, such as an empty table or a filter that matches
            ' nothing, ends the call here. The grid keeps its previous binding, and Chart text and
            ' layout are not refreshed.
            If IsNothing(bindSource.Current) Then
                'Can't set viewer data at this time
                Exit Sub
            End If

            Dim setupColumns As Boolean = False
            ' Columns are rebuilt only on the first bind or when switching between the two
            ' sources. Rebinding the same source, as the filter handlers do, keeps the existing
            ' columns and the Chart column.
            If IsNothing(dgv.DataSource) Then
                setupColumns = True
                ' Clearing removes the unbound Chart column as well, so AddLinkColumn must add it
                ' again after the new bound columns are generated.
                dgv.Columns.Clear()
            ElseIf dgv.DataSource.Equals(bindSource) Then
                setupColumns = False
            Else
                setupColumns = True
                dgv.Columns.Clear()
            End If

            dgv.DataSource = bindSource

            If setupColumns = True Then
                ' These columns stay in the grid but hidden, because the click and chart code
                ' reads them by name. Names not in the select list are skipped by the Contains
                ' check.
                Dim hiddenCols As IList(Of String) = _
                    New String() {"MeasurementID", "TestName", "MeasurementName", "MeasurementFile", "ResultTypeID", "OptionCode"}

                For Each hiddenCol In hiddenCols
                    If dgv.Columns.Contains(hiddenCol) = True Then
                        dgv.Columns(hiddenCol).Visible = False
                    End If
                Next

                Call AddLinkColumn(dgv)
            End If

            ' The Chart column is unbound, so its text is not kept by the data source and must be
            ' written again after every bind.
            Call SetupChartCellText(dgv)
            ' Needs every alias in SetupViewerColumns to exist as a column. A missing one throws,
            ' and the Catch here handles it.
            Call SetupViewerColumns(dgv)

        Catch ex As Exception
            Call WriteLog(ex.ToString, TraceEventType.Error)
            MsgBox("Unexpected problem occurred. Please contact support group.", MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "Rendalor Test Executive")
        Finally
            dgv.ResumeLayout()
        End Try

    End Sub

    ''' <summary>
    ''' Setup the 'Chart' column for the measurement file.
    ''' </summary>
    ''' <param name="dgv"></param>
    ''' <remarks></remarks>
    Private Sub AddLinkColumn(ByRef dgv As DataGridView)
        ' The column is added after the bound columns, which makes it last in the collection, the
        ' position the export relies on. TrackVisitedState shows clicked links in the visited
        ' colour.
        Dim column As New DataGridViewLinkColumn
        With column
            .Name = CHART_COL_NAME
            .HeaderText = CHART_COL_NAME
            .TrackVisitedState = True
        End With
        dgv.Columns.Add(column)
        dgv.Columns(CHART_COL_NAME).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
    End Sub

    ''' <summary>
    ''' Setup the binding sources for the Data Viewer
    ''' </summary>
    ''' <param name="modelNumber">The Instrument Model Number</param>
    ''' <param name="serialNumber">The S/N</param>
    ''' <remarks></remarks>
    Private Sub SetupBindingSources(ByVal modelNumber As String, ByVal serialNumber As String)

        Try
            Dim retDT_Latest As New DataTable("ResultsTable")
            Dim retDT_All As New DataTable("AllResultsTable")
            ' Despite its name, this is a column select list, not a row filter. Its aliases become
            ' the grid's column names and must match the constants at the top and the literals
            ' used in the filter strings. MeasurementID is table-qualified here.
            Dim latestFilter As String = "GroupDescription AS [Test Group]" _
                                    & ", TestDescription AS [Test]" _
                                    & ", MeasurementDescription AS [Measurement]" _
                                    & ", Test AS TestName" _
                                    & ", Measurement AS MeasurementName" _
                                    & ", ProductionSequence AS Sequence" _
                                    & ", DateRevised AS [Date Tested]" _
                                    & ", Passed, Result" _
                                    & ", ResultDescription AS [Result Description]" _
                                    & ", ResultLocation AS [Location]" _
                                    & ", ResultLocationDescription AS [Location Description]" _
                                    & ", TestSpecUpperLimit AS [Upper Spec]" _
                                    & ", TestSpecLowerLimit AS [Lower Spec]" _
                                    & ", SpecUnits AS [Unit]" _
                                    & ", Station" _
                                    & ", FirmwareVersion AS [FW Ver]" _
                                    & ", LibraryVersion AS [Test Lib Ver]" _
                                    & ", AMSVersion AS [ATE Ver]" _
                                    & ", MeasurementFile" _
                                    & ", ResultTypeID" _
                                    & ", Measurements.MeasurementID"

            Dim status As Adapter.ProductStatus = CType([Enum].Parse(GetType(Adapter.ProductStatus), cmbStatus.Text, True), Adapter.ProductStatus)

            ' The latest-results query also gets a station type derived from the status and a 0
            ' argument. The all-results query below takes neither.
            If Not m_adapter.GetMeasurementResultLatest(retDT_Latest, serialNumber, modelNumber, GetStationTypeFromProductStatus(status), latestFilter, 0, status) Then
                MsgBox("Failed to 'Get Measurement Result Latest' for " & modelNumber & " S/N: " & serialNumber & "!", MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "Setup Binding Sources")
                Exit Sub
            End If

            If Not m_adapter.GetMeasurementResult(retDT_All, serialNumber, modelNumber, latestFilter, status) Then
                MsgBox("Failed to 'Get Measurement Result' for " & modelNumber & " S/N: " & serialNumber & "!", MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "Setup Binding Sources")
                Exit Sub
            End If

            'Add Unique Test Group Description and Test Description to Check List Box  

            'First reset some lists
            chkLstGroupDesc.Items.Clear()
            chkLstTestDesc.Items.Clear()

            For Each dataRow As DataRow In retDT_Latest.Rows
                ' FindStringExact ignores case, so "Power" and "POWER" become one item. The '='
                ' filters that match them against a DataTable are also case-insensitive by
                ' default. New items are added checked, so every row passes at first.
                If chkLstGroupDesc.FindStringExact(dataRow(GROUP_DESC_COL_NAME)) = -1 Then
                    chkLstGroupDesc.Items.Add(dataRow(GROUP_DESC_COL_NAME), True)
                End If
                If chkLstTestDesc.FindStringExact(dataRow(TEST_DESC_COL_NAME)) = -1 Then
                    chkLstTestDesc.Items.Add(dataRow(TEST_DESC_COL_NAME), True)
                End If
            Next

            ' The Sort is set on each table's DefaultView, which the binding source shows.
            ' Ordering by Sequence and then Date Tested puts repeated runs of the same test next
            ' to each other, oldest first.
            bndSrcLatestResults.DataSource = retDT_Latest
            retDT_Latest.DefaultView.Sort = "Sequence ASC, [" & DATE_REVISED_COL_NAME & "] ASC"
            bndSrcAllResults.DataSource = retDT_All
            retDT_All.DefaultView.Sort = "Sequence ASC, [" & DATE_REVISED_COL_NAME & "] ASC"

        Catch ex As Exception
            Call WriteLog("Exception: " & ex.ToString & vbNewLine & "Message: " & ex.Message, TraceEventType.Error)
            MsgBox("Unexpected problem occurred. Please contact support group.", MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "Rendalor Test Executive")
        End Try

    End Sub

    ''' <summary>
    ''' Sets the 'View' and 'Save' text for the 'Chart' column
    ''' </summary>
    ''' <param name="dgv">The Data Viewer that needs the text to be set up</param>
    ''' <remarks></remarks>
    Private Sub SetupChartCellText(ByRef dgv As DataGridView)
        For i = 0 To DataGridViewer.Rows.Count - 1
            Dim resultType As Adapter.TestResultType = CType(DataGridViewer.Item("ResultTypeID", i).Value, Adapter.TestResultType)
            ' Test-point results always get "View", because their data comes from the database.
            ' File-series results get "View" only when a file is stored.
            If (resultType = Adapter.TestResultType.TEST_POINT_XY) Or (resultType = Adapter.TestResultType.MEAS_FILE_DATA_SERIES And _
                Not IsDBNull(dgv.Rows(i).DataBoundItem("MeasurementFile"))) Then
                'Insert View if file has data for x/y test
                Dim cellView As DataGridViewCell = dgv.Item(CHART_COL_NAME, i)
                cellView.Value = "View"
            End If
            If ((resultType = Adapter.TestResultType.TEXT_DATA_SERIES Or resultType = Adapter.TestResultType.TEXT) And _
                Not IsDBNull(dgv.Rows(i).DataBoundItem("MeasurementFile"))) Then
                'Insert Save if file has text data
                Dim cellSave As DataGridViewCell = dgv.Item(CHART_COL_NAME, i)
                cellSave.Value = "Save"
            End If
        Next
    End Sub

    ''' <summary>
    ''' Sets up look and feel of columns for Data Viewer
    ''' </summary>
    ''' <param name="dgv">The Data Viewer that needs to be setup</param>
    ''' <remarks></remarks>
    Private Sub SetupViewerColumns(ByRef dgv As DataGridView)
        'Setup display order
        dgv.Columns(GROUP_DESC_COL_NAME).DisplayIndex = 1
        dgv.Columns(GROUP_DESC_COL_NAME).Width = 90
        dgv.Columns(TEST_DESC_COL_NAME).DisplayIndex = 2
        dgv.Columns(TEST_DESC_COL_NAME).Width = 150
        dgv.Columns(MEAS_DESC_COL_NAME).DisplayIndex = 3
        dgv.Columns(MEAS_DESC_COL_NAME).Width = 150
        dgv.Columns("Sequence").DisplayIndex = 4
        dgv.Columns("Sequence").Width = 40
        dgv.Columns(DATE_REVISED_COL_NAME).DisplayIndex = 5
        dgv.Columns(DATE_REVISED_COL_NAME).Width = 110
        dgv.Columns("Passed").DisplayIndex = 6
        dgv.Columns("Passed").Width = 40
        dgv.Columns("Result").DisplayIndex = 7
        dgv.Columns("Result").Width = 60
        dgv.Columns(RESULT_DESC_COL_NAME).DisplayIndex = 8
        dgv.Columns(RESULT_DESC_COL_NAME).Width = 100
        dgv.Columns(CHART_COL_NAME).DisplayIndex = 9
        dgv.Columns(CHART_COL_NAME).Width = 40
        dgv.Columns(RESULT_LOCATION_COL_NAME).DisplayIndex = 10
        dgv.Columns(RESULT_LOCATION_COL_NAME).Width = 70
        dgv.Columns(RESULT_LOCATION_DESC_COL_NAME).DisplayIndex = 11
        dgv.Columns(RESULT_LOCATION_DESC_COL_NAME).Width = 100
        dgv.Columns(TEST_SPEC_UPPER_COL_NAME).DisplayIndex = 12
        dgv.Columns(TEST_SPEC_UPPER_COL_NAME).Width = 50
        dgv.Columns(TEST_SPEC_LOWER_COL_NAME).DisplayIndex = 13
        dgv.Columns(TEST_SPEC_LOWER_COL_NAME).Width = 50
        dgv.Columns(SPEC_UNIT_COL_NAME).DisplayIndex = 14
        dgv.Columns(SPEC_UNIT_COL_NAME).Width = 40
        dgv.Columns("Station").DisplayIndex = 15
        dgv.Columns("Station").Width = 100
        dgv.Columns(FW_VER_COL_NAME).DisplayIndex = 16
        dgv.Columns(FW_VER_COL_NAME).Width = 40
        dgv.Columns(TL_VER_COL_NAME).DisplayIndex = 17
        dgv.Columns(TL_VER_COL_NAME).Width = 110
        dgv.Columns(ATE_VER_COL_NAME).DisplayIndex = 18
        dgv.Columns(ATE_VER_COL_NAME).Width = 40
    End Sub

    ''' <summary>
    ''' Determines whether the cell's column is a Link Column and that the cell is not in the header
    ''' </summary>
    ''' <param name="cellEvent">The data grid event arguments containing the column/row index data</param>
    ''' <returns>True if the cell is a non-header link cell.  False otherwise</returns>
    ''' <remarks></remarks>
    Private Function IsANonHeaderLinkCell(ByVal cellEvent As DataGridViewCellEventArgs) As Boolean
        If ((TypeOf DataGridViewer.Columns(cellEvent.ColumnIndex) Is DataGridViewLinkColumn) AndAlso _
            (cellEvent.RowIndex <> -1)) Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Extracts the measurement file out the measurement file data row and saves out to a 'Temp.txt' file
    ''' </summary>
    ''' <param name="measurementFileRow">The data row holding the measurement file data</param>
    ''' <returns>The full path to the temp x/y data file</returns>
    ''' <remarks></remarks>
    Private Function GetMeasurementFile(ByVal measurementFileRow As DataGridViewRow) As String
        Dim fileName As String = IO.Path.Combine(GetATEDataFolder, "Temp.txt")
        Try
            Dim data() As Byte = measurementFileRow.DataBoundItem("MeasurementFile")
            Dim fs As New FileStream(fileName, FileMode.Create, FileAccess.Write)
            fs.Write(data, 0, data.Length)
            fs.Close()
            Return fileName
        Catch ex As Exception
            Call WriteLog(ex.ToString, TraceEventType.Error)
            MsgBox("Unexpected problem occurred. Please contact support group.", MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "Rendalor Test Executive")
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Plots the x/y data in the provided file
    ''' </summary>
    ''' <param name="measurementFile">The full path to the x/y data file</param>
    ''' <param name="testDescription">Text to be inserted into the Test Description for the chart display</param>
    ''' <param name="measurementDescription">Text to be inserted into the Measurement Description for the chart display</param>
    ''' <remarks></remarks>
    Private Sub PlotMeasurementFile(ByVal measurementFile As String _
                                   , ByVal testDescription As String, ByVal measurementDescription As String)
        Dim r As New StreamReader(measurementFile)
        Dim cnt As Integer = 0, i As Integer = 0
        Dim dataLine As String
        Dim header(0) As String
        Dim index As Integer

        ' Read file line by line
        Dim scrOffset As String() = Nothing
        Dim Y1Offset As String() = Nothing
        Dim YOffsets As String(,) = Nothing
        Dim Y2Spec As String() = Nothing
        Dim Y1Spec As String() = Nothing
        Dim firstTime As Boolean = True

        Try
        Do
            dataLine = r.ReadLine
            If Not dataLine Is Nothing Then
                ' Grows x and y by one slot per line. Values stay strings and are handed to
                ' frmChart as they are.
                ReDim Preserve scrOffset(cnt), Y1Offset(cnt)

                ' A line without commas gets x = cnt + 1, so the first line plots at x 1. Val
                ' reads the leading number and gives 0 for non-numeric text.
                If InStr(dataLine, ",") = 0 Then ' data is one column. No scrOffset is provided. Generate it
                    scrOffset(cnt) = cnt + 1
                    Y1Offset(cnt) = Val(Trim(Split(dataLine, ",")(0)))
                Else
                    If firstTime Then
                        header = Split(dataLine, ",")
                        index = header.GetUpperBound(0)
                        firstTime = False
                    End If
                    ' index is the upper bound of the first comma line's fields. A later line with
                    ' fewer fields makes the Split indexing throw, and the error reaches the click
                    ' handler.
                    Select Case index
                        Case 1
                            scrOffset(cnt) = Trim(Split(dataLine, ",")(0))
                            Y1Offset(cnt) = Trim(Split(dataLine, ",")(1))
                        Case 2
                            scrOffset(cnt) = Trim(Split(dataLine, ",")(0))
                            Y1Offset(cnt) = Trim(Split(dataLine, ",")(1))
                            ' A third field counts as a spec only if its header contains SPEC or
                            ' LIMIT. Its value then goes to the lower limit (Y1Spec) when its
                            ' header contains LOWER, and otherwise to the upper limit (Y2Spec).
                            If Trim(header(2)).ToUpper().Contains("SPEC") Or Trim(header(2)).ToUpper().Contains("LIMIT") Then
                                If Trim(header(2)).ToUpper().Contains("LOWER") Then
                                    ' The limit array grows only on lines that carry a value. A
                                    ' spec header sets a value on every line, so it stays as long
                                    ' as x and y.
                                    ReDim Preserve Y1Spec(cnt)
                                    Y1Spec(cnt) = Trim(Split(dataLine, ",")(2))
                                Else
                                    ReDim Preserve Y2Spec(cnt)
                                    Y2Spec(cnt) = Trim(Split(dataLine, ",")(2))
                                End If
                            End If
                        Case 3
                            scrOffset(cnt) = Trim(Split(dataLine, ",")(0))
                            Y1Offset(cnt) = Trim(Split(dataLine, ",")(1))
                            If Trim(header(2)).ToUpper().Contains("SPEC") Or Trim(header(2)).ToUpper().Contains("LIMIT") Then
                                ' With four fields there are two spec columns. If the header of
                                ' field 2 contains LOWER it is the lower limit and field 3 the
                                ' upper, otherwise the other way round.
                                ReDim Preserve Y1Spec(cnt), Y2Spec(cnt)
                                If Trim(header(2)).ToUpper().Contains("LOWER") Then
                                    Y1Spec(cnt) = Trim(Split(dataLine, ",")(2))
                                    Y2Spec(cnt) = Trim(Split(dataLine, ",")(3))
                                Else
                                    Y2Spec(cnt) = Trim(Split(dataLine, ",")(2))
                                    Y1Spec(cnt) = Trim(Split(dataLine, ",")(3))
                                End If
                            End If
                        ' Reached for 5 or more fields (index 4 and up). ReDim Preserve can only
                        ' grow the last dimension, so the first dimension stays index. Y series 0
                        ' to index-1 come from fields 1 to index, and slot index is left empty.
                        ' Example: 5 fields give index 4, with y rows 0 to 3.
                        Case Else
                            ReDim Preserve YOffsets(index, cnt)
                            scrOffset(cnt) = Trim(Split(dataLine, ",")(0))
                            For i = 0 To (index - 1)
                                YOffsets(i, cnt) = Trim(Split(dataLine, ",")(1 + i))
                            Next
                    End Select
                End If
                cnt = cnt + 1
            End If
        Loop While Not dataLine Is Nothing
        Finally
            r.Close()
        End Try
        ' index stays 0 when no line had a comma, so that case plots like two-column data with
        ' generated x.
        Select Case index
            Case 0, 1
                'Two column data. No spec. scrOffset is x second is y
                Dim chart As New frmChart(m_ModelNumber, m_SerialNumber, _
                                                  testDescription & vbNewLine & measurementDescription, _
                                                  "Y", _
                                                  scrOffset, Y1Offset, "Upper Limit", Nothing, _
                                                  "Lower Limit", Nothing)
                chart.Show()


            ' If header(2) holds neither SPEC nor LIMIT, no limit array is filled, none of these
            ' branches matches and no chart opens.
            Case 2
                'Three column. scrOffset is x, second is y, thrid is either lower or upper spec.
                If Y1Spec IsNot Nothing And Y2Spec Is Nothing Then
                    Dim chart As New frmChart(m_ModelNumber, m_SerialNumber, _
                                                      testDescription & vbNewLine & measurementDescription, _
                                                      "Y", _
                                                      scrOffset, Y1Offset, "Upper Limit", Nothing, _
                                                      "Lower Limit", Y1Spec)
                    chart.Show()
                ElseIf Y2Spec IsNot Nothing And Y1Spec Is Nothing Then
                    Dim chart As New frmChart(m_ModelNumber, m_SerialNumber, _
                                                      testDescription & vbNewLine & measurementDescription, _
                                                      "Y", _
                                                      scrOffset, Y1Offset, "Upper Limit", Y2Spec, _
                                                      "Lower Limit", Nothing)
                    chart.Show()

                ElseIf Y1Spec IsNot Nothing And Y2Spec IsNot Nothing Then
                    Dim chart As New frmChart(m_ModelNumber, m_SerialNumber, _
                                                      testDescription & vbNewLine & measurementDescription, _
                                                      "Y", _
                                                      scrOffset, Y1Offset, "Upper Limit", Y2Spec, _
                                                      "Lower Limit", Y1Spec)
                    chart.Show()
                End If


            ' A spec header fills both arrays together here, so only the last branch can match.
            ' Without one, no chart opens.
            Case 3
                If Y1Spec IsNot Nothing And Y2Spec Is Nothing Then
                    Dim chart As New frmChart(m_ModelNumber, m_SerialNumber, _
                                                      testDescription & vbNewLine & measurementDescription, _
                                                      "Y", _
                                                      scrOffset, Y1Offset, "Upper Limit", Nothing, _
                                                      "Lower Limit", Y1Spec)
                    chart.Show()
                ElseIf Y2Spec IsNot Nothing And Y1Spec Is Nothing Then
                    Dim chart As New frmChart(m_ModelNumber, m_SerialNumber, _
                                                      testDescription & vbNewLine & measurementDescription, _
                                                      "Y", _
                                                      scrOffset, Y1Offset, "Upper Limit", Y2Spec, _
                                                      "Lower Limit", Nothing)
                    chart.Show()

                ElseIf Y1Spec IsNot Nothing And Y2Spec IsNot Nothing Then
                    Dim chart As New frmChart(m_ModelNumber, m_SerialNumber, _
                                                      testDescription & vbNewLine & measurementDescription, _
                                                      "Y", _
                                                      scrOffset, Y1Offset, "Upper Limit", Y2Spec, _
                                                      "Lower Limit", Y1Spec)
                    chart.Show()
                End If


            ' Uses the frmChart overload that takes the two-dimensional y array and no axis label
            ' string.
            Case Else
                'scrOffset is x, all others are y's
                Dim chart As New frmChart(m_ModelNumber, m_SerialNumber, _
                                                  testDescription & vbNewLine & measurementDescription, _
                                                  scrOffset, YOffsets, "Upper Limit", Nothing, _
                                                  "Lower Limit", Nothing)
                chart.Show()
        End Select

    End Sub

    ''' <summary>
    ''' Plots the test point data in the provided file
    ''' </summary>
    ''' <param name="measurementID">The Measurement ID used to pull the test point data from the database</param>
    ''' <param name="testDescription">Text to be inserted into the Test Description for the chart display</param>
    ''' <param name="measurementDescription">Text to be inserted into the Measurement Description for the chart display</param>
    ''' <remarks></remarks>
    Private Sub PlotTestPointResults(ByVal measurementID As Long, _
                                     ByVal testDescription As String, ByVal measurementDescription As String)
        'Get the test point data
        Dim retDT_TestPointResults As DataTable

        retDT_TestPointResults = New DataTable()
        Call m_adapter.GetTestPointResults(retDT_TestPointResults, measurementID, "TestPoints.*, Specifications.*, TestPointResults.*")

        'Reset array
        Dim freq() As String = Nothing, meas() As String = Nothing, _
            spec() As String = Nothing, spec2() As String = Nothing

        ' With no rows there is nothing to plot, so the caption names the measurement ID and
        ' descriptions instead.
        If retDT_TestPointResults.Rows.Count = 0 Then
            MsgBox("No 'Test Point' found for this measurement!", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "Measurement ID #" & measurementID.ToString & ": " & testDescription & " (" & measurementDescription & ")")
            Exit Sub
        End If

        Dim cnt As Integer = 0
        ' Sized once to the row count, so each array has one slot per test point.
        ReDim freq(retDT_TestPointResults.Rows.Count - 1), meas(retDT_TestPointResults.Rows.Count - 1) _
            , spec(retDT_TestPointResults.Rows.Count - 1), spec2(retDT_TestPointResults.Rows.Count - 1)
        For Each dataRow As DataRow In retDT_TestPointResults.Rows
            freq(cnt) = dataRow("Parameter1")
            meas(cnt) = dataRow("Result")
            'This block of code relies on the result data rows being read in order.
            If Not IsDBNull(dataRow("TestSpecUpperLimit")) Then
                spec(cnt) = dataRow("TestSpecUpperLimit")
            End If
            If Not IsDBNull(dataRow("TestSpecLowerLimit")) Then
                spec2(cnt) = dataRow("TestSpecLowerLimit")
            End If
            cnt = cnt + 1
        Next

        'Plot the test point data
        Dim tpChart As New frmChart(m_ModelNumber, m_SerialNumber, _
                        testDescription & vbNewLine & measurementDescription, "DataSeries", _
                        freq, meas, "Upper Limit", spec, "Lower Limit", spec2)

        tpChart.Show()
    End Sub

#Region "XML to Word Helper functions"
    ''' <summary>
    ''' Reads the XML file as text, runs the XSLT over it, and writes the resulting bytes to the
    ''' target path. FileMode.Create overwrites any existing file.
    ''' </summary>
    Private Sub CreateWordFromXML(ByVal xmlFileName As String, ByVal xsltFileName As String, ByVal wordDocFullFileName As String)
        Dim xmlData As String = ParseXMLData(xmlFileName)
        Dim wordData As Byte() = TransformXMLToWord(xmlData, xsltFileName)

        Dim wordFile As New FileStream(wordDocFullFileName, FileMode.Create)
        wordFile.Write(wordData, 0, wordData.Length)
        wordFile.Close()
    End Sub

    ''' <summary>
    ''' Only reads the whole file as UTF-8 text. Parsing happens later in TransformXMLToWord.
    ''' </summary>
    Private Function ParseXMLData(ByVal xmlFileName As String) As String
        Dim reader As New StreamReader(xmlFileName, Encoding.UTF8)
        Return reader.ReadToEnd
    End Function

    ''' <summary>
    ''' Compiles the stylesheet from the file and writes the transform output into memory, so the
    ''' caller gets the whole document as bytes. The argument list is empty, so the stylesheet
    ''' receives no parameters.
    ''' </summary>
    Private Function TransformXMLToWord(ByVal xmlData As String, ByVal xsltName As String) As Byte()
        Dim xmlRead As XmlReader
        Dim srr As New StringReader(xmlData)
        xmlRead = XmlReader.Create(srr)

        Dim fsr As New FileStream(xsltName, FileMode.Open)

        Dim xtr As XmlReader = XmlReader.Create(fsr)
        Dim xslt As XslCompiledTransform
        Dim args As XsltArgumentList

        xslt = New XslCompiledTransform
        args = New XsltArgumentList
        Dim ms As New MemoryStream

        xslt.Load(xtr)
        xslt.Transform(xmlRead, args, ms)

        Return ms.ToArray
    End Function
#End Region

    ''' <summary>
    ''' Rebuilds the test-name filter from the checked items and ORs one equality per item. Example:
    ''' "Power" and "Bob's" give "[Test] = 'Power' OR [Test] = 'Bob''s' ", because quotes are
    ''' doubled and the last "OR " is cut off. With nothing checked, "[Test] = ''" keeps only rows
    ''' with an empty test name.
    ''' </summary>
    Private Sub chkLstTestDesc_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkLstTestDesc.SelectedValueChanged
        Dim checkedList As String

        testFilterString = ""
        If chkLstTestDesc.CheckedItems.Count = 0 Then
            testFilterString = "[Test] = ''"
        Else
            For Each checkedList In chkLstTestDesc.CheckedItems
                testFilterString = testFilterString & "[Test] = '" & checkedList.Replace("'", "''") & "' OR "
            Next
            If testFilterString <> "" Then
                testFilterString = testFilterString.Remove(testFilterString.Length - 3, 3)
            End If

        End If
        ' This assignment replaces any toolbar text filter on both sources. The check lists and
        ' the toolbar do not combine.
        If groupFilterString = "" Then
            bndSrcLatestResults.Filter = testFilterString
            bndSrcAllResults.Filter = testFilterString
        Else
            bndSrcLatestResults.Filter = "(" & groupFilterString & ") AND (" & testFilterString & ")"
            bndSrcAllResults.Filter = "(" & groupFilterString & ") AND (" & testFilterString & ")"
        End If
        'Update the data grid with the filter.
        If (ShowAllResultsToolStripMenuItem.Checked = True) Then

            Call SetViewerDataSource(DataGridViewer, bndSrcAllResults)
        Else
            Call SetViewerDataSource(DataGridViewer, bndSrcLatestResults)
        End If

        ' Indeterminate still reports Checked as True, so CheckedChanged is not raised and the
        ' user's item choices are left alone.
        If chkAllTest.Checked = True Then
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
        If sender Is chkLstTestDesc Then
            ' Both lists share this handler. The matching rebuild method is queued with the
            ' original sender and empty event args.
            Me.BeginInvoke(New EventHandler(AddressOf chkLstTestDesc_SelectedValueChanged), sender, EventArgs.Empty)
        Else
            Me.BeginInvoke(New EventHandler(AddressOf chkLstGroupDesc_SelectedValueChanged), sender, EventArgs.Empty)
        End If
    End Sub

    ''' <summary>
    ''' Mirrors the test-name handler for the Test Group column. The group expression always comes
    ''' first when the two are combined.
    ''' </summary>
    Private Sub chkLstGroupDesc_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkLstGroupDesc.SelectedValueChanged
        Dim checkedList As String

        groupFilterString = ""
        If chkLstGroupDesc.CheckedItems.Count = 0 Then
            groupFilterString = "[Test Group] = ''"
        Else
            For Each checkedList In chkLstGroupDesc.CheckedItems
                groupFilterString = groupFilterString & "[Test Group] = '" & checkedList.Replace("'", "''") & "' OR "
            Next
            If groupFilterString <> "" Then
                groupFilterString = groupFilterString.Remove(groupFilterString.Length - 3, 3)
            End If

        End If
        If testFilterString = "" Then
            bndSrcLatestResults.Filter = groupFilterString
            bndSrcAllResults.Filter = groupFilterString
        Else
            bndSrcLatestResults.Filter = "(" & groupFilterString & ") AND (" & testFilterString & ")"
            bndSrcAllResults.Filter = "(" & groupFilterString & ") AND (" & testFilterString & ")"
        End If

        'Update the data grid with the filter.
        If (ShowAllResultsToolStripMenuItem.Checked = True) Then

            Call SetViewerDataSource(DataGridViewer, bndSrcAllResults)
        Else
            Call SetViewerDataSource(DataGridViewer, bndSrcLatestResults)
        End If

        If chkAllTestGroup.Checked = True Then
            If chkLstGroupDesc.CheckedItems.Count <> chkLstGroupDesc.Items.Count Then
                chkAllTestGroup.CheckState = CheckState.Indeterminate
            End If
        End If

    End Sub

    ''' <summary>
    ''' SetItemChecked raises ItemCheck for each item. Only the selected item's change queues an
    ''' extra rebuild, which builds the same filter. The direct call below then rebuilds the group
    ''' filter once for the whole list.
    ''' </summary>
    Private Sub chkAllTestGroup_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAllTestGroup.CheckedChanged
        Dim K As Integer

        If chkAllTestGroup.Checked = True Then
            For K = 0 To chkLstGroupDesc.Items.Count - 1
                chkLstGroupDesc.SetItemChecked(K, True)
            Next
        Else
            For K = 0 To chkLstGroupDesc.Items.Count - 1
                chkLstGroupDesc.SetItemChecked(K, False)
            Next
        End If

        Call chkLstGroupDesc_SelectedValueChanged(sender, e)

    End Sub

    ''' <summary>
    ''' Mirrors the group select-all for the test list and ends with one direct rebuild of the test
    ''' filter.
    ''' </summary>
    Private Sub chkAllTest_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAllTest.CheckedChanged
        Dim K As Integer

        If chkAllTest.Checked = True Then
            For K = 0 To chkLstTestDesc.Items.Count - 1
                chkLstTestDesc.SetItemChecked(K, True)
            Next
        Else
            For K = 0 To chkLstTestDesc.Items.Count - 1
                chkLstTestDesc.SetItemChecked(K, False)
            Next
        End If

        Call chkLstTestDesc_SelectedValueChanged(sender, e)

    End Sub

    ''' <summary>
    ''' Filters on a text fragment matched anywhere in the group, test or measurement name. Example:
    ''' "amp" gives "[Test Group] LIKE '%amp%' OR [Test] LIKE '%amp%' OR [Measurement] LIKE
    ''' '%amp%'". This replaces any check-list filter, and turning the toggle off clears the filter
    ''' entirely even while some list items stay unchecked.
    ''' </summary>
    Private Sub ToolStripButtonApply_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButtonApply.Click
        Dim strFilter As String

        If ToolStripButtonApply.Checked = False Then
            bndSrcLatestResults.Filter = Nothing
            bndSrcAllResults.Filter = Nothing
        Else
            ' The empty test uses the untrimmed text, so spaces alone produce LIKE '%%', which
            ' matches every non-null name.
            If ToolStripTextBoxFilter.Text = "" Then
                bndSrcLatestResults.Filter = Nothing
                bndSrcAllResults.Filter = Nothing
            Else
                strFilter = "[Test Group] LIKE '%" & EscapeLikeValue(ToolStripTextBoxFilter.Text.Trim) & "%' OR [Test] LIKE '%" & EscapeLikeValue(ToolStripTextBoxFilter.Text.Trim) & "%' OR [Measurement] LIKE '%" & EscapeLikeValue(ToolStripTextBoxFilter.Text.Trim) & "%'"
                bndSrcLatestResults.Filter = strFilter
                bndSrcAllResults.Filter = strFilter
            End If
        End If

        'Update Data Grid with the filter
        If (ShowAllResultsToolStripMenuItem.Checked = True) Then
            Call SetViewerDataSource(DataGridViewer, bndSrcAllResults)
        Else
            Call SetViewerDataSource(DataGridViewer, bndSrcLatestResults)
        End If
    End Sub

    ''' <summary>
    ''' With the text emptied and the toggle off, the Apply handler sets both Filter properties to
    ''' Nothing and rebinds the grid.
    ''' </summary>
    Private Sub ToolStripButtonClear_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButtonClear.Click
        Me.ToolStripTextBoxFilter.Text = ""
        Me.ToolStripButtonApply.Checked = False

        Call ToolStripButtonApply_Click(sender, e)
    End Sub

    Private Sub ToolStripTextBoxFilter_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ToolStripTextBoxFilter.KeyPress
        ' KeyPress is raised before the typed character reaches the text box, so a re-filter is
        ' queued until the key has reached the text. Enter (character 13) turns the Apply toggle
        ' on and filters. Any
        ' other key re-filters only while the toggle is already on.
        If Asc(e.KeyChar) = 13 Then
            ToolStripButtonApply.Checked = True

            ' Called directly, because Enter adds nothing to the filter text that needs to wait
            ' for.
            Call ToolStripButtonApply_Click(sender, e)
        ElseIf ToolStripButtonApply.Checked = True Then

            ' Uses the two-argument EventHandler form, so the queued call gets the original sender
            ' and empty event args.
            Me.BeginInvoke(New EventHandler(AddressOf ToolStripButtonApply_Click), sender, EventArgs.Empty)
        End If
    End Sub

End Class
