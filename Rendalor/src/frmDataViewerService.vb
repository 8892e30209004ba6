' Shows the stored test measurement results of one product in a grid and lets the user filter,
' chart, save and export them. Construction stores the adapter and the product's identity. Load
' queries the adapter into two DataTables, one named for latest results and one for all results,
' puts them behind two BindingSources, fills the group and test check lists, and binds the grid to
' whichever source the Show All menu item selects. Every filter change, whether from the check
' lists or the text box, is written to both binding sources, and the grid is then rebound through
' SetViewerDataSource, which needs the sources filled first and returns early when the chosen
' source has no current row. Each row's link cell opens an frmChart drawn from a stored
' measurement file or from test point rows, or saves a text blob to disk, depending on the row's
' result type; the grid can also be copied into a new Excel workbook.
Option Strict On
Imports Rendalor.DatabaseLibrary
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared

Public Class frmDataViewerService

#Region "Class Members"

    ''' <summary>
    ''' These strings must match the AS aliases in both column lists built by
    ''' SetupBindingSourcesForProduct and SetupBindingSources. Grid column lookups, DataRow lookups
    ''' and filter expressions all find columns by these exact texts, so renaming only one side
    ''' makes those lookups throw.
    ''' </summary>
    Const GROUP_DESC_COL_NAME As String = "Test Group"
    Const TEST_DESC_COL_NAME As String = "Test"
    Const MEAS_DESC_COL_NAME As String = "Measurement"
    Const DATE_REVISED_COL_NAME As String = "Date Tested"
    Const TEST_SPEC_UPPER_COL_NAME As String = "Upper Spec"
    Const TEST_SPEC_LOWER_COL_NAME As String = "Lower Spec"
    Const RESULT_DESC_COL_NAME As String = "Result Description"
    Const SPEC_UNIT_COL_NAME As String = "Unit"
    Const RESULT_LOCATION_COL_NAME As String = "Location"
    Const RESULT_LOCATION_DESC_COL_NAME As String = "Location Description"
    Const FW_VER_COL_NAME As String = "FW Ver"
    Const TL_VER_COL_NAME As String = "Test Lib Ver"
    Const ATE_VER_COL_NAME As String = "ATE Ver"
    ''' <summary>
    ''' Names the unbound link column that AddLinkColumn appends. Export leaves out any column whose
    ''' header text equals this.
    ''' </summary>
    Const CHART_COL_NAME As String = "Chart"
    Const MFG_TEST_POINT_RESULTS_SUBREPORT_NAME As String = "TestPointResultsReport_Landscape.rpt"

    ''' <summary>
    ''' Every constructor sets this, and it serves all the database queries and test point lookups
    ''' in the form.
    ''' </summary>
    Private m_adapter As Rendalor.DatabaseLibrary.Adapter
    Private m_ModelNumber As String = String.Empty
    Private m_SerialNumber As String = String.Empty
    Private m_CalDate As Date
    Private m_ProductStatus As Rendalor.DatabaseLibrary.Adapter.ProductStatus
    ''' <summary>
    ''' Only the constructor taking a product ID sets this. Load passes it to
    ''' SetupBindingSourcesForProduct whatever its value, so a form built with another constructor
    ''' queries product 0.
    ''' </summary>
    Private m_ProductID As Long
    Private m_Customer As String
    Private m_RendalorRef As String
    ''' <summary>
    ''' Each filter handler rebuilds its own half and ANDs it with the other half's last value. Both
    ''' start as Nothing, which VB string comparison treats as equal to "", so the first rebuild
    ''' uses only its own half.
    ''' </summary>
    Private testFilterString As String
    Private groupFilterString As String
    ''' <summary>
    ''' One source holds the latest-results table and the other holds the all-results table. Filters
    ''' are written to both, so switching the view keeps the same filter.
    ''' </summary>
    Private bndSrcLatestResults As New BindingSource
    Private bndSrcAllResults As New BindingSource

#End Region ' Class Members

#Region "Constructors"

    ''' <summary>
    ''' Create data viewer window
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(ByVal adapter As Rendalor.DatabaseLibrary.Adapter)
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        m_adapter = adapter

    End Sub

    ''' <summary>
    ''' Create data viewer window
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(ByVal adapter As Rendalor.DatabaseLibrary.Adapter, ByVal productID As Long, _
                   ByVal prodStatus As Rendalor.DatabaseLibrary.Adapter.ProductStatus, ByVal customer As String, _
                   ByVal rendalorRef As String, ByVal calDate As String, ByVal model As String, ByVal sn As String)
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        m_adapter = adapter
        ' CDate parses the text with the current culture, and a string it cannot read throws
        ' InvalidCastException out of the constructor.
        m_CalDate = CDate(calDate)
        m_ProductStatus = prodStatus
        m_ProductID = productID
        m_Customer = customer
        m_RendalorRef = rendalorRef
        m_SerialNumber = sn
        m_ModelNumber = model

    End Sub

    ''' <summary>
    ''' Create data viewer window
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(ByVal adapter As Rendalor.DatabaseLibrary.Adapter, ByVal modelNumber As String, ByVal serialNumber As String, ByVal calDate As DateTime, ByVal prodStatus As Rendalor.DatabaseLibrary.Adapter.ProductStatus)
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        m_adapter = adapter
        ' This constructor leaves m_ProductID at 0 and the customer and reference fields as
        ' Nothing, so Load queries product 0 and the reference box stays empty.
        m_ModelNumber = modelNumber
        m_SerialNumber = serialNumber
        m_CalDate = calDate
        m_ProductStatus = prodStatus
    End Sub

    ''' <summary>
    ''' The calibration step's own name: its other names share its value, and ToString may give any of them.
    ''' </summary>
    Private Function ProductStatusName() As String
        ' Reflects over the enum's public static fields, which are its named members, and returns
        ' the first one whose value equals m_ProductStatus in the order GetFields gives them. A
        ' value with no declared name makes First throw InvalidOperationException.
        Return GetType(Rendalor.DatabaseLibrary.Adapter.ProductStatus).GetFields(System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.Static).First(Function(f) f.GetValue(Nothing).Equals(m_ProductStatus)).Name
    End Function

#End Region ' Constructors

#Region "Form Events"

    ''' <summary>
    ''' Form loading event handler
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub frmDataViewerService_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The data is loaded before the labels are filled and the grid is bound, because
        ' SetViewerDataSource needs filled binding sources.
        Me.Cursor = Cursors.WaitCursor
        ' If either query fails, the sources get no data, SetViewerDataSource returns at once, and
        ' the grid stays empty while the labels below are still filled.
        SetupBindingSourcesForProduct(m_ProductID)

        Me.Text = m_ModelNumber & " (S/N: " & m_SerialNumber & ")"
        tModel.Text = m_ModelNumber
        tSerial.Text = m_SerialNumber
        tCalStep.Text = ProductStatusName()
        ' Date.ToString uses the current culture's general format, which includes the time.
        tCalDate.Text = m_CalDate.ToString
        tRendalorRef.Text = m_RendalorRef

        ' The menu item's check state at load, as the designer leaves it, decides which table is
        ' shown first.
        If ShowAllResultsToolStripMenuItem.Checked Then
            SetViewerDataSource(DataGridViewer, bndSrcAllResults)
        Else
            SetViewerDataSource(DataGridViewer, bndSrcLatestResults)
        End If
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub DataGridViewer_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridViewer.CellContentClick
        Try

            ' Only clicks on link cells in data rows go on; header clicks and clicks in other
            ' columns do nothing.
            If IsANonHeaderLinkCell(e) Then

                Dim groupDesc, testDesc, measDesc As String
                Dim resultType As Rendalor.DatabaseLibrary.Adapter.TestResultType

                ' These columns are read by name, which works even for the columns hidden in
                ' SetViewerDataSource, such as ResultTypeID and MeasurementID.
                testDesc = CStr(DataGridViewer(TEST_DESC_COL_NAME, e.RowIndex).Value)
                measDesc = CStr(DataGridViewer(MEAS_DESC_COL_NAME, e.RowIndex).Value)
                ' The integer cell is converted to the enum, and any value that matches none of
                ' the branches below reaches the Else branch.
                resultType = CType(DataGridViewer("ResultTypeID", e.RowIndex).Value, Rendalor.DatabaseLibrary.Adapter.TestResultType)

                If resultType = Adapter.TestResultType.ArbMeasurementFile Then
                    Dim measurementFile As String

                    ' The measurement blob is written to a temporary file, and PlotMeasurementFile
                    ' then parses that file.
                    measurementFile = GetMeasurementFile(DataGridViewer.Rows(e.RowIndex))
                    PlotMeasurementFile(measurementFile, testDesc, measDesc)


                ElseIf resultType = Adapter.TestResultType.OneMeasurementManyTestPoints Then
                    ' MeasurementID is a hidden column that holds the key PlotTestPointResults
                    ' uses to query the test point rows.
                    Dim measurementID As Long = CLng(DataGridViewer("MeasurementID", e.RowIndex).Value)
                    PlotTestPointResults(measurementID, testDesc, measDesc)

                ElseIf resultType = Adapter.TestResultType.OneTestManyTestPointsFixedMeasurements _
                            Or resultType = Adapter.TestResultType.TestPointTextList Then

                    ' Show File Save Dialog and save file to user folder
                    Dim sfd As New SaveFileDialog
                    ' The filter limits the dialog to .txt files, and RestoreDirectory puts the
                    ' working folder back after the dialog closes.
                    sfd.Filter = "txt files (*.txt)|*.txt"
                    sfd.RestoreDirectory = True

                    Dim bytes() As Byte
                    If sfd.ShowDialog = Windows.Forms.DialogResult.OK Then
                        Dim measurementFile As String = sfd.FileName

                        ' The grid is bound to a DataTable's view, so DataBoundItem is a
                        ' DataRowView. A DBNull blob makes this cast throw, and the Catch below
                        ' reports it.
                        bytes = CType(CType(DataGridViewer.Rows(e.RowIndex).DataBoundItem, DataRowView)("MeasurementFile"), Byte())
                        ' FileMode.Create replaces any existing file of the chosen name.
                        Dim f As New System.IO.FileStream(measurementFile, IO.FileMode.Create, IO.FileAccess.Write)
                        f.Write(bytes, 0, bytes.Length)
                        f.Close()

                    End If

                Else
                    ' The numeric ResultTypeID is logged, while the user sees only the generic
                    ' message.
                    WriteLog("Invalid ResultTypeID (" & CStr(resultType) & ")", System.Diagnostics.TraceEventType.Error)
                    MsgBox("Unexpected problem occurred. Please contact support group.", CType(MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, MsgBoxStyle), "Rendalor Test Executive")
                    Exit Sub

                End If


            End If

        Catch ex As Exception
            WriteLog(ex.ToString, TraceEventType.Error)
            MsgBox("Unexpected problem occurred. Please contact support group.", CType(MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, MsgBoxStyle), "Rendalor Test Executive")
        End Try

    End Sub

    ''' <summary>
    ''' CellFormatting fires for every cell that is formatted, so the whole row's fore colour is set
    ''' again from its Passed value each time. For example, True gives green and False gives red.
    ''' </summary>
    Private Sub DataGridViewer_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DataGridViewer.CellFormatting
        ' Set Green for passed, red for failed.
        If CType(DataGridViewer.Rows(e.RowIndex).Cells("Passed").Value, Boolean) Then
            DataGridViewer.Rows(e.RowIndex).DefaultCellStyle.ForeColor = Color.Green
        Else
            DataGridViewer.Rows(e.RowIndex).DefaultCellStyle.ForeColor = Color.Red
        End If

    End Sub

    ''' <summary>
    ''' Sorting reorders the rows, while the link text is worked out from each row's ResultTypeID
    ''' and MeasurementFile. The text is therefore set again after every sort so it matches its row.
    ''' </summary>
    Private Sub DataGridViewer_Sorted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridViewer.Sorted
        SetupChartCellText(DataGridViewer)
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        ' Close hides the form and Dispose then frees it; the Exit menu item below only closes.
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' The menu item's Checked state, read after the click, picks which binding source the grid
    ''' shows.
    ''' </summary>
    Private Sub ShowAllResultsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowAllResultsToolStripMenuItem.Click
        If ShowAllResultsToolStripMenuItem.Checked Then
            SetViewerDataSource(DataGridViewer, bndSrcAllResults)
        Else
            SetViewerDataSource(DataGridViewer, bndSrcLatestResults)
        End If
    End Sub

    Private Sub ExportToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExportToolStripMenuItem.Click
        Try
            ' An empty grid exports nothing and shows no message.
            If DataGridViewer.RowCount > 0 Then
                Cursor = Cursors.WaitCursor
                ' DoEvents lets the wait cursor appear before Excel starts.
                Application.DoEvents()

                Dim xlsApp As Microsoft.Office.Interop.Excel.Application
                ' This starts a new Excel instance through COM interop, and Workbooks.Add gives it
                ' one workbook whose first sheet is filled below.
                xlsApp = New Microsoft.Office.Interop.Excel.Application()
                Dim xlsWB As Microsoft.Office.Interop.Excel.Workbook
                xlsWB = xlsApp.Workbooks.Add
                Dim xlsWS As Microsoft.Office.Interop.Excel.Worksheet
                xlsWS = CType(xlsWB.Worksheets(1), Microsoft.Office.Interop.Excel.Worksheet)

                Dim xlsSheetName As String
                xlsSheetName = m_ModelNumber & "_" & m_SerialNumber
                ' Excel limits sheet names to 31 characters, so only the last 31 are kept. For
                ' example, a 36-character model_serial name loses its first 5 characters, which
                ' keeps the end of the serial number.
                If xlsSheetName.Length > 31 Then
                    xlsSheetName = xlsSheetName.Substring(xlsSheetName.Length - 31)
                End If
                xlsWS.Name = xlsSheetName
                With xlsWS
                    ' Rows 1 and 2 hold the product's identity in label and value pairs across
                    ' columns A to F. Row 3 is left blank, and the grid data starts at row 4.
                    .Range("A1").Value = "Model Number:"
                    .Range("B1").Value = m_ModelNumber
                    .Range("A1").Font.Bold = True
                    .Range("A2").Value = "Serial Number:"
                    .Range("B2").Value = m_SerialNumber
                    .Range("A2").Font.Bold = True

                    .Range("C1").Value = "Calibration Step:"
                    .Range("D1").Value = ProductStatusName()
                    .Range("C1").Font.Bold = True
                    .Range("C2").Value = "Calibration Date:"
                    .Range("D2").Value = m_CalDate.ToString
                    .Range("C2").Font.Bold = True

                    .Range("E1").Value = "Rendalor Reference:"
                    .Range("F1").Value = m_RendalorRef
                    .Range("E1").Font.Bold = True

                    'Copy column header
                    For i As Integer = 0 To DataGridViewer.ColumnCount - 1
                        If DataGridViewer.Columns(i).HeaderText <> CHART_COL_NAME Then
                            .Range(Chr(Asc("A") + i) & "4").Value = DataGridViewer.Columns(i).HeaderText
                            .Range(Chr(Asc("A") + i) & "4").Font.Bold = True
                        End If
                    Next

                    ' The loop stops at ColumnCount - 2, which leaves out the last column by
                    ' index. That column is Chart, which AddLinkColumn appends after the data
                    ' columns.
                    For i As Integer = 0 To DataGridViewer.ColumnCount - 2
                        For j As Integer = 0 To DataGridViewer.RowCount - 1
                            If DataGridViewer.Columns(i).HeaderText <> CHART_COL_NAME Then
                                ' DataGridViewer(i, j) is column i, row j. Grid row 0 lands on
                                ' sheet row 5, directly below the header row, and each value is
                                ' written as trimmed text.
                                .Range(Chr(Asc("A") + i) & (j + 5).ToString).Value = Trim(DataGridViewer(i, j).Value.ToString)
                            End If
                        Next
                    Next

                    ' AutoFit runs after all the values are in, so the widths fit the longest
                    ' entry in each column.
                    .Columns.AutoFit()
                End With

                xlsWS = Nothing
                ' The workbook is left open and unsaved in a visible Excel window, so the user
                ' decides whether to save it.
                xlsApp.Visible = True

                Cursor = Cursors.Default
                Application.DoEvents()
            End If

        Catch ex As Exception
            WriteLog(ex.ToString, TraceEventType.Error)

            ' The cursor is restored here as well, because an exception skips the reset inside the
            ' Try.
            Cursor = Cursors.Default
            Application.DoEvents()

            MsgBox("Unexpected problem occurred. Please contact support group.", CType(MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, MsgBoxStyle), "Rendalor Test Executive")
        End Try
    End Sub


#End Region

#Region "Data Viewer Setup Binding Sources and DGV"

    ''' <summary>
    ''' View report results in grid
    ''' </summary>
    ''' <param name="modelNumber">Model number to view</param>
    ''' <param name="serialNumber">Serial number of the instrument</param>
    ''' <remarks></remarks>
    Private Sub ViewReport(ByVal modelNumber As String, ByVal serialNumber As String)
        ' Unlike Load, this path finds the results by model and serial number rather than by
        ' product ID, through SetupBindingSources.
        m_ModelNumber = modelNumber
        m_SerialNumber = serialNumber

        SetupBindingSources(m_ModelNumber, m_SerialNumber)
        If ShowAllResultsToolStripMenuItem.Checked Then
            SetViewerDataSource(DataGridViewer, bndSrcAllResults)
        Else
            SetViewerDataSource(DataGridViewer, bndSrcLatestResults)
        End If

        ' Setting Checked to True raises CheckedChanged only if the box was unchecked. In that
        ' case, the handler checks every list item and rebuilds the filter.
        chkAllTest.Checked = True
        chkAllTestGroup.Checked = True
    End Sub

    ''' <summary>
    ''' Binds the grid to one of the two binding sources, then sets the link texts and the column
    ''' layout.
    ''' </summary>
    Private Sub SetViewerDataSource(ByRef dgv As DataGridView, ByVal bindSource As BindingSource)
        Try
            dgv.SuspendLayout()

            ' Current is Nothing when the source has no data or its filter leaves no rows. Exiting
            ' here keeps the grid's existing binding, and the Finally still resumes layout. A grid
            ' already bound to a source still shows that source's new filter, because the filter
            ' is set on the source itself.
            If IsNothing(bindSource.Current) Then
                Exit Sub
            Else
                Dim setBtn As Boolean = False
                ' The columns are cleared only on the first binding or when switching to the other
                ' source. This lets the grid generate columns for the new table and add the Chart
                ' column once; rebinding the same source keeps the existing columns, so no second
                ' Chart column is added.
                If IsNothing(dgv.DataSource) Then
                    setBtn = True
                    dgv.Columns.Clear()
                Else
                    If dgv.DataSource.Equals(bindSource) Then
                        setBtn = False
                    Else
                        setBtn = True
                        dgv.Columns.Clear()
                    End If
                End If

                dgv.DataSource = bindSource

                If setBtn Then
                    ' These helper columns stay in the table for code that reads them but are
                    ' hidden from view. A name that is absent from the table, such as OptionCode,
                    ' which neither column list selects, is skipped by the Contains check.
                    Dim cols() As String = {"MeasurementID", "TestName", "MeasurementName", "MeasurementFile", "ResultTypeID", "OptionCode"}
                    For Each colName As String In cols
                        If dgv.Columns.Contains(colName) Then
                            dgv.Columns(colName).Visible = False
                        End If
                    Next

                    AddLinkColumn(dgv)
                End If

                ' Turn on the chart links for the applicable rows
                SetupChartCellText(dgv)


                ' Setup/tweek the column display widths
                SetupViewerColumns(dgv)


            End If

        Catch ex As Exception
            WriteLog(ex.ToString, TraceEventType.Error)
            MsgBox("Unexpected problem occurred. Please contact support group.", CType(MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, MsgBoxStyle), "Rendalor Test Executive")
        Finally
            dgv.ResumeLayout()
        End Try

    End Sub

    ''' <summary>
    ''' Appends the unbound Chart link column, whose cells SetupChartCellText fills with "View" or
    ''' "Save".
    ''' </summary>
    Private Sub AddLinkColumn(ByRef dgv As DataGridView)

        Dim chartCol As New DataGridViewLinkColumn
        With chartCol
            ' Name and HeaderText are the same string, so both the name lookups and Export's
            ' header check find this column.
            .Name = CHART_COL_NAME
            .HeaderText = CHART_COL_NAME
            ' With TrackVisitedState on, links the user has already clicked are drawn in the
            ' visited style.
            .TrackVisitedState = True
        End With

        dgv.Columns.Add(chartCol)
        dgv.Columns(CHART_COL_NAME).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

    End Sub

    Private Sub SetupBindingSourcesForProduct(ByVal productID As Long)
        Try

            Dim resultsTable As New DataTable("ResultsTable")
            Dim allResultsTable As New DataTable("AllResultsTable")
            Dim columnNames As String
            ' The service-station columns, such as ServiceGroupDescription, ServiceSequence and
            ' the SalesSpec limits, get the same aliases that SetupBindingSources gives the
            ' production columns. The grid, filter and export code can therefore serve both
            ' queries unchanged. Sequence and [Date Tested] are the aliases the sorts below rely
            ' on.
            columnNames = "ServiceGroupDescription AS [Test Group], TestDescription AS [Test], " & _
                                    "MeasurementDescription AS [Measurement], Test AS TestName, Measurement AS MeasurementName, " & _
                                    "ServiceSequence AS Sequence, DateRevised AS [Date Tested], " & _
                                    "Passed, Result, ResultDescription AS [Result Description], " & _
                                    "ResultLocation AS [Location], ResultLocationDescription AS [Location Description], " & _
                                    "SalesSpecUpperLimit AS [Upper Spec], SalesSpecLowerLimit AS [Lower Spec], " & _
                                    "SpecUnits AS [Unit], Station, FirmwareVersion AS [FW Ver], " & _
                                    "LibraryVersion AS [Test Lib Ver], AMSVersion AS [ATE Ver], " & _
                                    "MeasurementFile, ResultTypeID, Measurements.MeasurementID"


            ' The first call passes True and its failure message names the latest results. If
            ' either call fails, the method exits before the binding sources are touched, so they
            ' keep whatever tables they held before.
            If Not m_adapter.GetMeasurementResultForProduct(resultsTable, productID, Adapter.StationType.Service, columnNames, True) Then
                MsgBox("Failed to 'Get Measurement Result Latest' for Product=" & productID.ToString & "!", CType(MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, MsgBoxStyle), "Setup Binding Sources")
                Exit Sub
            End If

            If Not m_adapter.GetMeasurementResultForProduct(allResultsTable, productID, Adapter.StationType.Service, columnNames, False) Then
                MsgBox("Failed to 'Get Measurement Result' for Product" & productID.ToString & "!", CType(MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, MsgBoxStyle), "Setup Binding Sources")
                Exit Sub
            End If

            ' Add dynamic lists
            chkLstGroupDesc.Items.Clear()
            chkLstTestDesc.Items.Clear()
            For Each row As DataRow In resultsTable.Rows
                If chkLstGroupDesc.FindStringExact(CStr(row(GROUP_DESC_COL_NAME))) = ListBox.NoMatches Then
                    chkLstGroupDesc.Items.Add(row(GROUP_DESC_COL_NAME), True)
                End If
                If chkLstTestDesc.FindStringExact(CStr(row(TEST_DESC_COL_NAME))) = ListBox.NoMatches Then
                    chkLstTestDesc.Items.Add(row(TEST_DESC_COL_NAME), True)
                End If
            Next

            ' The sort is set on DefaultView, the view the binding source shows. For example, two
            ' rows with Sequence 3 appear with the older Date Tested first, and both come after
            ' any row with Sequence 2.
            bndSrcLatestResults.DataSource = resultsTable
            resultsTable.DefaultView.Sort = "Sequence ASC, [Date Tested] ASC"

            bndSrcAllResults.DataSource = allResultsTable
            allResultsTable.DefaultView.Sort = "Sequence ASC, [Date Tested] ASC"

        Catch ex As Exception
            WriteLog("Exception: " & ex.ToString & vbNewLine & "Message: " & ex.Message, TraceEventType.Error)
            MsgBox("Unexpected problem occurred. Please contact support group.", CType(MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, MsgBoxStyle), "Rendalor Test Executive")
        End Try

    End Sub

    Private Sub SetupBindingSources(ByVal modelNumber As String, ByVal serialNumber As String)
        Try
            Dim resultsTable As New DataTable("ResultsTable")
            Dim allResultsTable As New DataTable("AllResultsTable")
            Dim columnNames As String
            columnNames = "GroupDescription AS [Test Group], TestDescription AS [Test], " & _
                                    "MeasurementDescription AS [Measurement], Test AS TestName, Measurement AS MeasurementName, " & _
                                    "ProductionSequence AS Sequence, DateRevised AS [Date Tested], " & _
                                    "Passed, Result, ResultDescription AS [Result Description], " & _
                                    "ResultLocation AS [Location], ResultLocationDescription AS [Location Description], " & _
                                    "TestSpecUpperLimit AS [Upper Spec], TestSpecLowerLimit AS [Lower Spec], " & _
                                    "SpecUnits AS [Unit], Station, FirmwareVersion AS [FW Ver], " & _
                                    "LibraryVersion AS [Test Lib Ver], AMSVersion AS [ATE Ver], " & _
                                    "MeasurementFile, ResultTypeID, Measurements.MeasurementID"


            ' Enum.Parse ignores case, so "PreCal" matches that member however it is cased; if no
            ' member has that name, it throws ArgumentException, which the Catch reports. This
            ' path always queries with this fixed status, not with m_ProductStatus.
            Dim prodStatus As Rendalor.DatabaseLibrary.Adapter.ProductStatus = DirectCast([Enum].Parse(GetType(Rendalor.DatabaseLibrary.Adapter.ProductStatus), "PreCal", True), Rendalor.DatabaseLibrary.Adapter.ProductStatus)
            ' The station type is derived from the same fixed status, so both queries ask for the
            ' same step.
            If Not m_adapter.GetMeasurementResultLatest(resultsTable, serialNumber, modelNumber, GetStationTypeFromProductStatus(prodStatus), columnNames, 0, prodStatus) Then
                MsgBox("Failed to 'Get Measurement Result Latest' for " & modelNumber & " S/N: " & serialNumber & "!", CType(MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, MsgBoxStyle), "Setup Binding Sources")
                Exit Sub
            End If

            ' The second query fills the all-results table. A failure here leaves both binding
            ' sources unchanged, because they are assigned only after both queries succeed.
            If Not m_adapter.GetMeasurementResult(allResultsTable, serialNumber, modelNumber, columnNames, prodStatus) Then
                MsgBox("Failed to 'Get Measurement Result' for " & modelNumber & " S/N: " & serialNumber & "!", CType(MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, MsgBoxStyle), "Setup Binding Sources")
                Exit Sub
            End If

            ' Add dynamic lists
            chkLstGroupDesc.Items.Clear()
            chkLstTestDesc.Items.Clear()
            For Each row As DataRow In resultsTable.Rows
                If chkLstGroupDesc.FindStringExact(CStr(row(GROUP_DESC_COL_NAME))) = ListBox.NoMatches Then
                    chkLstGroupDesc.Items.Add(row(GROUP_DESC_COL_NAME), True)
                End If
                If chkLstTestDesc.FindStringExact(CStr(row(TEST_DESC_COL_NAME))) = ListBox.NoMatches Then
                    chkLstTestDesc.Items.Add(row(TEST_DESC_COL_NAME), True)
                End If
            Next

            bndSrcLatestResults.DataSource = resultsTable
            resultsTable.DefaultView.Sort = "Sequence ASC, [Date Tested] ASC"

            bndSrcAllResults.DataSource = allResultsTable
            allResultsTable.DefaultView.Sort = "Sequence ASC, [Date Tested] ASC"

        Catch ex As Exception
            WriteLog("Exception: " & ex.ToString & vbNewLine & "Message: " & ex.Message, TraceEventType.Error)
            MsgBox("Unexpected problem occurred. Please contact support group.", CType(MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, MsgBoxStyle), "Rendalor Test Executive")
        End Try

    End Sub

    ''' <summary>
    ''' Every caller passes DataGridViewer, so reading ResultTypeID from DataGridViewer while
    ''' reading the rest from dgv touches the same grid.
    ''' </summary>
    Private Sub SetupChartCellText(ByRef dgv As DataGridView)
        ' Find all applicable test results to add chart link
        For row As Integer = 0 To DataGridViewer.Rows.Count - 1

            Dim resultType As Rendalor.DatabaseLibrary.Adapter.TestResultType
            resultType = CType(DataGridViewer("ResultTypeID", row).Value, Rendalor.DatabaseLibrary.Adapter.TestResultType)

            ' If OneMeasurementManyTestPoints or 'ArbMeasurementFule and Measurement File binary data is NOT null
            If resultType = Adapter.TestResultType.OneMeasurementManyTestPoints _
                        Or (resultType = Adapter.TestResultType.ArbMeasurementFile _
                            And Not IsDBNull(CType(dgv.Rows(row).DataBoundItem, DataRowView)("MeasurementFile"))) Then
                Dim cell As DataGridViewCell = dgv(CHART_COL_NAME, row)
                cell.Value = "View"
            End If

            ' The two text-list types get "Save" only when a blob is stored. Rows that match
            ' neither rule keep an empty Chart cell, so there is no link to click.
            If (resultType = Adapter.TestResultType.OneTestManyTestPointsFixedMeasurements _
                            Or resultType = Adapter.TestResultType.TestPointTextList) _
                            And Not IsDBNull(CType(dgv.Rows(row).DataBoundItem, DataRowView)("MeasurementFile")) Then

                Dim cell As DataGridViewCell = dgv(CHART_COL_NAME, row)
                cell.Value = "Save"
            End If

        Next
    End Sub


    ''' <summary>
    ''' Sets each column's screen position and pixel width. Assigning DisplayIndex 1 to 18 in rising
    ''' order shifts the other columns, hidden ones included, around these positions, and Chart sits
    ''' between Result Description and Location.
    ''' </summary>
    Private Sub SetupViewerColumns(ByRef dgv As DataGridView)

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

#End Region ' Data Viewer Setup Binding Sources and DGV

#Region "Link Cell Utilities"

    ''' <summary>
    ''' Determines if the selected cell is a link cell in the 
    ''' results grid.
    ''' </summary>
    ''' <param name="cellEvent"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function IsANonHeaderLinkCell(ByVal cellEvent As DataGridViewCellEventArgs) As Boolean
        ' Row index -1 is the header row. Chart is the only link column the form adds.
        If TypeOf DataGridViewer.Columns(cellEvent.ColumnIndex) Is DataGridViewLinkColumn _
                            AndAlso cellEvent.RowIndex <> -1 Then
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Gets a file name of a temporary file with the contents of a 
    ''' measurement (arb) file.
    ''' </summary>
    ''' <param name="measurementFileRow">The row of the datagridview control containing 
    ''' information about the arb measurement file.</param>
    ''' <returns>A string referencing the full path and file name of the temporary file 
    ''' containing the contents of the arb measurement file.</returns>
    ''' <remarks></remarks>
    Private Function GetMeasurementFile(ByVal measurementFileRow As DataGridViewRow) As String
        ' The file name is fixed, so each call overwrites the previous temporary file in the
        ' folder that GetATEDataFolder returns.
        Dim tempMeasFile As String = System.IO.Path.Combine(GetATEDataFolder(), "Temp.txt")

        Try
            ' Read blob data from Datagrid DataSource and write the binary data to the temp file
            Dim bytes() As Byte

            ' A DBNull blob makes this cast throw, which the Catch below handles.
            bytes = CType(CType(measurementFileRow.DataBoundItem, DataRowView)("MeasurementFile"), Byte())
            Dim f As New System.IO.FileStream(tempMeasFile, IO.FileMode.Create, IO.FileAccess.Write)
            f.Write(bytes, 0, bytes.Length)
            f.Close()


            Return tempMeasFile

        Catch ex As Exception
            WriteLog(ex.ToString, TraceEventType.Error)
            MsgBox("Unexpected problem occurred. Please contact support group.", CType(MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, MsgBoxStyle), "Rendalor Test Executive")

            ' An empty path then makes the StreamReader in PlotMeasurementFile throw, so the click
            ' handler's Catch shows its message after this one.
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Plots and displays the arb measurement file.
    ''' </summary>
    ''' <param name="measurementFile">The file and path of the 
    ''' measurement file to read the measurement data and</param>
    ''' <param name="testDescription"></param>
    ''' <param name="measurementDescription"></param>
    ''' <remarks></remarks>
    Private Sub PlotMeasurementFile(ByVal measurementFile As String, ByVal testDescription As String, ByVal measurementDescription As String)
        ' --------------------
        ' Read the contents of the measurement file
        ' --------------------
        Dim mySR As New System.IO.StreamReader(measurementFile)
        Dim s As String
        Dim matrixSize As Integer
        Dim rowCnt As Integer
        Dim colCnt As Integer
        Dim temp(0 To 0) As String

        rowCnt = 0
        colCnt = 0
        Dim xString() As String
        Dim yString() As String
        Dim ulString() As String
        Dim llString() As String
        Dim Z(,) As String
        Dim up, low As Integer
        Dim initial As Boolean

        xString = Nothing
        yString = Nothing
        Z = Nothing
        ulString = Nothing
        llString = Nothing
        initial = True

        Try
        Do
            s = mySR.ReadLine
            If Not s Is Nothing Then
                ' Each line adds one point, so xString and yString grow by one element per line,
                ' whether the line has commas or not.
                ReDim Preserve xString(rowCnt)
                ReDim Preserve yString(rowCnt)
                If (InStr(s, ",") = 0) Then
                    ' Dont remove . otherswise we lost the 0 at the beginning of .345
                    xString(rowCnt) = (rowCnt + 1).ToString
                    yString(rowCnt) = CStr(Val((Trim(Split(s, ",")(0)))))
                Else
                    ' Determine how many occurences of commas (if any)
                    ''  Clean up X and Y string
                    ' If the X and Y are the only values on each row
                    If initial Then
                        temp = Split(s, ",")
                        matrixSize = temp.GetUpperBound(0)
                        initial = False
                    End If

                    ' Every later line is split by the first comma line's width, not its own. A
                    ' line with fewer fields throws IndexOutOfRangeException, the Finally closes
                    ' the reader, and the click handler's Catch reports the error.
                    Select Case matrixSize
                        Case 1
                            xString(rowCnt) = Trim(Split(s, ",")(0))
                            yString(rowCnt) = Trim(Split(s, ",")(1))
                        Case 2
                            xString(rowCnt) = Trim(Split(s, ",")(0))
                            yString(rowCnt) = Trim(Split(s, ",")(1))
                            ' With three fields, the third header decides the column's role. A
                            ' header containing SPEC or LIMIT together with LOWER fills llString,
                            ' one with SPEC or LIMIT but no LOWER fills ulString, and any other
                            ' third field is ignored.
                            If Trim(temp(2)).ToUpper.Contains("SPEC") Or Trim(temp(2)).ToUpper.Contains("LIMIT") Then
                                ' Determine Upper and Lower limit
                                If Trim(temp(2)).ToUpper.Contains("LOWER") Then
                                    ' ReDim Preserve sizes the limit array to the current row, so
                                    ' rows read before it, such as lines without commas, leave
                                    ' their entries as Nothing.
                                    ReDim Preserve llString(rowCnt)
                                    llString(rowCnt) = Trim(Split(s, ",")(2))
                                Else
                                    ReDim Preserve ulString(rowCnt)
                                    ulString(rowCnt) = Trim(Split(s, ",")(2))
                                End If
                            End If
                        Case 3
                            xString(rowCnt) = Trim(Split(s, ",")(0))
                            yString(rowCnt) = Trim(Split(s, ",")(1))
                            If Trim(temp(2)).ToUpper.Contains("SPEC") Or Trim(temp(2)).ToUpper.Contains("LIMIT") Then
                                ' Determine Upper and Lower limit
                                ReDim Preserve llString(rowCnt)
                                ' Both limit arrays are sized on every row, but the check below
                                ' reads only the third header field; the fourth header field's
                                ' text is never examined.
                                ReDim Preserve ulString(rowCnt)
                                ' A third header field containing LOWER means field 3 is the lower
                                ' limit and field 4 the upper. Otherwise the order is reversed.
                                If Trim(temp(2)).ToUpper.Contains("LOWER") Then
                                    llString(rowCnt) = Trim(Split(s, ",")(2))
                                    ulString(rowCnt) = Trim(Split(s, ",")(3))
                                Else
                                    ulString(rowCnt) = Trim(Split(s, ",")(2))
                                    llString(rowCnt) = Trim(Split(s, ",")(3))
                                End If
                            End If
                        Case Else
                            ' ReDim Preserve may only resize the last dimension, so the rows grow
                            ' along Z's second index. For example, "t,a,b,c,d" gives matrixSize 4,
                            ' and Z(0 to 3, row) holds a to d.
                            ReDim Preserve Z(0 To matrixSize, 0 To rowCnt)
                            xString(rowCnt) = Trim(Split(s, ",")(0))
                            For colCnt = 0 To matrixSize - 1
                                Z(colCnt, rowCnt) = Trim(Split(s, ",")(1 + colCnt))
                            Next
                    End Select
                End If
                rowCnt = rowCnt + 1
            End If
        Loop Until s Is Nothing
        Finally
            mySR.Close()
        End Try

        ' --------------------
        ' Show the chart for the number of columns in the file
        ' --------------------
        Dim myFrmChart As frmChart

        ' matrixSize 0 occurs when the file has no comma lines, because the Integer keeps its
        ' default of 0. Matrix sizes 0 and 1 both plot a single series with no limits.
        Select Case matrixSize
            Case 0, 1
                myFrmChart = New frmChart(m_ModelNumber, m_SerialNumber, testDescription & vbNewLine & measurementDescription, "Y", xString, yString, "Upper Limit", Nothing, "Lower Limit", Nothing)
                myFrmChart.Show()
            Case 2
                'No Upper Limit & Has Lower Limit
                If Not (llString Is Nothing) And ulString Is Nothing Then
                    myFrmChart = New frmChart(m_ModelNumber, m_SerialNumber, testDescription & vbNewLine & measurementDescription, "Y", xString, yString, "Upper Limit", Nothing, "Lower Limit", llString)
                    myFrmChart.Show()
                    'Has Upper limit & No Lower limit
                ElseIf Not (ulString Is Nothing) And llString Is Nothing Then
                    myFrmChart = New frmChart(m_ModelNumber, m_SerialNumber, testDescription & vbNewLine & measurementDescription, "Y", xString, yString, "Upper Limit", ulString, "Lower Limit", Nothing)
                    myFrmChart.Show()
                ElseIf Not (llString Is Nothing) And Not (ulString Is Nothing) Then
                    myFrmChart = New frmChart(m_ModelNumber, m_SerialNumber, testDescription & vbNewLine & measurementDescription, "Y", xString, yString, "Upper Limit", ulString, "Lower Limit", llString)
                    myFrmChart.Show()
                End If
            Case 3
                'No Upper Limit & Has Lower Limit
                If Not (llString Is Nothing) And ulString Is Nothing Then
                    myFrmChart = New frmChart(m_ModelNumber, m_SerialNumber, testDescription & vbNewLine & measurementDescription, "Y", xString, yString, "Upper Limit", Nothing, "Lower Limit", llString)
                    myFrmChart.Show()
                    'Has Upper limit & No Lower limit
                ElseIf Not (ulString Is Nothing) And llString Is Nothing Then
                    myFrmChart = New frmChart(m_ModelNumber, m_SerialNumber, testDescription & vbNewLine & measurementDescription, "Y", xString, yString, "Upper Limit", ulString, "Lower Limit", Nothing)
                    myFrmChart.Show()
                ElseIf Not (llString Is Nothing) And Not (ulString Is Nothing) Then
                    myFrmChart = New frmChart(m_ModelNumber, m_SerialNumber, testDescription & vbNewLine & measurementDescription, "Y", xString, yString, "Upper Limit", ulString, "Lower Limit", llString)
                    myFrmChart.Show()
                End If
            Case Else
                ' Four or more commas use the frmChart overload that takes the Z matrix in place
                ' of a single y series.
                myFrmChart = New frmChart(m_ModelNumber, m_SerialNumber, testDescription & vbNewLine & measurementDescription, xString, Z, "Upper Limit", Nothing, "Lower Limit", Nothing)
                myFrmChart.Show()
        End Select
    End Sub

    ''' <summary>
    ''' Plots and displays a test point results for a given measurement ID.
    ''' </summary>
    ''' <param name="measurementID">The measurement ID to plot</param>
    ''' <param name="testDescription"></param>
    ''' <param name="measurementDescription"></param>
    ''' <remarks></remarks>
    Private Sub PlotTestPointResults(ByVal measurementID As Long, ByVal testDescription As String, ByVal measurementDescription As String)
        Dim testPointResultsTable As New DataTable
        ' The column list asks for every column of the three tables. The code below reads
        ' Parameter1, Result and the two TestSpec limits, so the query must return those columns.
        m_adapter.GetTestPointResults(testPointResultsTable, measurementID, "TestPoints.*, Specifications.*, TestPointResults.*")

        ' Setup Arrays to capture data and loop through datatable to fill array with values
        Dim xvalues(), yvalues() As String
        Dim xupperLimits(), yupperLimits() As String
        Dim xlowerLimits(), ylowerLimits() As String
        xvalues = Nothing
        yvalues = Nothing
        xupperLimits = Nothing
        yupperLimits = Nothing
        xlowerLimits = Nothing
        ylowerLimits = Nothing

        Dim count As Integer
        ' With no test point rows, the user gets a notice titled with the measurement ID and names
        ' instead of an empty chart.
        If testPointResultsTable.Rows.Count = 0 Then
            MsgBox("No 'Test Point' found for this measurement!", CType(MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, MsgBoxStyle), "Measurement ID #" & measurementID.ToString & ": " & testDescription & " (" & measurementDescription & ")")
            Exit Sub
        End If

        ' All the arrays are sized to the row count before the loop. count starts at 0, the
        ' Integer default, and indexes them in row order.
        ReDim Preserve xvalues(0 To testPointResultsTable.Rows.Count - 1)
        ReDim Preserve yvalues(0 To testPointResultsTable.Rows.Count - 1)
        ReDim Preserve xupperLimits(0 To testPointResultsTable.Rows.Count - 1)
        ReDim Preserve yupperLimits(0 To testPointResultsTable.Rows.Count - 1)
        ReDim Preserve xlowerLimits(0 To testPointResultsTable.Rows.Count - 1)
        ReDim Preserve ylowerLimits(0 To testPointResultsTable.Rows.Count - 1)
        For Each row As DataRow In testPointResultsTable.Rows
            ' Parameter1 gives x and Result gives y. A DBNull in either makes CStr throw, and the
            ' click handler's Catch reports it.
            xvalues(count) = CStr(row("Parameter1"))
            yvalues(count) = CStr(row("Result"))
            ' A missing limit leaves that point's entry as Nothing, so a limit line can have gaps.
            If Not IsDBNull(row("TestSpecUpperLimit")) Then
                yupperLimits(count) = CStr(row("TestSpecUpperLimit"))
            End If
            If Not IsDBNull(row("TestSpecLowerLimit")) Then
                ylowerLimits(count) = CStr(row("TestSpecLowerLimit"))
            End If
            count += 1
        Next

        ' The series is named "DataSeries", and both limit arrays are passed even when all their
        ' entries are Nothing.
        Dim f As New frmChart(m_ModelNumber, m_SerialNumber, testDescription & vbNewLine & measurementDescription, "DataSeries", xvalues, yvalues, "Upper Limit", yupperLimits, "Lower Limit", ylowerLimits)
        f.Show()
    End Sub

    ''' <summary>
    ''' Reads the XML file as text, runs it through the XSLT file, and writes the transformed bytes
    ''' to the target path, replacing any file already there.
    ''' </summary>
    Private Sub CreateWordFromXML(ByVal xmlFileName As String, ByVal xsltFileName As String, ByVal wordDocFullFileName As String)
        Dim xmlData As String
        xmlData = ParseXMLData(xmlFileName)

        Dim wordFileData() As Byte
        wordFileData = TransformXMLToWord(xmlData, xsltFileName)

        ' Save Word File
        Dim f As New System.IO.FileStream(wordDocFullFileName, IO.FileMode.Create)
        f.Write(wordFileData, 0, wordFileData.Length)
        f.Close()

    End Sub

    Private Function ParseXMLData(ByVal xmlFileName As String) As String

        ' UTF-8 is given explicitly, and the whole file is returned as a single string.
        Dim s As New System.IO.StreamReader(xmlFileName, System.Text.Encoding.UTF8)
        Return s.ReadToEnd

    End Function

    ''' <summary>
    ''' The XML text is read from memory, while the stylesheet is read from disk. The transform runs
    ''' with an empty argument list, and its output is buffered in a MemoryStream whose bytes are
    ''' returned.
    ''' </summary>
    Private Function TransformXMLToWord(ByVal xmlData As String, ByVal xsltName As String) As Byte()
        ' read the XML data
        Dim sr As New System.IO.StringReader(xmlData)
        Dim xmlr As System.Xml.XmlReader = System.Xml.XmlReader.Create(sr)

        ' need to read the XSLT
        Dim f As New System.IO.FileStream(xsltName, IO.FileMode.Open)
        Dim xsltReader As System.Xml.XmlReader = System.Xml.XmlReader.Create(f)
        Dim xslt As New System.Xml.Xsl.XslCompiledTransform
        Dim xets As New System.Xml.Xsl.XsltArgumentList
        Dim ms As New System.IO.MemoryStream
        xslt.Load(xsltReader)
        xslt.Transform(xmlr, xets, ms)

        ' return the resulting memory stream as bytes
        Return ms.ToArray

    End Function

#End Region ' Link Cell Utilities

#Region "Filters for All Results Group"

    ''' <summary>
    ''' Builds the test half of the filter from the checked items, combines it with the group half,
    ''' and applies the result to both binding sources.
    ''' </summary>
    Private Sub chkLstTestDesc_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkLstTestDesc.SelectedValueChanged
        testFilterString = ""
        If chkLstTestDesc.CheckedItems.Count = 0 Then
            ' With nothing checked, the filter matches only rows whose Test is an empty string, so
            ' the grid usually shows no rows.
            testFilterString = "[Test] = ''"
        Else
            For Each o As Object In chkLstTestDesc.CheckedItems
                ' Apostrophes are doubled for the filter expression, so O'Neil becomes 'O''Neil'.
                Dim s As String = CStr(o).Replace("'", "''")
                testFilterString += "[Test] = '" & s & "' OR "
            Next
            If testFilterString <> "" Then
                ' Removing three characters cuts the trailing "OR ". For example, items A and B
                ' give "[Test] = 'A' OR [Test] = 'B' OR ", which becomes "[Test] = 'A' OR [Test] =
                ' 'B' " with a harmless trailing space.
                testFilterString = testFilterString.Remove(testFilterString.Length - 3, 3)
            End If
        End If

        ' The list filters overwrite any text filter set by the Apply button, and the text filter
        ' in turn overwrites these.
        If groupFilterString = "" Then
            bndSrcLatestResults.Filter = testFilterString
            bndSrcAllResults.Filter = testFilterString
        Else
            bndSrcLatestResults.Filter = "(" & groupFilterString & ") AND (" & testFilterString & ")"
            bndSrcAllResults.Filter = "(" & groupFilterString & ") AND (" & testFilterString & ")"
        End If

        ' The grid is usually already bound to the chosen source, so SetViewerDataSource keeps its
        ' columns and only refreshes the link texts and widths.
        If ShowAllResultsToolStripMenuItem.Checked Then
            SetViewerDataSource(DataGridViewer, bndSrcAllResults)
        Else
            SetViewerDataSource(DataGridViewer, bndSrcLatestResults)
        End If

        ' Update Test Check Box on Filter change
        If chkAllTest.Checked Then
            If chkLstTestDesc.CheckedItems.Count <> chkLstTestDesc.Items.Count Then
                ' The Indeterminate state still counts as Checked, so CheckedChanged does not fire
                ' and the user's partial selection in the list is kept.
                chkAllTest.CheckState = CheckState.Indeterminate
            End If
        End If

    End Sub

    Private Sub chkLst_ItemCheck(ByVal sender As Object, ByVal e As ItemCheckEventArgs) Handles chkLstTestDesc.ItemCheck, chkLstGroupDesc.ItemCheck
        ' ItemCheck fires before the check state changes, so the rebuild is queued until after it.
        ' Only the selected item's toggle is handled; items checked while a list is filled or by
        ' the select-all boxes are rebuilt elsewhere.
        If e.Index <> CType(sender, CheckedListBox).SelectedIndex Then Return
        ' The handler is picked by which list raised the event, and EventArgs.Empty stands in for
        ' the original arguments because the handlers do not read them.
        If sender Is chkLstTestDesc Then
            Me.BeginInvoke(New EventHandler(AddressOf chkLstTestDesc_SelectedValueChanged), sender, EventArgs.Empty)
        Else
            Me.BeginInvoke(New EventHandler(AddressOf chkLstGroupDesc_SelectedValueChanged), sender, EventArgs.Empty)
        End If
    End Sub

    ''' <summary>
    ''' Builds the group half of the filter from the checked items, in the same way as the test
    ''' handler above.
    ''' </summary>
    Private Sub chkLstGroupDesc_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkLstGroupDesc.SelectedValueChanged
        groupFilterString = ""
        If chkLstGroupDesc.CheckedItems.Count = 0 Then
            ' With nothing checked, the filter matches only rows whose Test Group is an empty
            ' string.
            groupFilterString = "[Test Group] = ''"
        Else
            For Each o As Object In chkLstGroupDesc.CheckedItems
                Dim s As String = CStr(o).Replace("'", "''")
                groupFilterString += "[Test Group] = '" & s & "' OR "
            Next
            If groupFilterString <> "" Then
                groupFilterString = groupFilterString.Remove(groupFilterString.Length - 3, 3)
            End If
        End If

        ' The test half is Nothing until the test list has been rebuilt once, and in that case
        ' only the group half is applied.
        If testFilterString = "" Then
            bndSrcLatestResults.Filter = groupFilterString
            bndSrcAllResults.Filter = groupFilterString
        Else
            bndSrcLatestResults.Filter = "(" & groupFilterString & ") AND (" & testFilterString & ")"
            bndSrcAllResults.Filter = "(" & groupFilterString & ") AND (" & testFilterString & ")"
        End If

        If ShowAllResultsToolStripMenuItem.Checked Then
            SetViewerDataSource(DataGridViewer, bndSrcAllResults)
        Else
            SetViewerDataSource(DataGridViewer, bndSrcLatestResults)
        End If

        ' Update Group Check Box on Filter change
        If chkAllTestGroup.Checked Then
            If chkLstGroupDesc.CheckedItems.Count <> chkLstGroupDesc.Items.Count Then
                chkAllTestGroup.CheckState = CheckState.Indeterminate
            End If
        End If


    End Sub

    ''' <summary>
    ''' Checks or unchecks every group, then rebuilds the filter once, directly, after all items are
    ''' set. With an empty list, the rebuild still runs and gives "[Test Group] = ''".
    ''' </summary>
    Private Sub chkAllTestGroup_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAllTestGroup.CheckedChanged

        If chkAllTestGroup.Checked Then
            For i As Integer = 0 To chkLstGroupDesc.Items.Count - 1
                chkLstGroupDesc.SetItemChecked(i, True)
            Next
        Else
            For i As Integer = 0 To chkLstGroupDesc.Items.Count - 1
                chkLstGroupDesc.SetItemChecked(i, False)
            Next
        End If

        chkLstGroupDesc_SelectedValueChanged(sender, e)

    End Sub

    ''' <summary>
    ''' Does the same for the test list: it sets every item, then rebuilds once.
    ''' </summary>
    Private Sub chkAllTest_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAllTest.CheckedChanged

        If chkAllTest.Checked Then
            For i As Integer = 0 To chkLstTestDesc.Items.Count - 1
                chkLstTestDesc.SetItemChecked(i, True)
            Next
        Else
            For i As Integer = 0 To chkLstTestDesc.Items.Count - 1
                chkLstTestDesc.SetItemChecked(i, False)
            Next
        End If

        chkLstTestDesc_SelectedValueChanged(sender, e)

    End Sub

    ''' <summary>
    ''' The Apply toggle sets both binding sources directly. Switching it off clears their filters,
    ''' and the list checks, though still shown, take effect again only when a list changes.
    ''' </summary>
    Private Sub ToolStripButtonApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonApply.Click
        If ToolStripButtonApply.Checked = False Then
            bndSrcLatestResults.Filter = Nothing
            bndSrcAllResults.Filter = Nothing
        Else
            ' Only a truly empty box clears the filters. Whitespace alone is not "", so it trims
            ' to "LIKE '%%'", which matches every non-null value.
            If ToolStripTextBoxFilter.Text = "" Then
                bndSrcLatestResults.Filter = Nothing
                bndSrcAllResults.Filter = Nothing
            Else
                Dim filter As String
                ' A text filter replaces the list filters on both sources. A row matches when its
                ' group, test or measurement contains the text, with apostrophes doubled and
                ' brackets, * and % matched as typed.
                filter = "[Test Group] LIKE '%" & EscapeLikeValue(ToolStripTextBoxFilter.Text.Trim) & "%'" & _
                         " OR [Test] LIKE '%" & EscapeLikeValue(ToolStripTextBoxFilter.Text.Trim) & "%'" & _
                         " OR [Measurement] LIKE '%" & EscapeLikeValue(ToolStripTextBoxFilter.Text.Trim) & "%'"

                bndSrcLatestResults.Filter = filter
                bndSrcAllResults.Filter = filter
            End If
        End If

        ' The grid is rebound so that the link texts and layout match the newly filtered rows.
        If ShowAllResultsToolStripMenuItem.Checked Then
            SetViewerDataSource(DataGridViewer, bndSrcAllResults)
        Else
            SetViewerDataSource(DataGridViewer, bndSrcLatestResults)
        End If

    End Sub

    Private Sub ToolStripButtonClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonClear.Click
        ' Clearing reuses the Apply handler with Apply switched off, which removes both filters
        ' and rebinds the grid.
        ToolStripTextBoxFilter.Text = ""
        ToolStripButtonApply.Checked = False
        ToolStripButtonApply_Click(sender, e)
    End Sub

    Private Sub ToolStripTextBoxFilter_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ToolStripTextBoxFilter.KeyPress
        ' The Enter key produces character 13, the same value as Keys.Enter. It switches Apply on
        ' and applies the filter at once.
        If Asc(e.KeyChar) = Keys.Enter Then
            ToolStripButtonApply.Checked = True
            ToolStripButtonApply_Click(sender, e)
        Else
            ' While Apply is on, each key press reapplies the filter once the key has reached the
            ' text.
            If ToolStripButtonApply.Checked = True Then
                Me.BeginInvoke(New EventHandler(AddressOf ToolStripButtonApply_Click), sender, EventArgs.Empty)
            End If
        End If
    End Sub

#End Region ' Filters for All Results Group

End Class
