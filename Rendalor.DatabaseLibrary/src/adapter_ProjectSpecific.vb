' Builds and runs SQL queries that load test specifications and test point results into
' caller-supplied DataTables for reports. Each query method builds its SQL by string
' concatenation, posts a progress message through SendUpdate, and passes the statement to QueryDB,
' whose success flag it usually returns. Several methods first check the schema with TableExists.
' When TestPointsExtension exists, they hand the whole job to a variant that also left-joins the
' extension tables. Service variants add a serial-number condition built by GetExtSNFilterCriteria
' and DBExtSNFilterCriteria, and the single-specification lookup also trims its rows by report
' option codes taken from the product's calibration history.
Option Strict Off
Option Explicit On

Imports System
Imports System.Windows.Forms
Imports System.Data

Partial Public Class Adapter

#Region "Project Specific Queries"

#Region "  Reports"

    ''' <summary>
    ''' Fills the specifed DataTable with the specified test and product
    ''' criteria (used by the CKit report)
    ''' </summary>
    ''' <param name="table">The DataTable to fill</param>
    ''' <param name="productModel">Product model to be searched (Service)</param>
    ''' <param name="station">Station the test was/will be performed (Service)</param>
    ''' <param name="testID">Test ID</param>
    ''' <param name="serialNumber">Product Serial Number</param>
    ''' <param name="fields">Fields to be returned in the DataTable</param>
    ''' <returns>True for success, False for failure</returns>
    ''' <remarks>Service</remarks>
    Public Function GetOneProductTestSpecificationService(ByRef table As DataTable, ByVal productModel As String, ByVal station As StationType, ByVal testID As Long, ByVal serialNumber As String, Optional ByVal fields As String = "*") As Boolean

        Dim sql As String
        Dim preliminaryTable As DataTable
        Dim thisProductID As Integer
        Dim thisProductStatus As ProductStatus
        Dim thisOptions As String
        ' The serial-number criteria are built once here and used only in the WHERE clause through
        ' DBExtSNFilterCriteria.
        Dim allSerialNumberCriteria As String = GetExtSNFilterCriteria(serialNumber)

        'Check for valid user inputs
        If productModel = Nothing Then Return False

        ' An empty or null field list becomes "*". Because every forced column below is guarded by
        ' fields <> "*", a wildcard request gets no extra columns appended.
        If String.IsNullOrEmpty(fields) Then fields = "*"

        'Temporary fix until DB structure is changed for SectionTitle and ServiceTestOrder
        If fields <> "*" AndAlso Not fields.Contains("SectionTitle") Then
            ' The Contains checks match substrings, so any field text already naming the column
            ' skips the append. For example, "Test, Measurement" grows to "Test,
            ' Measurement,SectionTitle,Tests.TestID,ReportOptionCode".
            fields += ",SectionTitle"
        End If
        If fields <> "*" AndAlso Not fields.Contains("TestID") Then
            ' TestID is qualified with Tests because Specifications also carries a TestID column
            ' in this join. An unqualified name would be ambiguous.
            fields += ",Tests.TestID"
        End If

        ' ReportOptionCode is forced in so the column is there for the
        ' FilterDataBasedOnReportOptionCode step that runs after the calibration lookup.
        If fields <> "*" AndAlso Not fields.Contains("ReportOptionCode") Then

            'Include ReportOptionCode if not already included
            fields += ",ReportOptionCode"

        End If

        'Make SQL
        sql = "SELECT " & fields & _
            " FROM((((((Tests INNER JOIN TestGroup ON Tests.GroupID=TestGroup.GroupID)" & _
            " INNER JOIN TestListModifiers ON Tests.TestListModID=TestListModifiers.TestListModID)" & _
            " INNER JOIN TestFlow ON Tests.TestFlowID=TestFlow.TestFlowID)" & _
            " INNER JOIN TestResultType ON Tests.ResultTypeID=TestResultType.ResultTypeID)" & _
            " INNER JOIN ((Specifications INNER JOIN (ModelSpecsJoin INNER JOIN Models ON Models.ModelID=ModelSpecsJoin.ModelID)" & _
            " ON ModelSpecsJoin.SpecsID=Specifications.SpecsID)INNER JOIN ModelSpecsFilter ON ModelSpecsJoin.FilterID=ModelSpecsFilter.FilterID) ON Specifications.TestID=Tests.TestID" & _
            " ) LEFT JOIN (SELECT TestValue as Uncertainty, TestID as Tid FROM TestAttributes INNER JOIN Models ON Models.ModelID=TestAttributes.ModelID WHERE TestKey = 'Uncertainty' AND ModelDescription='" & Replace(productModel, "'", "''") & "') AS Uncertainty " & _
            " ON Uncertainty.Tid=Tests.TestID" & _
            "  ) LEFT JOIN ( SELECT ExtReportDetail.*, Tid FROM " & _
            " (SELECT TestValue as ExtRepID, TestID as Tid FROM TestAttributes INNER JOIN Models ON Models.ModelID=TestAttributes.ModelID " & _
            " WHERE TestKey = 'ExtReportID' AND ModelDescription='" & Replace(productModel, "'", "''") & "') AS TAExtRep INNER JOIN ExtReportDetail on TAExtRep.ExtRepID like ExtReportDetail.ExtReportID " & _
            " ) AS RepTitles  ON RepTitles.Tid=Tests.TestID" & _
            " WHERE Tests.TestID=" & testID & " AND Models.ModelDescription='" & Replace(productModel, "'", "''") & "'" & " AND ServiceTest=" & DBBool(True) & " AND " & DBExtSNFilterCriteria(allSerialNumberCriteria)


        ' The query above joins Tests to its group, modifier, flow and result-type tables and to
        ' the model/spec chain. It then left-joins the model's Uncertainty attribute and the
        ' ExtReportDetail rows whose ExtReportID pattern matches the test's ExtReportID attribute
        ' through LIKE. Tests without those attributes are kept, with null columns. Every embedded
        ' model description has its single quotes doubled.
        SendUpdate("Querying tables for '" & productModel & "' TestID(" & testID & ")...")

        ' A failed query returns False before any calibration lookup. On success the caller's
        ' table holds the unfiltered specification rows.
        If Not QueryDB(table, sql, True) Then Return False
        preliminaryTable = New DataTable

        ' The history for this serial and model is read with CalStatus 4 and 5 rows excluded. Its
        ' return value is not checked. The option filtering below runs only when exactly one
        ' history row remains, so zero or several rows leave the table unfiltered.
        GetCalHistory(preliminaryTable, serialNumber, productModel, "*", "CalStatus <> " & 5 & " AND CalStatus <> " & 4)

        'Use extension options
        If preliminaryTable.Rows.Count = 1 Then

            'If they are in Pre Cal need to use PreCalProductID
            If preliminaryTable.Rows(0)("CalStatus") = CalibrationStatus.PreCal Then

                ' The calibration stage decides which product record supplies the options: PreCal
                ' uses PreCalProductID and MidCal uses MidCalProductID. CInt raises an exception
                ' if the chosen column holds DBNull.
                thisProductID = CInt(preliminaryTable.Rows(0)("PreCalProductID"))

                'If they are in mid cal need to use MidCalProductID
            ElseIf preliminaryTable.Rows(0)("CalStatus") = CalibrationStatus.MidCal Then

                thisProductID = CInt(preliminaryTable.Rows(0)("MidCalProductID"))

                'If they are in post cal
            Else

                ' Every status other than PreCal and MidCal falls through to PostCalProductID.
                thisProductID = CInt(preliminaryTable.Rows(0)("PostCalProductID"))

            End If

            ' The options string is cleared before being passed by reference, so it starts empty
            ' even if the lookup sets nothing.
            thisOptions = String.Empty

            ' thisOptions and thisProductStatus are both filled by reference from the product ID,
            ' passed as text. Only the options string is used afterwards.
            GetOptionsFromProdId(thisOptions, thisProductStatus, thisProductID.ToString())

            ' Rows of the result table are removed or kept according to their report option code,
            ' matched against the product's options.
            FilterDataBasedOnReportOptionCode(table, thisOptions)

        End If

        ' At most one specification row is expected. Zero rows still returns True, while two or
        ' more rows return False with those rows left in the table.
        If table.Rows.Count > 1 Then
            Return False
        End If


        Return True

    End Function

#End Region

#Region "  Test Point Result"

    ''' <summary>
    ''' Fills the specified DataTable with the specified Test Point
    ''' Results (for the specified Measurement ID).
    ''' </summary>
    ''' <param name="table">DataTable to be filled</param>
    ''' <param name="measurementID">Measurement ID to be searched</param>
    ''' <param name="fields">Fields to be returned in the DataTable</param>
    ''' <returns>True for success, False for failure</returns>
    ''' <remarks>Database</remarks>
    Public Function GetTestPointResults(ByRef table As DataTable, ByVal measurementID As Long, Optional ByVal fields As String = "TestPoints.*, Specifications.*, TestPointResults.*") As Boolean

        ' An empty field list selects every column.
        If String.IsNullOrEmpty(fields) Then fields = "*"

        ' The schema is probed on every call. When the extension table exists, the work passes
        ' wholly to the three-argument overload, which adds a LEFT JOIN to TestPointsExtension.
        If TableExists("TestPointsExtension") Then
            Return GetTestPointResultsWithExtensions(table, measurementID, fields)
        End If

        ' The joins keep only measurements whose test has a TestPointSet row and recorded point
        ' results. Only current test points are returned, ordered by TestPointSequence.
        Dim sql As String = "SELECT " & fields & _
            " FROM (((((Measurements INNER JOIN Specifications ON Measurements.SpecsID = Specifications.SpecsID) " & vbCrLf & _
                 "INNER JOIN Tests ON Specifications.TestID = Tests.TestID) " & vbCrLf & _
                 "INNER JOIN TestPointSet ON Tests.TestID = TestPointSet.TestID) " & vbCrLf & _
                 "INNER JOIN TestPointResults ON Measurements.MeasurementID = TestPointResults.MeasurementID) " & vbCrLf & _
                 "INNER JOIN TestPoints ON TestPointResults.TestPointID = TestPoints.TestPointID) " & vbCrLf & _
            "WHERE TestPoints.IsCurrent = " & DBBool(True) & " AND Measurements.MeasurementID = " & measurementID & " ORDER BY TestPoints.TestPointSequence"

        SendUpdate("Querying Test Point Results (for MeasurementID = " & measurementID.ToString & ")...")
        ' The caller receives QueryDB's success flag. The table contents are whatever that call
        ' loaded.
        Return QueryDB(table, sql, True)

    End Function

    ''' <summary>
    ''' Fills the specified DataTable with the specified Test Point
    ''' Results (for the specified Measurement ID).
    ''' </summary>
    ''' <param name="table">DataTable to be filled</param>
    ''' <param name="measurementID">Measurement ID to be searched</param>
    ''' <returns>True for success, False for failure</returns>
    ''' <remarks>Database</remarks>
    Public Function GetTestPointResultsWithExtensions(ByRef table As DataTable, ByRef certType As UncertaintyType, ByRef sectionTitle As String, ByRef testUncertainty As String, ByVal measurementID As Long, Optional ByVal fields As String = "TestPoints.*, Specifications.*, TestPointResults.*") As Boolean
        ' All three output values are reset first, so a caller sees None or empty text when a
        ' lookup finds nothing.
        certType = UncertaintyType.None
        sectionTitle = String.Empty
        testUncertainty = String.Empty


        ' The measurement's product is used to find its model and that model's UncertaintyType.
        Dim sqlUncertainty As String = "SELECT Models.ModelID, UncertaintyType FROM (Measurements INNER JOIN Products on Measurements.ProductID=Products.ProductID) INNER JOIN Models on Models.ModelID=Products.ModelID WHERE MeasurementID=" & measurementID.ToString
        Dim UncertaintyTable As New DataTable

        ' The success flag is not checked. Only the row and column tests below decide whether
        ' certType is set.
        QueryDB(UncertaintyTable, sqlUncertainty, True)

        ' certType changes only when a row exists, the column is present and the value is not
        ' null. The stored number is cast straight to the enum.
        If UncertaintyTable.Rows.Count > 0 AndAlso UncertaintyTable.Columns.Contains("UncertaintyType") _
                AndAlso Not IsDBNull(UncertaintyTable.Rows(0)("UncertaintyType")) Then certType = CType(UncertaintyTable.Rows(0)("UncertaintyType"), UncertaintyType)

        Dim sqlSectionTitle As New DataTable
        ' Rows(0) is read without a count check, so a measurement that resolves to no model raises
        ' an exception here. The query takes the test's Uncertainty attribute value and a
        ' SectionTitle from ExtReportDetail, matched through the ExtReportID attribute with LIKE.
        Dim Sql As String = "SELECT Uncertainty.TestValue as Uncertainty, SectionTitle FROM ((((Measurements INNER JOIN Specifications on Measurements.SpecsID=Specifications.SpecsID) INNER JOIN Tests on Tests.TestID=Specifications.TestID) LEFT JOIN (SELECT * FROM TestAttributes WHERE TestKey='Uncertainty' and ModelID=" & UncertaintyTable.Rows(0).Item("ModelID").ToString & ") AS Uncertainty ON Tests.TestID=Uncertainty.TestID) LEFT JOIN (SELECT * FROM TestAttributes WHERE TestKey='ExtReportID' and ModelID=" & UncertaintyTable.Rows(0).Item("ModelID").ToString & ") AS ExtReportID ON Tests.TestID=ExtReportID.TestID) LEFT JOIN ExtReportDetail ON ExtReportID.TestValue like ExtReportDetail.ExtReportID WHERE MeasurementID=" & measurementID.ToString

        QueryDB(sqlSectionTitle, Sql, True)

        ' Only the first row is used. Null values leave the defaults set above.
        If sqlSectionTitle.Rows.Count > 0 Then
            If Not IsDBNull(sqlSectionTitle.Rows(0).Item("Uncertainty")) Then testUncertainty = CType(sqlSectionTitle.Rows(0).Item("Uncertainty"), String)
            If Not IsDBNull(sqlSectionTitle.Rows(0).Item("SectionTitle")) Then sectionTitle = CType(sqlSectionTitle.Rows(0).Item("SectionTitle"), String)
        End If

        ' The point rows come from GetTestPointResults, which itself switches to the extension
        ' overload when that table exists.
        Return GetTestPointResults(table, measurementID, fields)

    End Function

    ''' <summary>
    ''' Fills the specified DataTable with the specified Test Point
    ''' Results (for the specified Measurement ID).
    ''' </summary>
    ''' <param name="table">DataTable to be filled</param>
    ''' <param name="measurementID">Measurement ID to be searched</param>
    ''' <returns>True for success, False for failure</returns>
    ''' <remarks>Database</remarks>
    Public Function GetTestPointResultsWithExtensions(ByRef table As DataTable, ByVal measurementID As Long, ByVal fields As String) As Boolean

        ' A specific field list gets TestPointsExtension.* appended unless it already mentions
        ' that table. Trim lets " * " count as the wildcard, and fields must not be null here. For
        ' example, "TestPoints.*" becomes "TestPoints.*, TestPointsExtension.*".
        If Not fields.Trim.Equals("*") AndAlso Not fields.Contains("TestPointsExtension") Then
            fields &= ", TestPointsExtension.*"
        End If

        ' This query matches GetTestPointResults except for the final LEFT JOIN. Points without an
        ' extension row still appear, with null extension columns.
        Dim sql As String = "SELECT " & fields & _
               " FROM (((((Measurements INNER JOIN Specifications ON Measurements.SpecsID = Specifications.SpecsID) " & vbCrLf & _
                    "INNER JOIN Tests ON Specifications.TestID = Tests.TestID) " & vbCrLf & _
                    "INNER JOIN TestPointSet ON Tests.TestID = TestPointSet.TestID) " & vbCrLf & _
                    "INNER JOIN TestPointResults ON Measurements.MeasurementID = TestPointResults.MeasurementID) " & vbCrLf & _
                    "INNER JOIN TestPoints ON TestPointResults.TestPointID = TestPoints.TestPointID) " & vbCrLf & _
                    "LEFT JOIN TestPointsExtension on TestPoints.TestPointID=TestPointsExtension.TestPointID " & vbCrLf & _
               "WHERE TestPoints.IsCurrent = " & DBBool(True) & " AND Measurements.MeasurementID = " & measurementID & " ORDER BY TestPoints.TestPointSequence"

        SendUpdate("Querying Test Point Results (for MeasurementID = " & measurementID.ToString & ")...")
        Return QueryDB(table, sql, True)

    End Function

    ''' <summary>
    ''' Fills the specified DataTable with the latest instance of
    ''' Test Point Results
    ''' </summary>
    ''' <param name="serialNumber">Product Serial Number</param>
    ''' <param name="productModel">Equipment Model Description</param>
    ''' <param name="testName">Test</param>
    ''' <param name="measurementName">Measurement</param>
    ''' <param name="groupDescription">Group Description</param>
    ''' <param name="station">Product Type</param>
    ''' <param name="productStatus">Product status of product</param>
    ''' <param name="table">DataTable to be filled</param>
    ''' <returns>True for success, False for failure</returns>
    ''' <remarks>Database</remarks>
    Public Function GetTestPointResultsLatest(ByVal serialNumber As String, ByVal productModel As String, _
       ByVal testName As String, ByVal measurementName As String, ByVal groupDescription As String, ByVal station As StationType, ByVal productStatus As ProductStatus, _
       ByRef table As DataTable) As Boolean


        ' The variable is declared as Object, so the lowercase rows(0) access below is resolved at
        ' run time, which Option Strict Off permits.
        Dim TestResultsInfo As Object
        Dim sql As String
        TestResultsInfo = New DataTable
        ' The station value's name plus "Test" forms the flag column to check. The DateRevised
        ' subquery keeps only the most recently revised measurement for the same spec and product.
        ' Every text value has its single quotes doubled.
        sql = " Select MeasurementID, Tests.TestID " & _
        " from  (((((Tests INNER JOIN TestGroup ON Tests.GroupID = TestGroup.GroupID) " & _
        "INNER JOIN Specifications ON Tests.TestID = Specifications.TestID)  " & _
        "INNER JOIN ModelSpecsJoin ON Specifications.SpecsID = ModelSpecsJoin.SpecsID) " & _
        "INNER JOIN Models ON ModelSpecsJoin.ModelID = Models.ModelID)  " & _
        "INNER JOIN TestpointSet on Tests.TestID=TestPointSet.TestID)  " & _
        "INNER JOIN  (Products INNER JOIN Measurements ON Products.ProductID = Measurements.ProductID)  " & _
        "ON Models.ModelID = Products.ModelID " & _
        "WHERE  ModelSpecsJoin.SpecsID=Measurements.SpecsID " & _
        "AND ModelDescription='" & Replace(productModel, "'", "''") & _
        "' AND SerialNumber='" & Replace(serialNumber, "'", "''") & _
        "' AND " & station.ToString & "Test=" & DBBool(True) & _
        " AND " & GetSQLProductStatus(productStatus) & _
        " AND MoreTesting=" & DBBool(False) & _
        " AND TestGroup.GroupDescription='" & Replace(groupDescription, "'", "''") & _
        "' AND Tests.Test='" & Replace(testName, "'", "''") & _
        "' AND Tests.Measurement='" & Replace(measurementName, "'", "''") & _
        "'  AND DateRevised=(SELECT MAX(DateRevised) FROM Measurements WHERE ModelSpecsJoin.SpecsID=Measurements.SpecsID AND Products.ProductID=Measurements.ProductID) "
        SendUpdate("Querying Test Point Results Latest...")
        ' Exactly one matching measurement is required. A failed query, zero rows or several rows
        ' all return False before the caller's table is replaced.
        If Not QueryDB(TestResultsInfo, sql, True) Then Return False
        If TestResultsInfo.Rows.Count <> 1 Then Return False
        ' Because table is ByRef, the caller's variable now points to a new instance, and any
        ' table passed in is dropped.
        table = New DataTable
        ' Both extension tables are joined with no existence check, so they must be present in the
        ' schema. Current points for the chosen measurement and test come back in
        ' TestPointSequence order.
        sql = "select TestPoints.*, TestPointSet.*, TestPointResults.*, TestPointsExtension.*, TestPointSetExtension.* " & _
        " from ((((TestPointResults  inner join testpoints on TestPointResults.TestPointID=TestPoints.TestPointID) " & _
        " inner join testpointset on testpointset.setid=testpoints.setid) " & _
        " left join TestPointsExtension on TestPointsExtension.TestPointID=testpoints.TestPointID) " & _
        " left join TestPointSetExtension on TestPointSetExtension.SetID=testpointset.setid) " & _
        " where TestPoints.IsCurrent = " & DBBool(True) & " AND MeasurementID = " & _
        TestResultsInfo.rows(0)("MeasurementID") & _
        " AND TestID = " & TestResultsInfo.rows(0)("TestID") & _
        " order by TestPointSequence"

        Return QueryDB(table, sql, True)

    End Function

    ''' <summary>
    ''' Existence is decided by whether the schema lookup returns any rows for the name. Any row at
    ''' all counts as present.
    ''' </summary>
    Public Function TableExists(ByVal tblName As String) As Boolean
        Dim schemaTb As New DataTable
        trans.GetSchemaForTable(schemaTb, tblName)
        If schemaTb.Rows.Count = 0 Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' The result is True only when the table's schema has a row whose COLUMN_NAME equals colName.
    ''' An unknown table returns False.
    ''' </summary>
    Public Function ColumnExists(ByVal tblName As String, ByVal colName As String) As Boolean
        Dim schemaTb As New DataTable
        Dim cols As DataRow()

        trans.GetSchemaForTable(schemaTb, tblName)
        If schemaTb.Rows.Count > 0 Then
            ' Quotes in the name are doubled so an apostrophe cannot break the DataTable.Select
            ' filter expression.
            cols = schemaTb.Select("COLUMN_NAME='" & Replace(colName, "'", "''") & "'")
            If cols.Length > 0 Then Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' This path is reached from GetProductTestPointResults when TestPointsExtension exists. It
    ''' takes the same arguments and filters, plus the extension joins.
    ''' </summary>
    Private Function GetProductTestPointResultsWithExtension(ByRef table As DataTable, ByVal productID As Long, _
       ByVal station As StationType, ByVal fields As String, ByVal isReportedOnly As Boolean) As Boolean

        Dim sql As String

        If String.IsNullOrEmpty(fields) Then fields = "*"

        ' Unlike the per-measurement overload, a specific list always gets both extension
        ' wildcards, without checking whether they are already named.
        If Not fields.Trim.Equals("*") Then
            fields &= ", TestPointSetExtension.*, TestPointsExtension.*"
        End If

        ' The Uncertainty condition pairs each point only with the attribute row whose Strength
        ' equals its TestPointSequence, or keeps it when no Uncertainty attribute matched. For
        ' example, attributes at Strength 1 and 2 send point 2 only the Strength 2 value.
        ' Products.ModelID = ModelSpecsJoin.ModelID keeps only specs linked to the product's own
        ' model.
        sql = "SELECT " & fields & _
            " FROM ((((((((((Measurements INNER JOIN Specifications ON Measurements.SpecsID = Specifications.SpecsID) " & vbCrLf & _
           "INNER JOIN Products ON Measurements.ProductID = Products.ProductID) " & vbCrLf & _
           "INNER JOIN Tests ON Specifications.TestID = Tests.TestID) " & vbCrLf & _
           "INNER JOIN ModelSpecsJoin ON Specifications.SpecsID = ModelSpecsJoin.SpecsID)" & vbCrLf & _
           " INNER JOIN TestPointResults ON Measurements.MeasurementID = TestPointResults.MeasurementID) " & vbCrLf & _
           " INNER JOIN TestPoints ON TestPoints.TestPointID = TestPointResults.TestPointID) " & vbCrLf & _
           " LEFT JOIN  TestPointSet ON Specifications.TestID = TestPointSet.TestID ) " & vbCrLf & _
           "LEFT JOIN (SELECT TestAttributes.* FROM TestAttributes INNER JOIN Products ON TestAttributes.ModelID = Products.ModelID " & vbCrLf & _
           "WHERE TestAttributes.TestKey = 'Uncertainty' AND Products.ProductID = " & productID & ") AS Uncertainty ON Tests.TestID = Uncertainty.TestID )" & vbCrLf & _
           "LEFT JOIN (SELECT TestAttributes.* FROM TestAttributes INNER JOIN Products ON TestAttributes.ModelID = Products.ModelID " & vbCrLf & _
           "WHERE TestAttributes.TestKey = 'UncertaintyUnit' AND Products.ProductID = " & productID & ") AS UncertaintyUnit ON Tests.TestID = UncertaintyUnit.TestID " & vbCrLf & _
           ") LEFT JOIN TestPointSetExtension on TestPointSetExtension.SetID = TestPointSet.SetID " & vbCrLf & _
           ") LEFT JOIN TestPointsExtension on TestPointsExtension.TestPointID=TestPoints.TestPointID" & vbCrLf & _
           "WHERE TestPoints.IsCurrent = " & DBBool(True) & " AND Measurements.ProductID = " & productID & " AND " & station.ToString() & "Test = " & DBBool(True) & _
        " AND MoreTesting=" & DBBool(False) & " AND Products.ModelID = ModelSpecsJoin.ModelID " & _
        " AND (Uncertainty.Strength =TestPoints.TestPointSequence OR Uncertainty.Strength Is NULL ) "
        ' This optional filter narrows the rows to test points flagged as reported.
        If isReportedOnly Then
            sql &= " AND TestPoints.Reported = " & DBBool(True)
        End If
        ' Rows are grouped by measurement and then by point ID, not by TestPointSequence as in
        ' GetTestPointResults.
        sql &= " ORDER BY Measurements.MeasurementID, TestPointResults.TestPointID"

        SendUpdate("Querying Test Point Results (for ProductID = " & productID.ToString & ")...")
        Return QueryDB(table, sql, True)

    End Function

    ''' <summary>
    ''' Fills the specifed DataTable with the Test Point Results for the
    ''' specified product
    ''' </summary>
    ''' <param name="table">The DataTable to be filled</param>
    ''' <param name="productID">Product ID of interest</param>
    ''' <param name="station">Station the test was performed</param>
    ''' <param name="isReportedOnly">True for reported points, False otherwise</param>
    ''' <returns>True for success, False for failure</returns>
    ''' <remarks>Database</remarks>
    Public Function GetProductTestPointResults(ByRef table As DataTable, ByVal productID As Long, ByVal station As StationType, _
        Optional ByVal fields As String = "TestPoints.*, Specifications.*, TestPointResults.*, Uncertainty.TestValue As Uncertainty, UncertaintyUnit.TestValue As UncertaintyUnit", _
        Optional ByVal isReportedOnly As Boolean = False) As Boolean

        ' An empty field list becomes "*". Note that the default list refers to the Uncertainty
        ' and UncertaintyUnit aliases defined in the query.
        If String.IsNullOrEmpty(fields) Then fields = "*"

        ' When the extension table exists, the private extension query handles the request
        ' instead.
        If TableExists("TestPointsExtension") Then
            Return GetProductTestPointResultsWithExtension(table, productID, station, fields, isReportedOnly)
        End If

        Dim Sql As String

        ' The structure matches the extension variant without its two closing LEFT JOINs. The
        ' TestPointSet and attribute joins are LEFT JOINs, so missing rows produce nulls rather
        ' than dropping results.
        Sql = "SELECT " & fields & _
            " FROM ((((((((Measurements INNER JOIN Specifications ON Measurements.SpecsID = Specifications.SpecsID) " & vbCrLf & _
           "INNER JOIN Products ON Measurements.ProductID = Products.ProductID) " & vbCrLf & _
           "INNER JOIN Tests ON Specifications.TestID = Tests.TestID) " & vbCrLf & _
           "INNER JOIN ModelSpecsJoin ON Specifications.SpecsID = ModelSpecsJoin.SpecsID)" & vbCrLf & _
           " INNER JOIN TestPointResults ON Measurements.MeasurementID = TestPointResults.MeasurementID) " & vbCrLf & _
           " INNER JOIN TestPoints ON TestPoints.TestPointID = TestPointResults.TestPointID) " & vbCrLf & _
           " LEFT JOIN  TestPointSet ON Specifications.TestID = TestPointSet.TestID ) " & vbCrLf & _
           "LEFT JOIN (SELECT TestAttributes.* FROM TestAttributes INNER JOIN Products ON TestAttributes.ModelID = Products.ModelID " & vbCrLf & _
           "WHERE TestAttributes.TestKey = 'Uncertainty' AND Products.ProductID = " & productID & ") AS Uncertainty ON Tests.TestID = Uncertainty.TestID )" & vbCrLf & _
           "LEFT JOIN (SELECT TestAttributes.* FROM TestAttributes INNER JOIN Products ON TestAttributes.ModelID = Products.ModelID " & vbCrLf & _
           "WHERE TestAttributes.TestKey = 'UncertaintyUnit' AND Products.ProductID = " & productID & ") AS UncertaintyUnit ON Tests.TestID = UncertaintyUnit.TestID " & vbCrLf & _
           "WHERE TestPoints.IsCurrent = " & DBBool(True) & " AND Measurements.ProductID = " & productID & " AND " & station.ToString() & "Test = " & DBBool(True) & _
        " AND MoreTesting=" & DBBool(False) & " AND Products.ModelID = ModelSpecsJoin.ModelID " & _
        " AND (Uncertainty.Strength =TestPoints.TestPointSequence OR Uncertainty.Strength Is NULL ) "
        ' Only points flagged as reported are kept when requested.
        If isReportedOnly Then
            Sql &= " AND TestPoints.Reported = " & DBBool(True)
        End If
        Sql &= " ORDER BY Measurements.MeasurementID, TestPointResults.TestPointID"

        SendUpdate("Querying Test Point Results (for ProductID = " & productID.ToString & ")...")
        ' Rows come back ordered by measurement and then by test point ID.
        Return QueryDB(table, Sql, True)

    End Function

    ''' <summary>
    ''' Fills the specifed DataTable with the Test Point Results for the
    ''' specified product
    ''' </summary>
    ''' <param name="table">The DataTable to be filled</param>
    ''' <param name="productID">Product ID of interest</param>
    ''' <param name="station">Station the test was performed</param>
    ''' <param name="isReportedOnly">True for reported points, False otherwise</param>
    ''' <returns>True for success, False for failure</returns>
    ''' <remarks>Database</remarks>
    Public Function GetProductTestPointResultsService(ByRef table As DataTable, ByVal productID As Long, ByVal station As StationType, _
        Optional ByVal fields As String = "TestPoints.*, Specifications.*, TestPointResults.*, Uncertainty.TestValue As Uncertainty, UncertaintyUnit.TestValue As UncertaintyUnit", _
        Optional ByVal isReportedOnly As Boolean = False) As Boolean

        '----------------------------------------------------------------------------------------------------
        'Expects as input parameters: product ID, station, fields, isReportedOnly (defaulted to false)
        'Returns as output parameter: DataTable containing product test point results for the specified station
        '----------------------------------------------------------------------------------------------------

        If String.IsNullOrEmpty(fields) Then fields = "*"

        ' Schemas that have the extension table are handled by the extension-aware service query.
        If TableExists("TestPointsExtension") Then
            Return GetProductTestPointResultsServiceWithExtension(table, productID, station, fields, isReportedOnly)
        End If

        Dim sql As String
        ' This holds the serial-number criteria built from the product's own serial number.
        Dim allSerialNumbers As String = String.Empty

        'Get all SerialNumbers for the current productID for inclusion in the Service solution upgrade.
        Dim secondTable As New DataTable
        ' Only a failed query returns False. Rows(0) is read without a count check, so an unknown
        ' productID raises an exception instead.
        If QueryDB(secondTable, "select SerialNumber from Products where productID = " & productID, True) Then
            ' The criteria come from the first column of the first row, cast to String.
            allSerialNumbers = GetExtSNFilterCriteria(CType(secondTable.Rows(0).Item(0), String))
        Else
            Return False
        End If

        ' The query matches GetProductTestPointResults except for an extra inner join to
        ' ModelSpecsFilter and the serial-number condition at the end of the WHERE clause.
        sql = "SELECT " & fields & _
            " FROM (((((((((Measurements INNER JOIN Specifications ON Measurements.SpecsID = Specifications.SpecsID) " & vbCrLf & _
           "INNER JOIN Products ON Measurements.ProductID = Products.ProductID) " & vbCrLf & _
           "INNER JOIN Tests ON Specifications.TestID = Tests.TestID) " & vbCrLf & _
           "INNER JOIN ModelSpecsJoin ON Specifications.SpecsID = ModelSpecsJoin.SpecsID)" & vbCrLf & _
           "INNER JOIN ModelSpecsFilter on ModelSpecsFilter.FilterID = ModelSpecsJoin.filterid)" & vbCrLf & _
           " INNER JOIN TestPointResults ON Measurements.MeasurementID = TestPointResults.MeasurementID) " & vbCrLf & _
           " INNER JOIN TestPoints ON TestPoints.TestPointID = TestPointResults.TestPointID) " & vbCrLf & _
           " LEFT JOIN  TestPointSet ON Specifications.TestID = TestPointSet.TestID ) " & vbCrLf & _
           "LEFT JOIN (SELECT TestAttributes.* FROM TestAttributes INNER JOIN Products ON TestAttributes.ModelID = Products.ModelID " & vbCrLf & _
           "WHERE TestAttributes.TestKey = 'Uncertainty' AND Products.ProductID = " & productID & ") AS Uncertainty ON Tests.TestID = Uncertainty.TestID )" & vbCrLf & _
           "LEFT JOIN (SELECT TestAttributes.* FROM TestAttributes INNER JOIN Products ON TestAttributes.ModelID = Products.ModelID " & vbCrLf & _
           "WHERE TestAttributes.TestKey = 'UncertaintyUnit' AND Products.ProductID = " & productID & ") AS UncertaintyUnit ON Tests.TestID = UncertaintyUnit.TestID " & vbCrLf & _
           "WHERE TestPoints.IsCurrent = " & DBBool(True) & " AND Measurements.ProductID = " & productID & " AND " & station.ToString() & "Test = " & DBBool(True) & _
        " AND MoreTesting=" & DBBool(False) & " AND Products.ModelID = ModelSpecsJoin.ModelID " & _
        " AND (Uncertainty.Strength =TestPoints.TestPointSequence OR Uncertainty.Strength Is NULL ) AND " & DBExtSNFilterCriteria(allSerialNumbers)

        ' This optional filter keeps only reported points.
        If isReportedOnly Then
            sql &= " AND TestPoints.Reported = " & DBBool(True)
        End If
        ' Ordering matches the non-service query, by measurement and then by test point ID.
        sql &= " ORDER BY Measurements.MeasurementID, TestPointResults.TestPointID"

        SendUpdate("Querying Test Point Results (for ProductID = " & productID.ToString & ")...")
        Return QueryDB(table, sql, True)

    End Function

#End Region


#End Region

End Class
