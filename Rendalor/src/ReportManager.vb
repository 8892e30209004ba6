' Builds Crystal Reports documents for manufacturing-test, service, Option 99 and test-time
' reports. Each one loads an .rpt file from the Crystal Reports folder beside the executable, then
' binds DataTables to the main report and to each subreport, choosing the table by subreport name.
' GetUnitTestData gathers the Option 99 inputs through the shared adapter: product data, latest
' results, test point results, measurement files and assets used. Before binding,
' FixTPUncertaintyAndSpecsColumns fills in missing test point specification values and adds
' FormattedResult columns whose precision follows the uncertainty. Asset rows are first rebuilt
' from the local database and only then extended from the MetTeam asset database, and callers keep
' that order.
Option Explicit On
Option Strict Off
Option Infer On

Imports System
Imports System.Data
Imports System.Drawing.Printing
Imports Rendalor.DatabaseLibrary
Imports CrystalDecisions.CrystalReports.Engine

Friend Class ReportManager

#Region "Private class members"
    Private _serverName As String
    Private _databaseName As String
    ''' <summary>
    ''' Database access used by GetUnitTestData and GetAssetUsedResultsFromDatabase; it is assigned
    ''' once, in the constructor.
    ''' </summary>
    Private _adapter As Adapter
#End Region

#Region "New"
    ''' <summary>
    ''' Only stores the arguments; no database or report work happens until one of the methods below
    ''' is called.
    ''' </summary>
    Public Sub New(serverName As String, databaseName As String, ByRef dbAdapter As Adapter)
        _serverName = serverName
        _databaseName = databaseName
        _adapter = dbAdapter
    End Sub
#End Region

#Region "Create Report"
    ''' <summary>
    ''' Binds latestResultTable to the main report, then walks the objects of every section and
    ''' opens each subreport to give it its own data source. One subreport gets the test point
    ''' table; every other subreport gets the latest results as well.
    ''' </summary>
    Public Function CreateManufacturingTestReport(latestResultTable As DataTable,
                                                  testPointResultsTable As DataTable) As ReportDocument
        Dim report As New ReportDocument
        ' The path is built from Application.StartupPath, so the Crystal Reports folder must sit
        ' next to the running executable.
        Dim reportFile As String = Application.StartupPath & "\Crystal Reports" & "\ManufacturingTestReport.rpt"
        report.Load(reportFile)
        report.SetDataSource(latestResultTable)

        Dim Sections As Sections = report.ReportDefinition.Sections
        Dim ReportObjects As ReportObjects
        Dim section As Section
        Dim reportObject As ReportObject
        Dim objSubreport As SubreportObject
        Dim subRep As ReportDocument

        For Each section In Sections
            ReportObjects = section.ReportObjects
            For Each reportObject In ReportObjects

                If (reportObject.Kind = CrystalDecisions.Shared.ReportObjectKind.SubreportObject) Then
                    objSubreport = CType(reportObject, CrystalDecisions.CrystalReports.Engine.SubreportObject)
                    subRep = objSubreport.OpenSubreport(objSubreport.SubreportName)
                    ' This is an exact, case-sensitive name match, unlike the Contains checks used
                    ' by the service and Option 99 reports.
                    If objSubreport.SubreportName = "TestPointResultsReport_Landscape.rpt" Then
                        subRep.SetDataSource(testPointResultsTable)
                    Else
                        subRep.SetDataSource(latestResultTable)
                    End If
                End If

            Next
        Next

        CreateManufacturingTestReport = report

    End Function
    '   Report for -PS & -Option110
    Public Function CreateServiceReport(calInfoTable As DataTable,
                                        latestResultTable As DataTable,
                                        testPointResultsTable As DataTable,
                                        measurementFileMultiColsTable As DataTable,
                                        reportFileName As String) As ReportDocument
        ' report file name is different for A4
        Dim ps As New PrintDocument
        ' The paper size comes from the default printer's settings, so the same call can pick a
        ' different layout file on another machine.
        If ps.DefaultPageSettings.PaperSize.Kind = PaperKind.A4 Then
            ' The suffix goes before the first ".rpt", e.g. "ServiceReport.rpt" becomes
            ' "ServiceReport_A4.rpt"; a name without ".rpt" gives IndexOf -1, and Insert then
            ' throws ArgumentOutOfRangeException.
            reportFileName = reportFileName.Insert(reportFileName.IndexOf(".rpt"), "_A4")
        End If
        Dim report As New ReportDocument
        Dim reportFile As String = Application.StartupPath & "\Crystal Reports" & "\" & reportFileName
        report.Load(reportFile)
        ' table for subreport DailyCheck
        Dim assetUsedTable = CreateAssetUsedTable()
        ' The table this builds is replaced below by the distinct view of assetUsedTable, so its
        ' own empty schema is never bound.
        Dim allAssetsUsedTable = CreateAllAssetsUsedTable()
        ' get asset used from Database
        GetAssetUsedResultsFromDatabase(assetUsedTable, latestResultTable)

        ' Reading Rows(0) requires latestResultTable to hold at least one row; the text is only
        ' used as a prefix for MetTeam log entries.
        Dim stringMsg = $"Generating Service report for {latestResultTable.Rows(0).Item("ModelDescription")}: {latestResultTable.Rows(0).Item("SerialNumber")}.{Environment.NewLine}"
        ' Check for assets from MetTrack database
        If InstallMode() = InstallModeEnum.Production Then
            ' Runs only in Production install mode and appends to the rows already gathered from
            ' the database, skipping group/asset pairs that are already present.
            GetAssetUsedResultsFromMetTrack(assetUsedTable, latestResultTable, stringMsg)
        End If
        ' asset used by DailyCheck
        Dim assetUsedByDailyCheck As New DataView(assetUsedTable)
        ' ToTable with distinct True keeps one row per unique combination of the six listed
        ' columns; dropping GroupTitle means an asset used in several groups appears once.
        allAssetsUsedTable = CType(assetUsedByDailyCheck.ToTable("AllAssetsInfo", True,
                                                         "AssetNumber", "ModelNumber", "Description", "SerialNumber",
                                                         "CalDueDate", "Manufacturer"), DataTable)
        ' Runs before the tables are given to the report, so the added FormattedResult columns and
        ' the filled specification values are part of the bound data. It adds FormattedResult
        ' unconditionally, so a table that already has that column makes the Add throw.
        FixTPUncertaintyAndSpecsColumns(latestResultTable, testPointResultsTable)
        ' Create DataSet  containing 'CalibrationInfo' & 'Measurements'  tables 
        Dim dsMeasurement As New DataSet
        dsMeasurement.DataSetName = "MeasurementDataSet"
        ' A DataTable can belong to only one DataSet at a time; adding a table that is already in
        ' another DataSet throws ArgumentException.
        dsMeasurement.Tables.Add(calInfoTable)
        dsMeasurement.Tables.Add(latestResultTable)
        report.SetDataSource(dsMeasurement)

        Dim Sections As Sections = report.ReportDefinition.Sections
        Dim ReportObjects As ReportObjects
        Dim section As Section
        Dim reportObject As ReportObject
        Dim objSubreport As SubreportObject
        Dim subRep As ReportDocument

        For Each section In Sections
            ReportObjects = section.ReportObjects
            For Each reportObject In ReportObjects
                If (reportObject.Kind = CrystalDecisions.Shared.ReportObjectKind.SubreportObject) Then
                    objSubreport = CType(reportObject, CrystalDecisions.CrystalReports.Engine.SubreportObject)
                    subRep = objSubreport.OpenSubreport(objSubreport.SubreportName)
                    ' Names are matched with Contains in this order, and the first match wins.
                    ' Both asset subreports receive assetUsedTable, which includes GroupTitle. Any
                    ' subreport not matched receives the whole DataSet.
                    If objSubreport.SubreportName.Contains("TestPointResults") Then
                        subRep.SetDataSource(testPointResultsTable)
                    ElseIf objSubreport.SubreportName.Contains("MeasurementFile6Cols") Then
                        Dim measurementFile6ColsTable As New DataTable
                        ' A new subset table is built each time a matching subreport is found.
                        GetTableSubsetMultiCols(measurementFile6ColsTable, measurementFileMultiColsTable, 6)
                        subRep.SetDataSource(measurementFile6ColsTable)
                    ElseIf objSubreport.SubreportName.Contains("Option99_AssetUsed") Or
                        objSubreport.SubreportName.Contains("AllAssetsUsed") Then
                        subRep.SetDataSource(assetUsedTable)
                    Else
                        subRep.SetDataSource(dsMeasurement)
                    End If
                End If
            Next
        Next

        CreateServiceReport = report

    End Function
    '   Report for -Option99
    Public Function CreateOption99Report(latestResultTable As DataTable,
                                         testPointResultsTable As DataTable,
                                         measurementFileTable As DataTable,
                                         measurementFileMultiColsTable As DataTable,
                                         assetUsedTable As DataTable,
                                         crOpt99ReportFileName As String,
                                         crAssetUsedReportFileName As String,
                                         crAllAssetUsedReportFileName As String) As ReportDocument
        ' Same section and subreport walk as the service report, except the main report is bound
        ' only to latestResultTable and the asset tables come from the caller.
        Dim report As New ReportDocument
        Dim reportFile As String = Application.StartupPath & "\Crystal Reports" & "\" & crOpt99ReportFileName
        report.Load(reportFile)
        ' Must run before SetDataSource for the same reason as in CreateServiceReport, and also
        ' only once per pair of tables.
        FixTPUncertaintyAndSpecsColumns(latestResultTable, testPointResultsTable)
        report.SetDataSource(latestResultTable)

        Dim Sections As Sections = report.ReportDefinition.Sections
        Dim ReportObjects As ReportObjects
        Dim section As Section
        Dim reportObject As ReportObject
        Dim objSubreport As SubreportObject
        Dim subRep As ReportDocument

        For Each section In Sections
            ReportObjects = section.ReportObjects
            For Each reportObject In ReportObjects
                If (reportObject.Kind = CrystalDecisions.Shared.ReportObjectKind.SubreportObject) Then
                    objSubreport = CType(reportObject, CrystalDecisions.CrystalReports.Engine.SubreportObject)
                    subRep = objSubreport.OpenSubreport(objSubreport.SubreportName)
                    If objSubreport.SubreportName.Contains("TestPointResults") Then
                        subRep.SetDataSource(testPointResultsTable)
                    ElseIf objSubreport.SubreportName.Contains("MeasurementFile6Cols") Then
                        Dim measurementFile6ColsTable As New DataTable
                        GetTableSubsetMultiCols(measurementFile6ColsTable, measurementFileMultiColsTable, 6)
                        subRep.SetDataSource(measurementFile6ColsTable)
                    ElseIf objSubreport.SubreportName.Contains("MeasurementFile") Then
                        subRep.SetDataSource(measurementFileTable)
                    ElseIf objSubreport.SubreportName = crAssetUsedReportFileName _
                            Or objSubreport.SubreportName = crAllAssetUsedReportFileName Then
                        subRep.SetDataSource(assetUsedTable)
                    Else
                        subRep.SetDataSource(latestResultTable)
                    End If
                End If
            Next
        Next

        CreateOption99Report = report

    End Function
    ''' <summary>
    ''' Returns, through the ByRef argument, a copy holding only the rows that use exactly colCount
    ''' title columns. A row counts when Column{N}Title is filled and Column{N+1}Title is missing,
    ''' null or empty. With colCount 6, a row with Column6Title "A" and Column7Title empty is kept,
    ''' while a row that also has Column7Title "B" is skipped.
    ''' </summary>
    Private Sub GetTableSubsetMultiCols(ByRef measFileMultiColsSubset As DataTable,
                                        measurementFileMultiColsTable As DataTable,
                                        colCount As Integer)
        ' Clone copies the schema without rows, so ImportRow below keeps the same column layout
        ' and values.
        measFileMultiColsSubset = measurementFileMultiColsTable.Clone
        ' When the source has no Column{N}Title, the result has no rows but is given string Title,
        ' Value and Unit columns for 1 to N, adding only those that are not already there.
        If Not measurementFileMultiColsTable.Columns.Contains("Column" & colCount & "Title") Then
            For i = 1 To colCount
                ' header
                Dim fieldName = "Column" & i & "Title"
                If Not measFileMultiColsSubset.Columns.Contains(fieldName) Then
                    measFileMultiColsSubset.Columns.Add(New DataColumn(fieldName, GetType(String)))
                End If
                ' values
                fieldName = "Column" & i & "Value"
                If Not measFileMultiColsSubset.Columns.Contains(fieldName) Then
                    measFileMultiColsSubset.Columns.Add(New DataColumn(fieldName, GetType(String)))
                End If
                ' unit
                fieldName = "Column" & i & "Unit"
                If Not measFileMultiColsSubset.Columns.Contains(fieldName) Then
                    measFileMultiColsSubset.Columns.Add(New DataColumn(fieldName, GetType(String)))
                End If
            Next
        Else
            For Each row As DataRow In measurementFileMultiColsTable.Rows
                Dim importThisRow = True
                Dim titleN As String = "Column" & colCount & "Title"
                ' In VB, + binds tighter than &, so colCount + 1 is added before concatenation,
                ' e.g. 6 gives "Column7Title".
                Dim titleNplusOne As String = "Column" & colCount + 1 & "Title"

                ' first check 'title' column is null or empty string
                If IsDBNull(row.Item(titleN)) OrElse row.Item(titleN) = String.Empty Then
                    importThisRow = False
                End If
                ' now check the following 'title' column is null or empty string
                If (measurementFileMultiColsTable.Columns.Contains(titleNplusOne) AndAlso
                    (Not IsDBNull(row.Item(titleNplusOne)) AndAlso
                    Not row.Item(titleNplusOne) = String.Empty)) Then
                    importThisRow = False
                End If

                If importThisRow Then
                    measFileMultiColsSubset.ImportRow(row)
                End If
            Next
        End If

    End Sub
    '   End of create Reports
    Public Function CreateTestTimeReport(testTimeTable As DataTable, dateFrom As String, dateTo As String) As ReportDocument
        ' Binds testTimeTable directly and sets the graph title formula; no subreports are walked
        ' here.
        Dim report As New ReportDocument
        Dim reportFile As String = Application.StartupPath & "\Crystal Reports" & "\TestTimeReport.rpt"
        report.Load(reportFile)

        report.SetDataSource(testTimeTable)

        Dim period = dateFrom & " to " & dateTo
        ' The text is wrapped in double quotes so that the formula is a Crystal string literal,
        ' e.g. "Period: <from> to <to>".
        report.DataDefinition.FormulaFields("graphTitle").Text = """Period: " & period & """"
        CreateTestTimeReport = report
    End Function
    ' Returns an empty table in which to add rows of Asset Used information
    Public Function CreateAssetUsedTable() As DataTable
        ' Rows.Add calls elsewhere pass values by position, so this column order (GroupTitle,
        ' AssetNumber, ModelNumber, Description, SerialNumber, CalDueDate, Manufacturer) must not
        ' change.
        Dim tbl As New DataTable
        Dim col As DataColumn

        ' define columns
        col = New DataColumn("GroupTitle", GetType(String))
        tbl.Columns.Add(col)
        col = New DataColumn("AssetNumber", GetType(String))
        tbl.Columns.Add(col)
        col = New DataColumn("ModelNumber", GetType(String))
        tbl.Columns.Add(col)
        col = New DataColumn("Description", GetType(String))
        tbl.Columns.Add(col)
        col = New DataColumn("SerialNumber", GetType(String))
        tbl.Columns.Add(col)
        col = New DataColumn("CalDueDate", GetType(DateTime))
        tbl.Columns.Add(col)
        col = New DataColumn("Manufacturer", GetType(String))
        tbl.Columns.Add(col)
        Return tbl
    End Function
    ' Returns an empty table in which to add rows of All Asset info
    Private Function CreateAllAssetsUsedTable() As DataTable
        ' Same columns as CreateAssetUsedTable minus GroupTitle, matching the six columns kept by
        ' the distinct view in CreateServiceReport.
        Dim tbl As New DataTable
        Dim col As DataColumn

        ' define columns
        col = New DataColumn("AssetNumber", GetType(String))
        tbl.Columns.Add(col)
        col = New DataColumn("ModelNumber", GetType(String))
        tbl.Columns.Add(col)
        col = New DataColumn("Description", GetType(String))
        tbl.Columns.Add(col)
        col = New DataColumn("SerialNumber", GetType(String))
        tbl.Columns.Add(col)
        col = New DataColumn("CalDueDate", GetType(DateTime))
        tbl.Columns.Add(col)
        col = New DataColumn("Manufacturer", GetType(String))
        tbl.Columns.Add(col)
        Return tbl
    End Function
    ' The result will be presented using the same precision as the uncertainty,
    ' e.g. Result = 21.46, Uncertainty = 0.1 (in dB) -> Result = 21.5 (one decimal)
    Private Function FormatResultToTwoSignificantFigures(result As Double, uncertainty As String) As String
        ' Rounds to two significant figures of the uncertainty, capped at the number of decimals
        ' written in the uncertainty string. With uncertainty "0.25", exp is -1 and zeroPosition
        ' is 2, with two decimals written, so 3.14159 becomes "3.14". With "25", exp is 1 and
        ' zeroPosition is 0, so the result gets no decimals.
        Dim sResult As String = String.Empty
        Dim decimalPlaces As Integer, zeroPosition As Integer
        Dim exp As Integer
        Dim sUnc As String = uncertainty.Trim

        ' An uncertainty of zero gives Log10 of negative infinity, and converting that to Integer
        ' throws OverflowException. A non-numeric string makes Convert.ToDecimal throw.
        exp = CType(Math.Floor(Math.Log10(CType(Convert.ToDecimal(sUnc), Double))), Integer)
        zeroPosition = -(exp - 1)
        'check how many digits after DP
        If InStr(sUnc, ".") > 0 Then
            ' Counts the characters after the first ".", e.g. "0.1" has length 3 and the point at
            ' position 2, so it has 1 decimal place.
            decimalPlaces = Len(sUnc) - InStr(sUnc, ".")
        Else
            '   uncertainty is an integer
            decimalPlaces = 0
        End If

        ' Worked case from the header: "0.1" gives exp -1 and zeroPosition 2, which is capped to
        ' the 1 decimal written, so 21.46 becomes 21.5.
        If zeroPosition > decimalPlaces Then
            zeroPosition = decimalPlaces
        End If
        ' A negative position means rounding left of the decimal point. With uncertainty "250",
        ' exp is 2 and zeroPosition is -1, so the factor is 10 and 1234.5 becomes 123.45, then
        ' 123, then 1230.
        If zeroPosition < 0 Then
            Dim i As Integer
            ' need to round to tens/hundreds/thousands
            Dim factor As Integer = 1
            For i = 1 To -zeroPosition
                factor *= 10
            Next
            result /= factor
            ' Math.Round without a MidpointRounding argument rounds midpoints to even, while the
            ' other branch uses AwayFromZero.
            result = Math.Round(result)
            result *= factor
        Else
            ' round to zeroPosition relative to the decimal point
            result = Math.Round(result, zeroPosition, MidpointRounding.AwayFromZero)
        End If

        If zeroPosition < 0 Then
            sResult = result.ToString
        Else
            ' The "F" format keeps trailing zeros, so a result of 21.5 with zeroPosition 2 is
            ' shown as "21.50".
            sResult = result.ToString("F" & zeroPosition.ToString)
        End If

        FormatResultToTwoSignificantFigures = sResult

    End Function
    ' This subroutine will format the result wrt. to the uncertainty
    ' e.g. Result = 21.46, Uncertainty = 0.1 (in dB) -> Result = 21.5 (one decimal)
    Private Sub FixTPUncertaintyAndSpecsColumns(ByRef latestResultTable As DataTable,
                                           ByRef testPointResultsTable As DataTable)
        ' Determine if test point results table contains the required columns (TestPointUncertainty, 
        ' TestPointSalesSpecLowerLimit, TestPointSalesSpecUpperLimit); if not, they would be fetched 
        ' again from specifaction table
        If Not testPointResultsTable.Columns.Contains("TestPointUncertainty") Then
            ' The three columns are added together, so the table is expected to have all three or
            ' none; if only some exist, Add throws on the duplicate name.
            testPointResultsTable.Columns.Add(New DataColumn("TestPointUncertainty", GetType(String)))
            testPointResultsTable.Columns.Add(New DataColumn("TestPointSalesSpecUpperLimit", GetType(String)))
            testPointResultsTable.Columns.Add(New DataColumn("TestPointSalesSpecLowerLimit", GetType(String)))
        End If
        If Not testPointResultsTable.Columns.Contains("TestPointUncertaintyUnit") Then
            testPointResultsTable.Columns.Add(New DataColumn("TestPointUncertaintyUnit", GetType(String)))
            testPointResultsTable.Columns.Add(New DataColumn("TestPointSpecUnits", GetType(String)))
        End If
        ' Add a column that contains the formatted result (with the right number of decimals)
        testPointResultsTable.Columns.Add(New DataColumn("FormattedResult", GetType(String)))
        ' Both tables gain FormattedResult here; a second call on the same tables throws
        ' DuplicateNameException.
        latestResultTable.Columns.Add(New DataColumn("FormattedResult", GetType(String)))

        ' Step through the "latest results" result set
        For Each resrow As DataRow In latestResultTable.Rows
            ' Each latest-result row gets exactly one FormattedResult: empty for a missing Result,
            ' Pass or Fail for pass/fail types, rounded when Uncertainty is numeric, and otherwise
            ' the raw Result text.
            If _
            IsDBNull(resrow.Item("Result")) Or
            IsNothing(resrow.Item("Result")) Then
                resrow.Item("FormattedResult") = String.Empty
            ElseIf resrow.Item("ResultTypeID") = Adapter.TestResultType.PassFail Then
                If CBool(resrow.Item("Result")) = True Then
                    resrow.Item("FormattedResult") = "Pass"
                Else
                    resrow.Item("FormattedResult") = "Fail"

                End If
            ElseIf Not IsDBNull(resrow.Item("Uncertainty")) AndAlso _
                    Not IsNothing(resrow.Item("Uncertainty")) AndAlso _
                    IsNumeric(resrow.Item("Uncertainty")) Then
                ' Here the uncertainty is used as stored, unlike the test point loop below, which
                ' rounds the uncertainty first.
                resrow.Item("FormattedResult") = FormatResultToTwoSignificantFigures(CDbl(resrow.Item("Result")), CStr(resrow.Item("Uncertainty")))
            Else
                resrow.Item("FormattedResult") = resrow.Item("Result").ToString
            End If
        Next

        ' Step through the test point results
        For Each resrow As DataRow In testPointResultsTable.Rows
            Dim specdetails() As DataRow = Nothing

            If latestResultTable.Columns.Contains("SpecsID") Then
                ' Uses whichever SpecsID column name the latest-results table carries; if it has
                ' neither, specdetails stays Nothing and the Length check below throws.
                specdetails = latestResultTable.Select("SpecsID=" & resrow.Item("SpecsID").ToString)
            ElseIf latestResultTable.Columns.Contains("Measurements.SpecsID") Then
                specdetails = latestResultTable.Select("Measurements.SpecsID=" & resrow.Item("SpecsID").ToString)
            End If

            ' Values are copied only when exactly one latest-result row matches, and only into
            ' cells that are DBNull, so values the test point query already returned are kept.
            If specdetails.Length = 1 Then
                If IsDBNull(resrow.Item("TestPointUncertainty")) Then
                    resrow.Item("TestPointUncertainty") = specdetails(0).Item("Uncertainty")
                End If
                If IsDBNull(resrow.Item("TestPointUncertaintyUnit")) Then
                    resrow.Item("TestPointUncertaintyUnit") = specdetails(0).Item("UncertaintyUnit")
                End If
                If IsDBNull(resrow.Item("TestPointSalesSpecUpperLimit")) Then
                    resrow.Item("TestPointSalesSpecUpperLimit") = specdetails(0).Item("SalesSpecUpperLimit")
                End If
                If IsDBNull(resrow.Item("TestPointSalesSpecLowerLimit")) Then
                    resrow.Item("TestPointSalesSpecLowerLimit") = specdetails(0).Item("SalesSpecLowerLimit")
                End If
                If IsDBNull(resrow.Item("TestPointSpecUnits")) Then
                    resrow.Item("TestPointSpecUnits") = specdetails(0).Item("SpecUnits")
                End If
            End If

            If _
            IsDBNull(resrow.Item("Result")) Or
            IsNothing(resrow.Item("Result")) Then
                resrow.Item("FormattedResult") = String.Empty
            ElseIf Not IsDBNull(resrow.Item("TestPointUncertainty")) AndAlso _
                    Not IsNothing(resrow.Item("TestPointUncertainty")) AndAlso _
                    IsNumeric(resrow.Item("TestPointUncertainty")) Then
                Dim dblUnc As Double
                ' The uncertainty is rounded against itself before the result is formatted with
                ' it. For example, "0.123" gives zeroPosition 2, so it becomes "0.12", and the
                ' result is then shown with 2 decimals.
                If Double.TryParse(resrow.Item("TestPointUncertainty").ToString, dblUnc) Then
                    resrow.Item("TestPointUncertainty") = FormatResultToTwoSignificantFigures(dblUnc, CStr(resrow.Item("TestPointUncertainty")))
                    resrow.Item("FormattedResult") = FormatResultToTwoSignificantFigures(CDbl(resrow.Item("Result")), CStr(resrow.Item("TestPointUncertainty")))
                Else
                    resrow.Item("FormattedResult") = resrow.Item("Result").ToString
                End If
            Else
                resrow.Item("FormattedResult") = resrow.Item("Result").ToString
            End If
        Next

    End Sub

#End Region

    ''' <summary>
    ''' Fills the five ByRef tables in a fixed order: product record, latest results, test point
    ''' results, measurement files, multi-column files, then assets. Any failed query logs the
    ''' error, shows a message box and returns False, and tables filled before that point keep their
    ''' contents.
    ''' </summary>
    Public Function GetUnitTestData(modelNumber As String,
                                    serialNumber As String,
                                    ByRef latestResultTable As DataTable,
                                    ByRef testPointResultsTable As DataTable,
                                    ByRef measurementFileTable As DataTable,
                                    ByRef measurementFileMultiColsTable As DataTable,
                                    ByRef assetUsedTable As DataTable) As Boolean

        Dim success = False

        ' stnType must be Production or Service; any other mode stops before any database call.
        If Not (stnType = Adapter.StationType.Production) AndAlso
            Not (stnType = Adapter.StationType.Service) Then
            MsgBox("Option 99 Report is only available for Production and Service application modes", MsgBoxStyle.Information, "Unsupported Application Mode")
            Return False
        End If

        Dim stringMsg = $"Generating Option 99 report for {modelNumber}: {serialNumber}.{Environment.NewLine}"

        '   Get product ID and options of the product
        Dim dtProInfo = New DataTable
        If Not _adapter.GetProductInformation(dtProInfo, serialNumber, modelNumber, Adapter.ProductStatus.Complete,
                                              "Products.ProductID AS ProductID,Options") Then
            WriteLog(stringMsg & "Failed to get product information.", TraceEventType.Error)
            MsgBox("Failed to get product information for " & modelNumber & ": " & serialNumber, MsgBoxStyle.Critical, "Get Unit Test Data")
            Return False
        End If
        ' Both zero and several matching product records are rejected, so productID below always
        ' comes from a single row.
        If Not dtProInfo.Rows.Count = 1 Then
            WriteLog(stringMsg & "One Products record not found.", TraceEventType.Error)
            MsgBox("One Products record not found for " & modelNumber & ": " & serialNumber, MsgBoxStyle.Critical, "Get Unit Test Data")
            Return False
        End If
        '   Some products of older revision contain Null in Option column
        Dim option1 As String = ""
        ' A null Options value is replaced by an empty string before it is passed to the results
        ' query.
        If Not dtProInfo.Rows.Item(0).IsNull("Options") Then
            option1 = CStr(dtProInfo.Rows.Item(0).Item("Options"))
        End If
        Dim productID = CLng(dtProInfo.Rows(0)("ProductID"))

        ' Latest results table
        latestResultTable = New DataTable("Measurements")
        '   Model Description returned with revision
        If Not _adapter.GetExternalMeasurementResultLatest(latestResultTable, serialNumber, modelNumber, option1, stnType, "*", 0L) Then
            WriteLog(stringMsg & "Failed to 'Get External Measurement Result Latest'!", TraceEventType.Error)
            MsgBox("Failed to 'Get External Measurement Result Latest'!  Please contact support group.", MsgBoxStyle.Critical, "Get Unit Test Data")
            Return False
        End If
        For Each row As DataRow In latestResultTable.Rows
            Dim modelDesc = String.Empty
            Dim revision = String.Empty
            ' Only the description part is written back into ModelDescription; the revision
            ' out-value is discarded.
            GetRevisionFromModelDescription(CStr(row.Item("ModelDescription")), modelDesc, revision)
            row.Item("ModelDescription") = modelDesc
        Next

        ' Test Point results table
        testPointResultsTable = New DataTable("TestPointResults")
        If Not _adapter.GetProductTestPointResults(testPointResultsTable, productID, stnType,
                                                   "TestPoints.*, Specifications.*, TestPointResults.*, TestPointSet.*, Uncertainty.TestValue as Uncertainty",
                                                   True) Then
            WriteLog(stringMsg & "Failed to 'Get Product Test Point Results'.", TraceEventType.Error)
            MsgBox("Failed to 'Get Product Test Point Results' for ProductID: " & productID & "!  Please contact support group.", MsgBoxStyle.Critical, "Get Unit Test Data")
            Return False
        End If

        ' Measurement Files database table
        measurementFileTable = New DataTable("MeasurementFiles")
        If Not _adapter.GetProductMeasurementFiles(measurementFileTable, productID, stnType) Then
            WriteLog(stringMsg & "Failed to 'Get Product Measurement Files'.", TraceEventType.Error)
            MsgBox("Failed to 'Get Product Measurement Files' for ProductID: " & productID & "!  Please contact support group.", MsgBoxStyle.Critical, "Get Unit Test Data")
            Return False
        End If

        '   For the tests with multiple measurement files to be printed/shown in one single column in report
        measurementFileMultiColsTable = New DataTable("MeasurementFileMultiCols")
        If Not _adapter.GetProductMeasurementFileMultiCols(measurementFileMultiColsTable, productID, stnType) Then
            WriteLog(stringMsg & "Failed to 'Get Product Measurement Files with Multiple Columns'.", TraceEventType.Error)
            MsgBox("Failed to 'Get Product Measurement Files with Multiple Columns' for ProductID: " & productID & "!  Please contact support group.", MsgBoxStyle.Critical, "Get Unit Test Data")
            Return False
        End If

        ' The database step must come first because it replaces assetUsedTable; the MetTeam step
        ' then appends to it. Failures inside either asset step are reported there and do not
        ' change the True result.
        GetAssetUsedResultsFromDatabase(assetUsedTable, latestResultTable)

        GetAssetUsedResultsFromMetTrack(assetUsedTable, latestResultTable, stringMsg)
        success = True

        Return success

    End Function

#Region "Local Asset"
    ' run through the latest results to find the asset IDs and store them in the assetUsedTable
    Private Sub GetAssetUsedResultsFromDatabase(ByRef assetUsedTable As DataTable, latestResultTable As DataTable)
        ' Rebuilds assetUsedTable from the assets the adapter links to the latest measurements. It
        ' adds one row per distinct combination of group, asset number, model, description, serial
        ' number and due date.
        Dim dailyCheckGroupId As String = Nothing
        ' Empty DataTable with Asset Used columns
        assetUsedTable = CreateAssetUsedTable()

        ' query the DB for the asset information (if any)
        ' the number of rows in returnTable depends on the number of different assets used for the
        ' displayed measurements.  If there are no assets used, then the number of returned rows will be 0
        Dim assetInfoTable = New DataTable
        ' The returned table has one row per asset and measurement link; with no assets used it
        ' stays empty and the loop below does nothing.
        _adapter.GetAssetsForMeasurements(latestResultTable, assetInfoTable)

        ' Step through each asset, find the asset name and group heading
        For Each assetRow As DataRow In assetInfoTable.Rows
            ' find the measurement record, by matching MeasurementID, that the asset is associated with
            Dim latestMeasRowArray() As DataRow = latestResultTable.Select("MeasurementID = " & assetRow.Item("MeasurementID"))
            ' Takes the group of the first matching measurement; an asset whose MeasurementID has
            ' no row in latestResultTable makes the index (0) throw.
            dailyCheckGroupId = latestMeasRowArray(0).Item("GroupTitle").ToString

            ' get the model
            Dim model As String = String.Empty
            If Not IsDBNull(assetRow.Item("AssetModel")) Then
                model = CStr(assetRow.Item("AssetModel"))
            End If

            ' get the description
            Dim assetDesc As String = String.Empty
            If Not IsDBNull(assetRow.Item("AssetDescription")) Then
                assetDesc = CStr(assetRow.Item("AssetDescription"))
            End If

            ' get the serial number
            Dim serialNumber As String = String.Empty
            If Not IsDBNull(assetRow.Item("AssetSerialNumber")) Then
                serialNumber = CStr(assetRow.Item("AssetSerialNumber"))
            End If

            ' get the cal due date - set it to nothing if the cal is not required
            Dim calDueDate As String = String.Empty
            If Not IsDBNull(assetRow.Item("AssetCalDueDate")) Then
                calDueDate = CStr(assetRow.Item("AssetCalDueDate"))
            End If

            ' AssetCalRequired is read late-bound as a Boolean; when it is False, the due date
            ' becomes Nothing, so the lookup below tests CalDueDate with "is null".
            If Not assetRow.Item("AssetCalRequired") Then
                calDueDate = Nothing
            End If
            ' get the manufacturer
            Dim manufacturer As String = String.Empty
            If Not IsDBNull(assetRow.Item("AssetManufacturer")) Then
                manufacturer = CStr(assetRow.Item("AssetManufacturer"))
            End If

            Dim selectStr As String
            ' Single quotes are doubled because that is how DataTable.Select escapes them inside
            ' string literals. Manufacturer is not part of the duplicate check.
            selectStr = "GroupTitle = '" & dailyCheckGroupId.Replace("'", "''") & "' AND AssetNumber = '" & assetRow.Item("AssetNumber").ToString.Replace("'", "''") & "' "
            selectStr = selectStr & UpdateSelectString("ModelNumber", model)
            selectStr = selectStr & UpdateSelectString("Description", assetDesc)
            selectStr = selectStr & UpdateSelectString("SerialNumber", serialNumber)
            selectStr = selectStr & UpdateSelectString("CalDueDate", calDueDate)

            ' add values to table if they do not exist
            Dim rowArray = assetUsedTable.Select(selectStr)
            If rowArray.Length = 0 Then
                ' Values follow the column order set in CreateAssetUsedTable.
                assetUsedTable.Rows.Add(dailyCheckGroupId, assetRow.Item("AssetNumber"), model, assetDesc, serialNumber, calDueDate, manufacturer)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Builds one AND clause for DataTable.Select. ("ModelNumber", "AB'1") gives " AND
    ''' ModelNumber='AB''1'", and Nothing gives " AND ModelNumber is null". An empty string is not
    ''' Nothing, so it matches as ''.
    ''' </summary>
    Private Function UpdateSelectString(fieldName As String, field As Object) As String
        Dim selectStr As String = " AND " & fieldName
        If IsNothing(field) OrElse IsDBNull(field) Then
            selectStr = selectStr & " is null"
        Else
            If field.GetType.Equals(GetType(Date)) Then
                selectStr = selectStr & "=#" & CStr(field) & "#"
            Else
                selectStr = selectStr & "='" & CStr(field).Replace("'", "''") & "'"
            End If
        End If
        UpdateSelectString = selectStr
    End Function
    ''' <summary>
    ''' Adds assets that are listed in each result's AssetUsed text and not yet in assetUsedTable
    ''' for the same group, looking each one up in the MetTeam database. Unlike the database
    ''' version, it keeps existing rows and only appends.
    ''' </summary>
    Private Sub GetAssetUsedResultsFromMetTrack(ByRef assetUsedTable As DataTable,
                                                latestResultTable As DataTable, Optional logmsg As String = "Generating Option report.  ")
        Dim dailyCheckGroupId As String = Nothing
        Dim assetUsedStr As String = Nothing

        ' Determine if we have any assets used for the displayed measurements
        For Each resultsRow As DataRow In latestResultTable.Rows

            ' extract the Asset Used string for the current measurement
            If Not IsDBNull(resultsRow.Item("AssetUsed").ToString) Then
                assetUsedStr = resultsRow.Item("AssetUsed").ToString
            Else
                assetUsedStr = Nothing
            End If

            ' In VB, comparing a String with Nothing treats Nothing as an empty string, so results
            ' with an empty AssetUsed value are skipped here.
            If Not assetUsedStr = Nothing Then
                ' there are assets used for the current measurement

                ' extract the daily check group ID so that we can place the assets in the correct group
                ' if there are muliple daily check groups in a report, Crystal will insert a group
                ' page break and a new heading automatically
                dailyCheckGroupId = resultsRow.Item("GroupTitle").ToString

                ' if there are assets used, then the string will have the format "assetNum, assetNum, assetNum,..."
                ' so parse the string into a string array containing the individual asset numbers
                Dim assetNumArray() As String = Split(resultsRow.Item("AssetUsed").ToString, ",")

                ' Each piece from the split is used as the asset number exactly as it appears,
                ' both for the duplicate check and for the MetTeam query.
                For Each assetNumStr As String In assetNumArray

                    ' Check to see if this asset is already in the assetUsedTable table - if it is, then don't add it again
                    Dim rowArray() As DataRow = assetUsedTable.Select("GroupTitle = '" & dailyCheckGroupId.Replace("'", "''") & "' AND AssetNumber = '" & assetNumStr.Replace("'", "''") & "'")

                    ' if no row has been found in the assetUsedTable table for this asset
                    ' then add the asset to the table using the data retrieved from the met database
                    If rowArray.Length = 0 Then

                        ' create a temp table for the asset info
                        Dim assetInfoTable = New DataTable("AssetInfo")

                        ' A new MTrackAdapter is created for each asset that is not found in the
                        ' table.
                        Dim asset = New MTrackAdapter
                        If Not asset.GetLatestAssetInformation(assetInfoTable, assetNumStr) Then
                            WriteLog(logmsg & "Failed to query MetTeam database.", TraceEventType.Error)
                            MsgBox("Failed to query MetTeam database." & vbNewLine & vbNewLine & "Please try again later.", MsgBoxStyle.Information, "Database Unavailable")
                            ' Leaving here keeps the rows added so far, but the remaining assets
                            ' and result rows are not processed. The caller is not told that this
                            ' happened.
                            Exit Sub
                        End If

                        ' A missing asset is only logged, and the loop moves on to the next asset
                        ' number.
                        If assetInfoTable.Rows.Count = 0 Then
                            ' asset not found
                            WriteLog(logmsg & "Asset '" & assetNumStr & "' not found in MetTeam database.", TraceEventType.Error)
                            ' continue to next asset
                        ElseIf assetInfoTable.Rows.Count > 1 Then
                            ' duplicate assets found
                            WriteLog(logmsg & "Duplicate assets found in MetTeam database for Asset Number: " & assetNumStr, TraceEventType.Error)
                            MsgBox("Duplicate assets found in MetTeam database for Asset Number: " & assetNumStr & ".  Please contact support group.", MsgBoxStyle.Critical, "Database Error")
                            ' Duplicate MetTeam records stop the whole lookup, just like a failed
                            ' query.
                            Exit Sub
                        Else
                            ' Determine what the Cal Due Date should be used for the asset
                            ' If the asset has a "Permanent" or "Verifiable" calibration requirement,
                            ' then the Cal Due Date should be displayed, otherwise, it will be displayed
                            ' as "N/A" 
                            Dim calDueDateStr As Date
                            Dim assetModel As String = CStr(assetInfoTable.Rows(0).Item("Model"))
                            Dim assetDesc As String = CStr(assetInfoTable.Rows(0).Item("Description"))
                            Dim assetSerialNumber As String = CStr(assetInfoTable.Rows(0).Item("SerialNumber"))
                            calDueDateStr = CDate(assetInfoTable.Rows(0).Item("DueDate"))
                            ' Only a CalRequirement that starts with "1:" keeps the due date.
                            ' Otherwise the date is set to Nothing, which for a Date variable is
                            ' its default value, DateTime.MinValue, rather than a null.
                            If Not assetInfoTable.Rows(0).Item("CalRequirement").startsWith("1:") Then
                                calDueDateStr = Nothing
                            End If
                            Dim manufacturer As String = CStr(assetInfoTable.Rows(0).Item("Manufacturer"))

                            ' Add the asset row with the asset info to the asset used table
                            assetUsedTable.Rows.Add(dailyCheckGroupId, assetNumStr, assetModel, assetDesc, assetSerialNumber, calDueDateStr, manufacturer)
                        End If
                    End If
                Next
            End If
        Next
    End Sub
#End Region

End Class
