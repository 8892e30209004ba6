Imports System.Data.OleDb
Imports System.Text.RegularExpressions

Partial Public Class Adapter

    ''' <summary>
    ''' Loads the latest results for one product ID, joined with spec, model, session and
    ''' test-attribute columns, for one station and product status. It then trims the rows by
    ''' service and report option codes and evaluates the uncertainty formula. It returns False if a
    ''' query fails, the ID is zero, the status has no test-type filter, or the formula step fails.
    ''' On success mytable receives the final table, which may be empty.
    ''' </summary>
    Public Function GetMeasurementResultBasedOffProductIDWithAllSpecs(ByRef mytable As DataTable, ByVal productID As Int64, _
                                                           ByVal station As StationType, ByVal prodStatus As ProductStatus, _
                                                           Optional ByVal fields As String = "Test,Measurement,Result,Passed", _
                                                           Optional ByVal testID As Int64 = 0, _
                                                           Optional ByVal failedOnly As Boolean = False, _
                                                           Optional ByVal sortOrderField As String = "") As Boolean

        Dim sSql As String
        Dim sTestIDFilter, sUncertaintyFieldQueryFragment As String
        Dim DBExtSNFilter As String = String.Empty
        Dim testIDTable As New DataTable

        ' The serial number is read first because the external-serial filter built from it is
        ' spliced into the main WHERE clause; a failed lookup ends the call with False, and only
        ' the first returned row is read.
        If QueryDB(testIDTable, "select SerialNumber from Products where productID = " & CStr(productID), True, CommandBehavior.Default) Then
            DBExtSNFilter = GetExtSNFilterCriteria(CStr(testIDTable.Rows(0)(0)))
        Else
            Return False
        End If

        ' A zero product ID gives False before any field list or main query is built.
        If (productID = 0) Then
            Return False
        End If

        ' A Nothing or empty field list falls back to the same default columns as the optional
        ' parameter.
        If (String.IsNullOrEmpty(fields)) Then
            fields = "Test,Measurement,Result,Passed"
        End If

        ' The service option filter further down needs the ServiceOptionCode column, so it is
        ' appended unless "*" already selects everything. For example "Test,Result" becomes
        ' "Test,Result,ServiceOptionCode". The Contains check is case-sensitive.
        If fields.Contains("ServiceOptionCode") = False And (fields <> "*") Then
            fields = fields & ",ServiceOptionCode"
        End If

        ' A testID of 0 means all tests; any other value, e.g. 12, appends " AND Tests.TestID=12"
        ' to the end of the WHERE clause.
        If testID <> 0 Then
            sTestIDFilter = " AND Tests.TestID=" & testID
        Else
            sTestIDFilter = ""
        End If

        sUncertaintyFieldQueryFragment = "ExtReportID.TestValue"

        If (trans.Type = Transaction.TransactionType.MSAccess) Then
            sUncertaintyFieldQueryFragment = "IIf(IsNumeric(ExtReportID.TestValue), CLng(ExtReportID.TestValue), NULL)"
        End If
        Dim testTypeFilter As String = String.Empty

        ' The product status is turned into a SQL fragment placed straight after "TestType" in the
        ' WHERE clause; a status the helper rejects is reported through SendError and the call
        ' returns False.
        If Not GetTestTypeFilterFromProdStatus(testTypeFilter, prodStatus, False) Then
            Me.SendError("Invalid Product Status: " & prodStatus.ToString)

            Return False
        End If

        ' The subquery on Measurements is limited to this product and right-joined to the product
        ' and model-spec side, so the product's specs stay in the result even with no measurement.
        ' The DateRevised test keeps only the newest revision per spec and product, but lets NULL
        ' through so unmeasured specs survive. ExtReportID.TestValue IS NOT NULL keeps only tests
        ' that carry an ExtReportID attribute. The station name plus "Test" forms the flag column,
        ' so a station named X checks XTest.
        sSql = "SELECT " & fields & _
                " FROM (((((((Select * from Measurements where ProductID=" & productID & ") AS Measurements" & _
                " right JOIN (Products LEFT JOIN ((" & _
                "  (SELECT   ModelSpecsJoin.*, MinSerialNumber, MaxSerialNumber " & _
                " FROM ModelSpecsJoin INNER JOIN ModelSpecsFilter ON ModelSpecsJoin.FilterID = ModelSpecsFilter.FilterID) AS MSJ " & _
                " LEFT JOIN (Specifications LEFT JOIN (Tests LEFT JOIN ServiceTestGroup ON Tests.ServiceGroupID = ServiceTestGroup.ServiceGroupID) " & _
                " ON Specifications.TestID = Tests.TestID) ON MSJ.SpecsID = Specifications.SpecsID)  " & _
                " LEFT JOIN Models ON MSJ.ModelID = Models.ModelID) ON Products.ModelID = MSJ.ModelID ) ON Measurements.SpecsID=MSJ.SpecsID)" & _
                " LEFT JOIN (((((SessionDetail " & _
                " LEFT JOIN StationList ON SessionDetail.StationID = StationList.StationID)" & _
                " LEFT JOIN LibraryDetail ON SessionDetail.LibraryID = LibraryDetail.LibraryID) " & _
                " LEFT JOIN TesterList ON SessionDetail.TesterID = TesterList.TesterID) " & _
                " LEFT JOIN ProgramDetail ON SessionDetail.ProgramID = ProgramDetail.ProgramID) " & _
                " LEFT JOIN FirmwareDetail ON SessionDetail.FirmwareID = FirmwareDetail.FirmwareID) ON Measurements.SessionID = SessionDetail.SessionID) " & _
                " LEFT JOIN (Select TestAttributes.* from TestAttributes Inner join Products " & _
                " ON Products.ModelID = TestAttributes.ModelID WHERE Products.ProductID=" & productID & " AND TestAttributes.TestKey = 'ExtReportID' ) " & _
                " AS ExtReportID  ON Tests.TestID = ExtReportID.TestID) LEFT JOIN ExtReportDetail ON ExtReportID.TestValue like ExtReportDetail.ExtReportID " & _
                " ) LEFT JOIN (Select TestValue as Uncertainty, TestID from TestAttributes Inner join Products " & _
                " ON Products.ModelID = TestAttributes.ModelID WHERE Products.ProductID=" & productID & " AND TestAttributes.TestKey = 'Uncertainty' ) AS Uncertainty ON Tests.TestID=Uncertainty.TestID" & _
                " ) LEFT JOIN (Select TestValue as UncertaintyUnit, TestID from TestAttributes Inner join Products " & _
                " ON Products.ModelID = TestAttributes.ModelID WHERE Products.ProductID=" & productID & " AND TestAttributes.TestKey = 'UncertaintyUnit' ) AS UncertaintyUnit ON Tests.TestID=UncertaintyUnit.TestID" & _
                " ) LEFT JOIN (Select TestValue As Accredited, TestID  from TestAttributes " & _
                " Inner join Products  ON Products.ModelID = TestAttributes.ModelID WHERE Products.ProductID=" & productID & " AND TestAttributes.TestKey = 'Accredited') " & _
                " AS Accredited ON Tests.TestID = Accredited.TestID WHERE " & _
                " Products.ProductID=" & productID & " AND (DateRevised is NULL or DateRevised = (SELECT MAX(DateRevised) FROM Measurements WHERE MSJ.SpecsID=Measurements.SpecsID AND Products.ProductID=Measurements.ProductID)) " & _
                " AND TestType " & testTypeFilter & " AND ExtReportID.TestValue IS NOT NULL AND " & DBExtSNFilterCriteria(DBExtSNFilter) & " AND " & station.ToString & _
                        "Test=" & DBBool(True, Nothing) & sTestIDFilter

        ' failedOnly keeps rows whose Passed is false or NULL, so specs with no measurement count
        ' as failed and are returned too.
        If failedOnly Then
            sSql &= " AND (Passed=" & DBBool(False, Nothing) & " or Passed IS NULL) "
        End If

        ' sortOrderField is placed verbatim after ORDER BY; when empty, rows come back in
        ' ReportSequence order.
        If sortOrderField <> "" Then
            sSql &= " ORDER BY " & sortOrderField
        Else
            sSql &= " ORDER BY ReportSequence"
        End If

        SendUpdate("Querying Measurements for latest test results...")

        Dim intermediateResultsTable As New DataTable("Measurements")
        Dim calibrationTypeName As String
        Dim options As String

        ' The calibration type starts as Premium and becomes Accredited only when the
        ' CalibrationType column exists, the first row's value is not NULL and it equals
        ' Accredited.
        If QueryDB(intermediateResultsTable, sSql, True, CommandBehavior.Default) Then
            calibrationTypeName = CalibrationType.Premium.ToString()

            'disregard Accredited check for latest request: There's no case where an item can be sold as an accredited calibration
            'afterwards to add other test records (via initialize/repair/major repair/calibrate), but only as a premium calibration. Therefore, calibration type
            'can only be accredited when the item is sold (new transaction adding items such as initialize, minor/major repair, calibration, will sell as a premium calibration)
            'only accredited calibration retrieves accredited items which are ALWAYS sold that way, regardless of current service options

            'this if block ensures that if there was a SUCCESSFUL accredited calibration instance in the past, and the customer had
            'all their accredited data erased after that (discarted the spare PC with test records), then the new unit requested
            'should be entered as premium, not accredited
            If (intermediateResultsTable.Rows.Count > 0) Then
                ' Only the first row is inspected, and the column may be absent when the caller's
                ' field list left it out, in which case Premium stays.
                If intermediateResultsTable.Columns.Contains("CalibrationType") Then
                    If (Not IsDBNull(intermediateResultsTable.Rows(0).Item("CalibrationType"))) Then
                        If (intermediateResultsTable.Rows(0).Item("CalibrationType") = CalibrationType.Accredited) Then
                            calibrationTypeName = CalibrationType.Accredited.ToString()
                        End If
                    End If

                End If
            End If

            'END of accredited calibration check based on past transaction in the DB

            If CInt(intermediateResultsTable.Rows.Count()) = 0 Then
                ' An empty result is returned as success with the empty table. This happens before
                ' the options column is read, since Rows(0) would not exist.
                mytable = intermediateResultsTable
                Return True
            End If

            ' The options string comes from the first row and is handed, together with the
            ' calibration type name, to UpdateOptionStringWith99or97 before any filtering uses it.
            options = intermediateResultsTable.Rows(0).Item("options")
            Me.UpdateOptionStringWith99or97(options, calibrationTypeName)

            ' This emptiness test reads the row's stored options value again rather than the local
            ' options variable. An empty stored value passes the whole table through unfiltered.
            If intermediateResultsTable.Rows(0).Item("options") = "" Then
                'We won't do anything if the options field is empty
                mytable = intermediateResultsTable
            Else
                'Otherwise, we filter the data based on Service Option Code
                FilterDataBasedOnServiceOptionCode(intermediateResultsTable, mytable, options)
            End If

            ' The report option filter runs on mytable in both branches, using the same options
            ' string as the service option step.
            FilterDataBasedOnReportOptionCode(mytable, options)

            ' The formula is evaluated last, so it only works on rows that survived both option
            ' filters.
            If Not CalculateUncertaintyFormula(mytable) Then
                Me.SendError("Failed to calculate formula in 'Uncertainty' column!")

                Return False
            End If

            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns the latest passing-or-failing initialization measurements for a serial number and
    ''' model description, for one station. The two SQL branches apply the same filters: MoreTesting
    ''' false, TestListModID 4, one of three product statuses, the station's Test flag and the
    ''' newest DateRevised per spec and product. Single quotes in the serial and model are doubled
    ''' before they are spliced into the SQL.
    ''' </summary>
    Public Function GetInitializationResults(ByRef table As DataTable, ByVal serialNumber As String, ByVal productModel As String, ByVal station As StationType) As Boolean
        Dim sSql As String

        ' The Access branch nests every join in parentheses and starts from ModelSpecsJoin,
        ' because Access requires joins grouped that way.
        If trans.Type = Transaction.TransactionType.MSAccess Then
            sSql = _
                 "SELECT Test,Measurement,GroupDescription,Result,Passed FROM " & _
                    "(ModelSpecsJoin LEFT JOIN " & _
                    "(Models LEFT JOIN Products ON Models.ModelID=Products.ModelID" & _
                    ") ON ModelSpecsJoin.ModelID=Models.ModelID) LEFT JOIN " & _
                     "((Measurements LEFT JOIN (Specifications " & _
                    "LEFT JOIN ((Tests LEFT JOIN TestGroup ON Tests.GroupID=TestGroup.GroupID) " & _
                    "LEFT JOIN TestListModifiers ON Tests.TestListModID=TestListModifiers.TestListModID) " & _
                    "ON Specifications.TestID=Tests.TestID) " & _
                    "ON Measurements.SpecsID=Specifications.SpecsID) " & _
                    "LEFT JOIN (((((SessionDetail " & _
                    "LEFT JOIN StationList ON SessionDetail.StationID=StationList.StationID) " & _
                    "LEFT JOIN LibraryDetail ON SessionDetail.LibraryID=LibraryDetail.LibraryID) " & _
                    "LEFT JOIN TesterList ON SessionDetail.TesterID=TesterList.TesterID) " & _
                    "LEFT JOIN ProgramDetail ON SessionDetail.ProgramID=ProgramDetail.ProgramID) " & _
                    "LEFT JOIN FirmwareDetail ON SessionDetail.FirmwareID=FirmwareDetail.FirmwareID) " & _
                    "ON Measurements.SessionID=SessionDetail.SessionID) " & _
                    "ON ModelSpecsJoin.SpecsID=Measurements.SpecsID " & _
                    "WHERE MoreTesting=" & DBBool(False, Nothing) & _
                    " AND ModelDescription='" & Replace(productModel, "'", "''") & "' AND SerialNumber='" & Replace(serialNumber, "'", "''") & _
                    "' AND DateRevised=(SELECT MAX(DateRevised) FROM Measurements WHERE ModelSpecsJoin.SpecsID=Measurements.SpecsID AND Products.ProductID=Measurements.ProductID)" & _
                    " AND " & station.ToString & "Test=" & DBBool(True, Nothing) & " AND Tests.TestListModID=" & 4 & _
                    " AND " & GetSQLProductStatus(ProductStatus.Uninitialized Or ProductStatus.Production Or ProductStatus.Shipped)
        Else
            ' The other branch uses flat joins, and its subquery aliases Measurements as M2 so the
            ' correlated filter refers to the outer row's SpecsID and ProductID.
            sSql = "SELECT Test, Measurement, GroupDescription, Result, Passed " & _
                    " FROM Measurements LEFT JOIN Products on Measurements.ProductID = Products.ProductID" & _
                    " LEFT JOIN Specifications ON Measurements.SpecsID=Specifications.SpecsID" & _
                    " LEFT JOIN Tests ON Tests.TestID = Specifications.TestID" & _
                    " LEFT JOIN TestGroup ON Tests.GroupID = TestGroup.GroupID" & _
                    " LEFT JOIN Models ON Products.ModelID = Models.ModelID" & _
                    " LEFT JOIN ModelSpecsJoin ON Models.ModelID = ModelSpecsJoin.ModelID AND" & _
                    " Specifications.SpecsID = ModelSpecsJoin.SpecsId" & _
                    " WHERE SerialNumber = '" & Replace(serialNumber, "'", "''") & "'" & _
                    " AND MoreTesting = " & DBBool(False, Nothing) & " AND ModelDescription = '" & Replace(productModel, "'", "''") & _
                    "' AND Tests.TestListModID = " & 4 & _
                    " AND " & GetSQLProductStatus(ProductStatus.Uninitialized Or ProductStatus.Production Or ProductStatus.Shipped) & _
                    " AND " & station.ToString & "Test=" & DBBool(True, Nothing) & _
                    " AND DateRevised = (SELECT TOP 1 MAX(DateRevised) FROM Measurements M2 WHERE ModelSpecsJoin.SpecsID = M2.SpecsID AND Products.ProductID = M2.ProductID)"
        End If

        SendUpdate("Querying Measurements for initialization results...")

        ' The caller gets QueryDB's success flag directly; no row count check is made here.
        Return QueryDB(table, sSql, True, CommandBehavior.Default)
    End Function

    ''' <summary>
    ''' Decides whether a product still needs initialization and reports it through
    ''' requireInitialize; the return value only signals lookup or query failures. requireInitialize
    ''' is set to True when no product is found. It is also set for an Uninitialized product, and
    ''' cleared again only if every initialization spec has exactly one passing result. For any
    ''' other status, the variable keeps the value the caller passed in.
    ''' </summary>
    Public Function CheckProductInitialized(ByRef requireInitialize As Boolean, ByVal serialNumber As String, ByVal productModel As String, ByVal station As StationType) As Boolean
        Dim initializationResultsTable As DataTable = New DataTable
        Dim currentStatus As ProductStatus

        ' The product is looked up under Uninitialized status first and, only if no row comes
        ' back, under Production, reusing the same table.
        If (Not GetProductInformation(initializationResultsTable, serialNumber, productModel, ProductStatus.Uninitialized, "Products.ProductID AS ProductID,ProductStatus")) Then
            SendError("Failed to get product information for " & productModel & " (" & serialNumber & ")")
            Return False
        End If

        If initializationResultsTable.Rows.Count = 0 Then
            If Not GetProductInformation(initializationResultsTable, serialNumber, productModel, ProductStatus.Production, "Products.ProductID AS ProductID,ProductStatus") Then
                SendError("Failed to get product information for " & productModel & " (" & serialNumber & ")")

                Return False
            End If
        End If

        ' Three outcomes follow: no product row means initialization is required, more than one
        ' row is an error, and exactly one row is checked by status.
        If initializationResultsTable.Rows.Count = 0 Then   'No product records found
            requireInitialize = True 'Not initialized
        ElseIf initializationResultsTable.Rows.Count > 1 Then
            SendError("Duplicate products found for " & productModel & " (" & serialNumber & ")")

            Return False
        Else
            ' Enum.Parse accepts either a member name or a numeric string, so the ProductStatus
            ' column can hold either form before CInt converts it.
            currentStatus = CInt(System.Enum.Parse(GetType(ProductStatus), CStr(initializationResultsTable.Rows(0).Item("ProductStatus"))))

            If currentStatus = ProductStatus.Uninitialized Then
                Dim allInitializationSpecsTable, initializationResultsTable2 As DataTable
                Dim foundMatch As Boolean

                ' requireInitialize is assumed True here and cleared only by a complete,
                ' all-passing match below; any failed query returns False with it still True.
                requireInitialize = True
                allInitializationSpecsTable = New DataTable
                initializationResultsTable2 = New DataTable

                If Not GetInitializationTestSpecifications(allInitializationSpecsTable, productModel, station, "Test,Measurement,GroupDescription") Then
                    Return False
                End If

                If Not GetInitializationResults(initializationResultsTable2, serialNumber, productModel, station) Then
                    Return False
                End If

                ' Counts must match before any row is compared. For example, 5 specs and 4 results
                ' leave requireInitialize True without looping.
                If allInitializationSpecsTable.Rows.Count = initializationResultsTable2.Rows.Count Then
                    foundMatch = True

                    For Each initSpecsRow As DataRow In allInitializationSpecsTable.Rows
                        ' Each spec is matched on Test, Measurement and GroupDescription together,
                        ' so the same test name in two groups counts as two separate specs.
                        Dim foundRows As DataRow() = initializationResultsTable2.Select("Test='" & initSpecsRow.Item("Test") & "' AND Measurement='" & initSpecsRow.Item("Measurement") & "' AND GroupDescription='" & initSpecsRow.Item("GroupDescription") & "'")

                        ' Zero matches, a duplicate match or a result whose Passed is false stops
                        ' the loop and leaves requireInitialize True.
                        If foundRows.Length <> 1 OrElse Not CBool(foundRows(0).Item("Passed")) Then
                            foundMatch = False

                            Exit For
                        End If
                    Next

                    If foundMatch Then
                        requireInitialize = False
                    End If
                End If
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' Returns the latest externally reported results for a serial number and model description at
    ''' one station, restricted to products whose ProductStatus is 4. The query keeps only tests
    ''' with an ExtReportID attribute and carries uncertainty, unit and accredited attributes as
    ''' columns. The raw rows then pass through duplicate removal, formula evaluation and a report
    ''' option code filter, in that order.
    ''' </summary>
    Public Function GetExternalMeasurementResultLatest(ByRef table As DataTable,
                               ByVal serialNumber As String,
                               ByVal productModel As String,
                               ByVal productOptions As String,
                               ByVal station As StationType,
                               Optional ByVal fields As String =
                                       "Test,Measurement,Result,Passed, Uncertainty.TestValue as Uncertainty,UncertaintyUnit.TestValue as UncertaintyUnit ",
                               Optional ByVal testID As Int64 = 0) As Boolean
        Dim intermediateResultsTable As DataTable
        Dim sSql As String
        Dim UncertaintyFieldQueryFragment As String

        intermediateResultsTable = New DataTable

        ' In Visual Basic a string compared with = to Nothing is also equal when empty, so both
        ' Nothing and "" serial numbers or models give False.
        If (serialNumber = Nothing) Or (productModel = Nothing) Then
            Return False
        End If

        If (String.IsNullOrEmpty(fields)) Then
            fields = "Test,Measurement,Result,Passed"
        End If

        ' Specifications.SpecsID is appended unless "*" is requested or the list already mentions
        ' specsid in any letter case; for example "Test,Result" gains ", Specifications.SpecsID as
        ' SpecsID".
        If fields.Trim.Equals("*") = False And fields.ToLower.Contains("specsid") = False Then
            fields = fields & ", Specifications.SpecsID as SpecsID"
        End If

        ' ReportOptionCode is appended for the final option filter, with the same case-sensitive
        ' check as in the product ID method.
        If fields.Contains("ReportOptionCode") = False And fields <> "*" Then
            fields = fields & ",ReportOptionCode"
        End If

        'Add TestID to query if one was specified
        Dim testFilter As String
        If testID <> 0 Then
            ' A nonzero testID narrows the query to that one test; 0 leaves all tests in.
            testFilter = " AND Tests.TestID=" & testID
        Else
            testFilter = ""
        End If

        ' Regular input pattern
        Dim productOptionsCheck As Match = Regex.Match(productOptions, "[^0-9a-zA-Z ;,!/]")
        ' The pattern finds the first character that is not a letter, digit, space, semicolon,
        ' comma, exclamation mark or slash. For example "A1;B-2" fails on "-", and that character
        ' is named in the error.
        If productOptionsCheck.Success = True Then
            SendError("Product Options contains invalid character '" & productOptionsCheck.Value & "'")
            Return False
        End If

        ' The fragment is used in the ExtReportDetail join below. On Access, IIf turns numeric
        ' attribute text into a long and anything else into NULL, so non-numeric values join to
        ' nothing.
        UncertaintyFieldQueryFragment = "ExtReportID.TestValue"

        If trans.Type = Transaction.TransactionType.MSAccess Then
            UncertaintyFieldQueryFragment = "IIf(IsNumeric(ExtReportID.TestValue), CLng(ExtReportID.TestValue), NULL)"
        End If

        ' The joins start from Tests and reach outward to measurements and sessions. Each
        ' attribute subquery is limited to the given model description so that only that model's
        ' attribute rows join. The WHERE clause requires ModelSpecsJoin.SpecsID to equal
        ' Measurements.SpecsID, so only measured specs are returned. It also keeps the newest
        ' DateRevised and only rows with an ExtReportID. Products.ProductStatus is fixed at 4
        ' rather than taken from a parameter.
        sSql = "SELECT " & fields &
                    " FROM ((((((((Tests LEFT JOIN TestGroup ON Tests.GroupID = TestGroup.GroupID)" &
                    " LEFT JOIN Specifications ON Tests.TestID = Specifications.TestID)" &
                    " LEFT JOIN ModelSpecsJoin ON Specifications.SpecsID = ModelSpecsJoin.SpecsID)" &
                    " LEFT JOIN Models ON ModelSpecsJoin.ModelID = Models.ModelID)" &
                    " LEFT JOIN (Products LEFT JOIN (Measurements LEFT JOIN (((((SessionDetail" &
                    " LEFT JOIN StationList ON SessionDetail.StationID = StationList.StationID)" &
                    " LEFT JOIN LibraryDetail ON SessionDetail.LibraryID = LibraryDetail.LibraryID)" &
                    " LEFT JOIN TesterList ON SessionDetail.TesterID = TesterList.TesterID)" &
                    " LEFT JOIN ProgramDetail ON SessionDetail.ProgramID = ProgramDetail.ProgramID)" &
                    " LEFT JOIN FirmwareDetail ON SessionDetail.FirmwareID = FirmwareDetail.FirmwareID)" &
                    " ON Measurements.SessionID = SessionDetail.SessionID)" &
                    " ON Products.ProductID = Measurements.ProductID)" &
                    " ON Models.ModelID = Products.ModelID)" &
                    " LEFT JOIN (Select TestAttributes.* from TestAttributes " &
                    " Inner join Models ON Models.ModelID = TestAttributes.ModelID WHERE Models.ModelDescription='" & Replace(productModel, "'", "''") & "'" &
                    "AND TestAttributes.TestKey = 'ExtReportID') " &
                    " AS ExtReportID ON Tests.TestID = ExtReportID.TestID) LEFT JOIN ExtReportDetail ON " & UncertaintyFieldQueryFragment & " = ExtReportDetail.ExtReportID" &
                    ") LEFT JOIN (Select TestAttributes.TestID, TestAttributes.TestValue As Uncertainty from TestAttributes " &
                    " Inner join Models ON Models.ModelID = TestAttributes.ModelID WHERE Models.ModelDescription='" & Replace(productModel, "'", "''") & "'AND TestAttributes.TestKey = 'Uncertainty') " &
                    " AS Uncertainty ON Tests.TestID = Uncertainty.TestID " &
                    ") LEFT JOIN (Select TestAttributes.TestID, TestAttributes.TestValue As UncertaintyUnit from TestAttributes " &
                    " Inner join Models ON Models.ModelID = TestAttributes.ModelID WHERE Models.ModelDescription='" & Replace(productModel, "'", "''") & "'AND TestAttributes.TestKey = 'UncertaintyUnit') " &
                    " AS UncertaintyUnit ON Tests.TestID = UncertaintyUnit.TestID" &
                    " LEFT JOIN (Select TestAttributes.TestID, TestAttributes.TestValue As Accredited from TestAttributes " &
                    " Inner join Models ON Models.ModelID = TestAttributes.ModelID WHERE Models.ModelDescription='" & Replace(productModel, "'", "''") & "'AND TestAttributes.TestKey = 'Accredited') " &
                    " AS Accredited ON Tests.TestID = Accredited.TestID" &
                    " WHERE " &
                    "ModelSpecsJoin.SpecsID=Measurements.SpecsID" &
                    " AND ModelDescription='" & Replace(productModel, "'", "''") & "' AND SerialNumber='" & Replace(serialNumber, "'", "''") &
                    "' AND MoreTesting=" & DBBool(False, Nothing) _
                    & " AND DateRevised=(SELECT MAX(DateRevised) FROM Measurements WHERE ModelSpecsJoin.SpecsID=Measurements.SpecsID AND Products.ProductID=Measurements.ProductID) AND ExtReportID.TestValue IS NOT NULL " _
                    & " AND " & station.ToString & "Test=" & DBBool(True, Nothing) & testFilter _
                    & " AND Products.ProductStatus = " & 4 _
                    & " ORDER BY ReportSequence"

        SendUpdate("Querying Measurements for latest external test results...")

        If Not QueryDB(intermediateResultsTable, sSql, True, CommandBehavior.Default) Then
            Return False
        Else

            ' Duplicates from the uncertainty attribute joins are removed before the formula step,
            ' so each test's formula is evaluated on a single row.
            If Not RemoveUncertaintyDuplicate(intermediateResultsTable) Then
                SendError("Failed to remove duplicates in 'Uncertainty' column!")

                Return False
            End If

            If Not CalculateUncertaintyFormula(intermediateResultsTable) Then
                SendError("Failed to calculate formula in 'Uncertainty' column!")

                Return False
            End If

            ' "none" in any letter case or with surrounding spaces becomes "0", so it filters by
            ' option code 0 instead of skipping the filter.
            If (productOptions.ToUpper().Trim() = "NONE") Then
                productOptions = "0"
            End If

            ' Only an empty options string returns the rows unfiltered; any other value, including
            ' "0", goes through the ReportOptionCode filter into table.
            If productOptions = "" Then
                ' We won't do anything if the options field is empty
                table = intermediateResultsTable
            Else
                'Otherwise, we filter the data based on Report Option Code
                FilterDataBasedOnOptionCode(intermediateResultsTable, table, productOptions, "ReportOptionCode")
            End If

            Return True
        End If
    End Function


    ''' <summary>
    ''' Maps a few specific suffixed model descriptions to their base model name, comparing in upper
    ''' case so letter case does not matter. The four strings in the first group all map to the same
    ''' base name, and each of the next two maps to its own base. Any other value, such as "abc-1",
    ''' is returned exactly as passed, with its casing unchanged.
    ''' </summary>
    Public Function GetExternalModelDescription(ByVal modelDescription As String) As String

        If modelDescription.ToUpper().Equals("MS46131A-012") Or
                modelDescription.ToUpper().Equals("MS46131A-025") Or
                modelDescription.ToUpper().Equals("MS46131A-050") Or
                modelDescription.ToUpper().Equals("MS46131A-100") Then
            Return "MS46131A"
        ElseIf modelDescription.ToUpper().Equals("MG36241A-SM7156") Then
            Return "MG36241A"
        ElseIf modelDescription.ToUpper().Equals("MG36271A-SM7157") Then
            Return "MG36271A"
        Else
            Return modelDescription
        End If
    End Function


    ''' <summary>
    ''' Fetches the latest stored measurement file for one exact test, measurement and group of a
    ''' product, and decodes it as UTF-8 text. It succeeds only when the query returns exactly one
    ''' row with a non-NULL file.
    ''' </summary>
    Public Function GetMeasurementFileResultLatest(ByVal serialNumber As String, ByVal productModel As String, ByVal testName As String, ByVal measurementName As String, ByVal groupDescription As String, ByVal station As StationType, ByVal productStatus As ProductStatus, ByRef measurementFile As String, _
                                              Optional ByVal filter As String = "") As Boolean
        Dim intermediateResultsTable As DataTable

        intermediateResultsTable = New DataTable

        ' As in the other methods, an empty or Nothing serial number or model gives False before
        ' any query is run.
        If (serialNumber = Nothing) Or (productModel = Nothing) Then
            Return False
        End If

        ' filter is raw SQL; a non-empty value such as "X=1" becomes " AND X=1 " so it can sit
        ' between the other conditions.
        If Not filter = "" Then
            filter = " AND " & filter & " "
        End If

        ' Inner joins drop any test, spec or product link that is missing. The correlated
        ' MAX(DateRevised) keeps only the newest revision for each spec and product.
        Dim sSql As String = "SELECT MeasurementFile FROM ((((Tests INNER JOIN TestGroup ON Tests.GroupID = TestGroup.GroupID) " & _
                             "INNER JOIN Specifications ON Tests.TestID = Specifications.TestID) " & _
                             "INNER JOIN ModelSpecsJoin ON Specifications.SpecsID = ModelSpecsJoin.SpecsID) " & _
                             "INNER JOIN Models ON ModelSpecsJoin.ModelID = Models.ModelID) " & _
                             "INNER JOIN (Products INNER JOIN Measurements ON Products.ProductID = Measurements.ProductID) ON Models.ModelID = Products.ModelID " & _
                             "WHERE  ModelSpecsJoin.SpecsID=Measurements.SpecsID AND ModelDescription='" & Replace(productModel, "'", "''") & "' AND SerialNumber='" & Replace(serialNumber, "'", "''") & "' " & _
                             "AND " & station.ToString & "Test=" & DBBool(True, Nothing) & " AND " & GetSQLProductStatus(productStatus) & " AND MoreTesting=" & DBBool(False, Nothing) & " " & filter & _
                             "AND TestGroup.GroupDescription='" & Replace(groupDescription, "'", "''") & "' AND Tests.Test='" & Replace(testName, "'", "''") & "' AND Tests.Measurement='" & Replace(measurementName, "'", "''") & _
                             "' AND DateRevised=(SELECT MAX(DateRevised) FROM Measurements WHERE ModelSpecsJoin.SpecsID=Measurements.SpecsID AND Products.ProductID=Measurements.ProductID) "

        SendUpdate("Querying Measurements for latest MeasurementFile test results...")
        If Not QueryDB(intermediateResultsTable, sSql, True, CommandBehavior.Default) Then
            Return False
        End If

        ' Zero or several matches are reported as an update message, not an error, and the method
        ' returns False.
        If intermediateResultsTable.Rows.Count <> 1 Then
            SendUpdate("Zero or more than one result found")
            Return False
        End If

        ' A NULL file is treated as unavailable; measurementFile is left as the caller passed it
        ' in both of these failure cases.
        If intermediateResultsTable.Rows(0).Item("MeasurementFile") Is DBNull.Value Then
            SendUpdate("MeasurementFile is not available.")
            Return False
        End If

        ' The column is taken as a byte array, so the stored file is expected to be binary data
        ' holding UTF-8 text.
        Dim theMeasurementFileBlobBytes() As Byte = intermediateResultsTable.Rows(0).Item("MeasurementFile")

        measurementFile = (System.Text.Encoding.UTF8.GetString(theMeasurementFileBlobBytes))
        Return True
    End Function

    ''' <summary>
    ''' Overload without a measurement name: it fetches the latest files of every measurement under
    ''' one test and group and joins them into one text. Rows are ordered by the station's Sequence
    ''' column in ModelSpecsJoin, for example XSequence for a station named X.
    ''' </summary>
    Public Function GetMeasurementFileResultLatest(ByVal serialNumber As String, ByVal productModel As String, ByVal testName As String, ByVal groupDescription As String, ByVal station As StationType, ByVal productStatus As ProductStatus, ByRef measurementFile As String, _
                                              Optional ByVal filter As String = "") As Boolean
        Dim intermediateResultsTable As DataTable

        intermediateResultsTable = New DataTable

        If (serialNumber = Nothing) Or (productModel = Nothing) Then
            Return False
        End If

        If Not filter = "" Then
            filter = " AND " & filter & " "
        End If

        Dim sSql As String = "SELECT MeasurementFile FROM ((((Tests INNER JOIN TestGroup ON Tests.GroupID = TestGroup.GroupID) " & _
                             "INNER JOIN Specifications ON Tests.TestID = Specifications.TestID) " & _
                             "INNER JOIN ModelSpecsJoin ON Specifications.SpecsID = ModelSpecsJoin.SpecsID) " & _
                             "INNER JOIN Models ON ModelSpecsJoin.ModelID = Models.ModelID) " & _
                             "INNER JOIN (Products INNER JOIN Measurements ON Products.ProductID = Measurements.ProductID) ON Models.ModelID = Products.ModelID " & _
                             "WHERE  ModelSpecsJoin.SpecsID=Measurements.SpecsID AND ModelDescription='" & Replace(productModel, "'", "''") & "' AND SerialNumber='" & Replace(serialNumber, "'", "''") & "' " & _
                             "AND " & station.ToString & "Test=" & DBBool(True, Nothing) & " AND " & GetSQLProductStatus(productStatus) & " AND MoreTesting=" & DBBool(False, Nothing) & " " & filter & _
                             "AND TestGroup.GroupDescription='" & Replace(groupDescription, "'", "''") & "' AND Tests.Test='" & Replace(testName, "'", "''") & _
                             "' AND DateRevised=(SELECT MAX(DateRevised) FROM Measurements WHERE ModelSpecsJoin.SpecsID=Measurements.SpecsID AND Products.ProductID=Measurements.ProductID) " & _
                             "ORDER BY ModelSpecsJoin." & station.ToString & "Sequence"

        SendUpdate("Querying Measurements for latest MeasurementFile test results...")
        If Not QueryDB(intermediateResultsTable, sSql, True, CommandBehavior.Default) Then
            Return False
        End If

        'Loop through table, assemble the tests and their corresponding data.
        'If the data is not a number in the front, we strip the header

        measurementFile = String.Empty

        ' Only the first non-empty file keeps its header line. For each later file, the first line
        ' is dropped when its first comma-separated value is not numeric, so repeated headers do
        ' not appear in the middle. NULL and empty files are skipped entirely.
        For Each row As DataRow In intermediateResultsTable.Rows
            If (row.Item("MeasurementFile") Is DBNull.Value) Then Continue For

            Dim blobAsBytes() As Byte = row.Item("MeasurementFile")

            Dim blobAsString As String = (System.Text.Encoding.UTF8.GetString(blobAsBytes))

            If blobAsString = String.Empty Then Continue For

            If measurementFile = String.Empty Then
                measurementFile = blobAsString

                Continue For
            End If

            Dim firstLine As String = String.Empty

            ' Only CR+LF ends a line here, so a file using bare LF is treated as a single first
            ' line.
            Dim endOfFirstLine As Integer = blobAsString.IndexOf(ControlChars.CrLf)

            If endOfFirstLine < 0 Then
                firstLine = blobAsString
            Else
                firstLine = blobAsString.Substring(0, endOfFirstLine)
            End If

            Dim firstValue As String = String.Empty

            Dim firstCommaOnFirstLine As Integer = firstLine.IndexOf(",")

            ' With no comma the whole first line is the first value. For example "Freq,Mag" gives
            ' "Freq", which is not numeric and is stripped, while "1.5,2" gives "1.5" and the file
            ' is kept whole.
            If firstCommaOnFirstLine < 0 Then
                firstValue = firstLine
            Else
                firstValue = firstLine.Substring(0, firstCommaOnFirstLine)
            End If

            ' When the non-numeric first line has no CR+LF after it, the file is only a header, so
            ' nothing is appended.
            If Not IsNumeric(firstValue) Then
                'Strip the first line...
                If endOfFirstLine >= 0 Then
                    ' Adding 2 skips both the CR and the LF, so the appended text starts on the
                    ' file's second line.
                    measurementFile = measurementFile & blobAsString.Substring(endOfFirstLine + 2)
                End If

            Else
                measurementFile = measurementFile & blobAsString

            End If

        Next

        ' True is returned even when every row was skipped, leaving measurementFile empty.
        Return True
    End Function

End Class
