Imports System.Text.RegularExpressions

Partial Public Class Adapter

#Region "Protected Class Variables"
#End Region

#Region "Query Product Specs"
    ''' <summary>
    ''' Gets the Latest Test Specifications where Report Options are resolved. 
    ''' </summary>
    ''' <param name="table">Returns the table with the query results.</param>
    ''' <param name="productModel">Gets the Latest Test Specifications for this product model.</param>
    ''' <param name="station">Gets the Latest Test Specifications for this type of Calibration or Repair station.</param>
    ''' <param name="productOptions">Each test may have Report Options with the desired Test Specifications. (Default = empty string).</param>
    ''' <param name="fields">Gets the list of fields in the test specs tables and calibration tables (Default = "ModelDescription,Test,Measurement").</param>
    ''' <returns>Returns true if the table has been successfully filled; otherwise, returns false.</returns>
    ''' <remarks>Test Column name should alias to Tests.TestID as TestID when Fields="*". 
    ''' The attributeKey is case-sensitive and so should match the case of the AttributeKey entered in the database</remarks>   
    Public Function GetAllProductTestSpecificationsWithReportTitles(ByRef table As DataTable, ByVal productModel As String, _
                        ByVal station As StationType, Optional ByVal productOptions As String = "", _
                        Optional ByVal fields As String = "ModelDescription,Test,Measurement", Optional ByVal isTested As Boolean = True) As Boolean

        Dim allLatestSpecs = New DataTable
        Dim predecessorID As String
        Dim sqlString As String
        'Check inputs 

        If productModel = Nothing Then
            ' An empty string equals Nothing in a VB string comparison, so an empty model also
            ' returns False.
            Return False
        End If

        If (String.IsNullOrEmpty(fields)) Then
            fields = "ModelDescription,Test,Measurement"
        End If

        ' Adds SpecsID unless the caller already asked for it or for every column, because the
        ' LinkedModels step reads it. The check is a case-insensitive substring match.
        If (Not fields.Trim().Equals("*") And Not fields.ToLower().Contains("specsid")) Then
            fields = fields & ", Specifications.SpecsID as SpecsID"
        End If
        'End input check

        'Build up search criteria
        Dim productModelSearchCriteria As String = ""
        If InStr(productModel, ",", CompareMethod.Binary) = 0 Then
            productModelSearchCriteria = "Models.ModelDescription='" & productModel.Trim.Replace("'", "''") & "'"
        Else
            'In case of more than one discrete string item, we will build up a search string
            'for each item and connect them together with OR statement 
            Dim customStringArray() As String
            customStringArray = Split(productModel, ",", , CompareMethod.Binary)
            productModelSearchCriteria = "("
            For Each item As String In customStringArray
                productModelSearchCriteria = productModelSearchCriteria & "Models.ModelDescription='" & item.Trim.Replace("'", "''") & "' OR "
            Next item
            ' Drops the trailing "OR ". Example: "A, B" gives "(Models.ModelDescription='A' OR
            ' Models.ModelDescription='B' )".
            productModelSearchCriteria = productModelSearchCriteria.Remove(productModelSearchCriteria.LastIndexOf("OR "), 3)
            productModelSearchCriteria = productModelSearchCriteria & ")"
        End If

        ' Allows only letters, digits, space and ; , ! / in the option text. Regex.Match throws on
        ' Nothing, so productOptions must be a string.
        Dim verifyProductOptions As Match = Regex.Match(productOptions, "[^0-9a-zA-Z ;,!/]")
        If (verifyProductOptions.Success) Then
            SendError("Product Options contains invalid character '" & verifyProductOptions.Value & "'")
            Return False
        End If
        predecessorID = "ExtReportID.TestValue"
        If trans.Type = Transaction.TransactionType.MSAccess Then
            ' Under Access the text is converted with CLng only when IsNumeric holds. Any other
            ' value becomes NULL and joins to no ExtReportDetail row.
            predecessorID = "IIf(IsNumeric(ExtReportID.TestValue), CLng(ExtReportID.TestValue), NULL)"
        End If

        'In DB versions > 3.56, TestValue has changed from text to long. Hence predecessor test ID is not numeric and results are not obtained for CalExtData tests.
        sqlString = "SELECT " & fields & _
                " FROM ((((((TestResultType INNER JOIN (TestFlow INNER JOIN (TestListModifiers INNER JOIN (TestGroup INNER JOIN (ServiceTestGroup RIGHT JOIN (Models INNER JOIN (((Tests LEFT JOIN (Select TestAttributes.* " & _
                "from TestAttributes  Inner join Models ON Models.ModelID = TestAttributes.ModelID " & _
                "WHERE " & productModelSearchCriteria & " AND TestAttributes.TestKey = 'PredecessorTestID' )  AS PredecessorTestID ON tests.testID = PredecessorTestID.testid) INNER JOIN Specifications ON tests.TestID = Specifications.TestID) INNER JOIN ModelSpecsJoin ON Specifications.SpecsID = ModelSpecsJoin.SpecsID) ON Models.ModelID = ModelSpecsJoin.ModelID) ON ServiceTestGroup.ServiceGroupID = tests.ServiceGroupID) ON TestGroup.GroupID = tests.GroupID) ON TestListModifiers.TestListModID = tests.TestListModID) ON TestFlow.TestFlowID = tests.TestFlowID) ON TestResultType.ResultTypeID = tests.ResultTypeID) " & _
                "LEFT JOIN (Select TestAttributes.*  from TestAttributes Inner join Models ON Models.ModelID = TestAttributes.ModelID " & _
                "WHERE " & productModelSearchCriteria & " AND TestAttributes.TestKey = 'ExtReportID')  AS ExtReportID ON tests.TestID = ExtReportID.TestID) LEFT JOIN ExtReportDetail ON " & predecessorID & " = ExtReportDetail.ExtReportID) " & _
                "Left join (Select TestAttributes.*  from TestAttributes Inner join Models ON Models.ModelID = TestAttributes.ModelID " & _
                "WHERE " & productModelSearchCriteria & "AND TestAttributes.TestKey = 'Uncertainty')  AS Uncertainty ON tests.TestID = Uncertainty.TestID ) " & _
                "Left join (Select TestAttributes.*  from TestAttributes Inner join Models ON Models.ModelID = TestAttributes.ModelID " & _
                "WHERE " & productModelSearchCriteria & "AND TestAttributes.TestKey = 'UncertaintyUnit')  AS UncertaintyUnit ON tests.TestID = UncertaintyUnit.TestID) " & _
                "Left join (Select TestAttributes.*  from TestAttributes Inner join Models ON Models.ModelID = TestAttributes.ModelID " & _
                "WHERE " & productModelSearchCriteria & "AND TestAttributes.TestKey = 'Accredited')  AS Accredited ON tests.TestID = Accredited.TestID)  " & _
                "Left Join TestPointSet on TestPointSet.TestID=Tests.TestID " & _
                "WHERE " & productModelSearchCriteria & " AND " & station.ToString & "Test=" & DBBool(isTested, Nothing) & _
                " ORDER BY " & station.ToString & "Sequence"

        SendUpdate("Querying tables for " & productModel & " tests and specifications...")
        ' On failure, False is returned and table is left as passed in.
        If Not QueryDB(allLatestSpecs, sqlString, True, CommandBehavior.Default) Then
            Return False
        End If
        RemoveUncertaintyDuplicate(allLatestSpecs)
        'Get the required records where Report Options are resolved
        If (productOptions.ToUpper().Trim() = "NONE") Then
            productOptions = "0"
        End If
        If (productOptions = "") Then
            ' table refers to the same object as the query result here; no copy is made.
            table = allLatestSpecs
        Else
            FilterDataBasedOnOptionCode(allLatestSpecs, table, productOptions, "OptionCode")
        End If

        ' Added after filtering, so the column exists whether table is the query result itself or
        ' the filtered clone.
        table.Columns.Add(New DataColumn("SetupID", GetType(String)))
        Dim tblTestSetupJoin As New DataTable
        ' If this query fails, SetupID stays empty for every row and the method still returns
        ' True.
        If table.Columns.Contains("TestID") AndAlso QueryDB(tblTestSetupJoin, "SELECT * FROM TestSetupJoin", True, CommandBehavior.Default) Then
            For Each testRow As DataRow In table.Rows
                Dim setupIdsArray() As DataRow
                ' Needs a TestID column in the result. Setups are listed in SetupSequence order.
                setupIdsArray = tblTestSetupJoin.Select("TestID=" & testRow("TestID").ToString(), "SetupSequence")
                For Each testSetupRow As DataRow In setupIdsArray
                    testRow("SetupID") = testRow("SetupID") + testSetupRow("SetupID").ToString() + ", "
                Next
                ' A test with no setups keeps DBNull. Otherwise the trailing separator is removed
                ' in two steps: "3, 7, " trims to "3, 7," and then to "3, 7".
                If Not IsDBNull(testRow("SetupID")) Then
                    testRow("SetupID") = testRow("SetupID").Trim()
                    testRow("SetupID") = testRow("SetupID").TrimEnd(","c)
                End If
            Next
        End If
        ' Marks the filled SetupID values as unchanged so they do not show up as pending edits.
        table.AcceptChanges()

        table.Columns.Add(New DataColumn("LinkedModels", GetType(String)))
        Dim linkedModelTable As New DataTable
        Dim linkedModelRows() As DataRow
        'NOT Modeldescription returned based on current modes and options to prevent duplicate modelDescription in the default case 
        If QueryDB(linkedModelTable, "SELECT ModelDescription, SpecsID FROM ModelSpecsJoin INNER JOIN models ON ModelSpecsJoin.ModelID=models.ModelID WHERE " & station.ToString & "Test=" & DBBool(isTested, Nothing) & " AND NOT " & productModelSearchCriteria, True, CommandBehavior.Default) Then
            For Each specsRow As DataRow In table.Rows
                ' Relies on the SpecsID column ensured during the input checks. Names come out
                ' sorted, e.g. "M2, M5".
                linkedModelRows = linkedModelTable.Select("SpecsID=" & specsRow("SpecsID").ToString(), "ModelDescription")
                For Each linkedModelRow As DataRow In linkedModelRows
                    specsRow("LinkedModels") = specsRow("LinkedModels") + linkedModelRow("ModelDescription") + ", "
                Next
                If Not IsDBNull(specsRow("LinkedModels")) Then
                    specsRow("LinkedModels") = specsRow("LinkedModels").Trim()
                    specsRow("LinkedModels") = specsRow("LinkedModels").TrimEnd(","c)
                End If
            Next
        End If
        table.AcceptChanges()
        Return True

    End Function


    ''' <summary>
    ''' Gets only the required, latest Test Specifications. 
    ''' </summary>
    ''' <param name="table">Returns the table with the query results.</param>
    ''' <param name="productModel">Gets the Latest Test Specifications for this product model.</param>
    ''' <param name="station">Gets the Latest Test Specifications for this type of Calibration or Repair station.</param>
    ''' <param name="productOptions">Each test may have Report Options with the desired Test Specifications. (Default = empty string).</param>
    ''' <param name="fields">Gets the list of fields in the test specs tables and calibration tables (Default = "ModelDescription,Test,Measurement").</param>
    ''' <returns>Returns true if the table has been successfully filled; otherwise, returns false.</returns>
    ''' <remarks>Test Column name should alias to Tests.TestID as TestID when Fields="*". 
    ''' The attributeKey is case-sensitive and so should match the case of the AttributeKey entered in the database</remarks>   
    Public Function GetAllRequiredProductTestSpecifications(ByRef table As DataTable, ByVal productModel As String, _
                        ByVal station As StationType, Optional ByVal productOptions As String = "", _
                        Optional ByVal fields As String = "ModelDescription,Test,Measurement", Optional ByVal isTested As Boolean = True) As Boolean

        Dim allLatestSpecs = New DataTable
        Dim predecessorID As String
        Dim sqlString As String
        'Check inputs 

        If productModel = Nothing Then
            Return False
        End If

        If (String.IsNullOrEmpty(fields)) Then
            fields = "ModelDescription,Test,Measurement"
        End If

        If (Not fields.Trim().Equals("*") And Not fields.ToLower().Contains("specsid")) Then
            fields = fields & ", Specifications.SpecsID as SpecsID"
        End If
        'End input check

        'Build up search criteria
        Dim productModelSearchCriteria As String = ""
        If InStr(productModel, ",", CompareMethod.Binary) = 0 Then
            productModelSearchCriteria = "Models.ModelDescription='" & productModel.Trim.Replace("'", "''") & "'"
        Else
            'In case of more than one discrete string item, we will build up a search string
            'for each item and connect them together with OR statement 
            Dim customStringArray() As String
            customStringArray = Split(productModel, ",", , CompareMethod.Binary)
            productModelSearchCriteria = "("
            For Each item As String In customStringArray
                productModelSearchCriteria = productModelSearchCriteria & "Models.ModelDescription='" & item.Trim.Replace("'", "''") & "' OR "
            Next item
            productModelSearchCriteria = productModelSearchCriteria.Remove(productModelSearchCriteria.LastIndexOf("OR "), 3)
            productModelSearchCriteria = productModelSearchCriteria & ")"
        End If

        Dim verifyProductOptions As Match = Regex.Match(productOptions, "[^0-9a-zA-Z ;,!/]")
        If (verifyProductOptions.Success) Then
            SendError("Product Options contains invalid character '" & verifyProductOptions.Value & "'")
            Return False
        End If
        predecessorID = "ExtReportID.TestValue"
        If trans.Type = Transaction.TransactionType.MSAccess Then
            predecessorID = "IIf(IsNumeric(ExtReportID.TestValue), CLng(ExtReportID.TestValue), NULL)"
        End If

        ' Uses the report query's joins without ServiceTestGroup, ExtReportDetail, Accredited or
        ' TestPointSet, and leaves out rows with TestListModID 5. No SetupID or LinkedModels
        ' columns are added.
        sqlString = "SELECT " & fields & _
                " FROM ((TestResultType INNER JOIN (TestFlow INNER JOIN (TestListModifiers INNER JOIN (TestGroup INNER JOIN (Models INNER JOIN (((Tests LEFT JOIN " & _
                "(Select TestAttributes.* " & _
                "from TestAttributes  Inner join Models ON Models.ModelID = TestAttributes.ModelID " & _
                "WHERE " & productModelSearchCriteria & " AND TestAttributes.TestKey = 'PredecessorTestID' )  AS PredecessorTestID ON tests.testID = PredecessorTestID.testid) " & _
                "INNER JOIN Specifications ON tests.TestID = Specifications.TestID) INNER JOIN ModelSpecsJoin ON Specifications.SpecsID = ModelSpecsJoin.SpecsID) ON Models.ModelID = ModelSpecsJoin.ModelID) ON TestGroup.GroupID = tests.GroupID) ON TestListModifiers.TestListModID = tests.TestListModID) ON TestFlow.TestFlowID = tests.TestFlowID) " & _
                "ON TestResultType.ResultTypeID = tests.ResultTypeID) " & _
                "Left join (Select TestAttributes.*  from TestAttributes Inner join Models ON Models.ModelID = TestAttributes.ModelID " & _
                "WHERE " & productModelSearchCriteria & "AND TestAttributes.TestKey = 'Uncertainty')  AS Uncertainty ON tests.TestID = Uncertainty.TestID )" & _
                "Left join (Select TestAttributes.*  from TestAttributes Inner join Models ON Models.ModelID = TestAttributes.ModelID " & _
                "WHERE " & productModelSearchCriteria & "AND TestAttributes.TestKey = 'UncertaintyUnit')  AS UncertaintyUnit ON tests.TestID = UncertaintyUnit.TestID " & _
                "WHERE " & productModelSearchCriteria & " AND " & station.ToString & "Test=" & DBBool(isTested, Nothing) & _
                " AND Tests.TestListModID <> 5 " & _
                "ORDER BY " & station.ToString & "Sequence"

        SendUpdate("Querying tables for " & productModel & " tests and specifications...")
        If Not QueryDB(allLatestSpecs, sqlString, True, CommandBehavior.Default) Then
            Return False
        End If
        RemoveUncertaintyDuplicate(allLatestSpecs)
        'Get the required records where Report Options are resolved
        If (productOptions.ToUpper().Trim() = "NONE") Then
            productOptions = "0"
        End If
        If (productOptions = "") Then
            table = allLatestSpecs
        Else
            FilterDataBasedOnOptionCode(allLatestSpecs, table, productOptions, "OptionCode")
        End If
        Return True

    End Function

#End Region

#Region "Query Service Specs"
    ' GetAllProductTestSpecificationsService --- In this version of the software, we will need to choose if the station is open in "Tool Mode".
    ' In Tool Mode, there are no calibrations, only adjustments so the Tests.TestType field needs to search for a value of 0.
    ' Tests that are designated as 0 are only available when the station is open in "Tool Mode".
    ' In "Normal Mode" Tests.TestType can be 1, 2 or 3 depending on if the test or a pre-cal or post-cal, or both.

    Public Function IsExtSNStandard(serialNumber As String) As Boolean

        Dim sqlSearchCriteria = GetExtSNFilterCriteria(serialNumber)

        ' A serial that is over the limit, cannot be parsed, or is exactly 9999999 comes back as
        ' MAX_DUT_SERIAL_NUMBER. All three cases return False here.
        If (sqlSearchCriteria.Equals(MAX_DUT_SERIAL_NUMBER)) Then
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Turns a DUT serial into the number used for the serial-range filter. Any failure falls back
    ''' to MAX_DUT_SERIAL_NUMBER instead of throwing, so callers always get a numeric string.
    ''' </summary>
    Private Function GetExtSNFilterCriteria(serialNumber As String) As String
        Dim snVal As UInt64
        Dim sqlSearchCriteria As String = String.Empty
        Try
            Dim suffixDelimeter As Integer = serialNumber.IndexOf("_")

            ' Only an underscore at index 6 or later marks a suffix. "123456_B" becomes "123456",
            ' while "12345_B" is kept whole, fails to convert and falls back to the maximum.
            If (suffixDelimeter > 5) Then
                serialNumber = serialNumber.Substring(0, suffixDelimeter)
            End If

            ' Non-digit text, a minus sign, or a value past UInt64 raises here and lands in the
            ' Catch. A Nothing serial already raises at IndexOf above.
            snVal = Convert.ToUInt64(serialNumber)

            ' The constant is converted to a number for this comparison, so "12345678" exceeds
            ' 9999999 and is replaced by it.
            If (snVal > MAX_DUT_SERIAL_NUMBER) Then
                sqlSearchCriteria = MAX_DUT_SERIAL_NUMBER
            Else
                sqlSearchCriteria = serialNumber
            End If

        Catch ex As Exception
            sqlSearchCriteria = MAX_DUT_SERIAL_NUMBER
        End Try
        Return sqlSearchCriteria
    End Function

    ''' <summary>
    ''' Appends the range test to the serial text, e.g. "1234567 BETWEEN MinSerialNumber AND
    ''' MaxSerialNumber". Under Access both bounds are converted with CLng so the comparison is
    ''' numeric. Any other transaction type throws.
    ''' </summary>
    Private Function DBExtSNFilterCriteria(snCriteria As String) As String
        Dim searchCriteria = snCriteria
        If (trans.Type = Transaction.TransactionType.MSAccess) Then
            searchCriteria += " BETWEEN CLng(MinSerialNumber) AND CLng(MaxSerialNumber) "
        ElseIf (trans.Type = Transaction.TransactionType.SQL) Then
            searchCriteria += " BETWEEN MinSerialNumber AND MaxSerialNumber "
        Else
            Throw New ArgumentException("Invalid transaction type '" + trans.Type.ToString() + "' specified", "trans")
        End If
        Return searchCriteria
    End Function

    Public Function GetAllProductTestSpecificationsService( _
                    ByRef table As DataTable, _
                    ByVal productModel As String, _
                    ByVal station As StationType, _
                    ByVal toolMode As Boolean, _
                    Optional ByVal productOptions As String = "", _
                    Optional ByVal fields As String = "ModelDescription,Test,Measurement", _
                    Optional ByVal attributeKey As String = "", _
                    Optional ByVal isTested As Boolean = True, _
                    Optional ByVal serialNumber As String = "9999999") _
                    As Boolean

        ' Without a status, the MidCal rules apply, which is where toolMode selects the adjustment
        ' tests.
        Return GetAllProductTestSpecificationsService(table, productModel, station, ProductStatus.MidCal, toolMode, productOptions, _
                                                      fields, attributeKey, isTested, serialNumber)


    End Function


    ''' <summary>
    ''' Maps a product status to the SQL tail that follows "TestType ". The {0:d} format writes each
    ''' enum's numeric value, not its name. toolMode only matters for MidCal. Unknown statuses give
    ''' an empty filter and False.
    ''' </summary>
    Private Function GetTestTypeFilterFromProdStatus(ByRef testTypeFilter As String, ByVal prodStatus As ProductStatus, Optional ByVal toolMode As Boolean = False) As Boolean
        If prodStatus = ProductStatus.MidCal And toolMode Then
            testTypeFilter = String.Format("= {0:d}", ServiceTestType.Adjustments)
        ElseIf prodStatus = ProductStatus.MidCal Then
            testTypeFilter = String.Format("IN ({0:d},{1:d},{2:d})", ServiceTestType.PreCalOnly, ServiceTestType.PostCalOnly, ServiceTestType.PreAndPostCal)
        ElseIf prodStatus = ProductStatus.PreCal Then
            testTypeFilter = String.Format("IN ({0:d},{1:d})", ServiceTestType.PreCalOnly, ServiceTestType.PreAndPostCal)
        ElseIf prodStatus = ProductStatus.PostCal Then
            testTypeFilter = String.Format("IN ({0:d},{1:d})", ServiceTestType.PostCalOnly, ServiceTestType.PreAndPostCal)
        Else
            testTypeFilter = String.Empty
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Gets the Latest Test Specifications for a particular Product Model, for service, imaging, design stations.
    ''' </summary>
    ''' <param name="table">Returns the table with the query results.</param>
    ''' <param name="productModel">Gets the Latest Test Specifications for this product model.</param>
    ''' <param name="station">Gets the Latest Test Specifications for this type of Service, imaging or design station.</param>
    ''' <param name="prodStatus">Gets the Latest Test Specifications including products beyond Calibration, pre-Calibration, or post-Calibration status.</param>
    ''' <param name="productOptions">Each test may have Service Options with the desired Test Specifications. (Default = empty string).</param>
    ''' <param name="fields">Gets the list of fields in the test specs tables and calibration tables (Default = "ModelDescription,Test,Measurement").</param>
    ''' <returns>Returns true if the table has been successfully filled; otherwise, returns false.</returns>
    ''' <remarks>Test Column name should alias to Tests.TestID as TestID when Fields="*". The attributeKey is case-sensitive and so should match the case of the AttributeKey entered in the database</remarks>
    Public Function GetAllProductTestSpecificationsService( _
                       ByRef table As DataTable, _
                       ByVal productModel As String, _
                       ByVal station As StationType, _
                       ByVal prodStatus As ProductStatus, _
                       ByVal toolMode As Boolean, _
                       Optional ByVal productOptions As String = "", _
                       Optional ByVal fields As String = "ModelDescription,Test,Measurement", _
                       Optional ByVal attributeKey As String = "", _
                       Optional ByVal isTested As Boolean = True, _
                       Optional ByVal serialNumber As String = "9999999") _
                       As Boolean

        Dim allLatestSpecs = New DataTable
        Dim predecessorID As String
        Dim sqlString As String
        ' Parsed before the input checks. It never throws, so it cannot pre-empt the early returns
        ' below.
        Dim sqlSearchCriteria = GetExtSNFilterCriteria(serialNumber)

        'Check inputs 
        If (productModel = Nothing) Then
            Return False
        End If

        If (String.IsNullOrEmpty(fields)) Then
            fields = "ModelDescription,Test,Measurement"
        End If

        If (Not fields.Trim().Equals("*") And Not fields.ToLower().Contains("specsid")) Then
            fields = fields & ", Specifications.SpecsID as SpecsID"
        End If

        Dim sqlTestTypeFilter As String = String.Empty
        If Not GetTestTypeFilterFromProdStatus(sqlTestTypeFilter, prodStatus, toolMode) Then
            SendError("Invalid Product Status: " + prodStatus.ToString())
            Return False
        End If

        'End input check

        'Build up search criteria
        Dim productModelSearchCriteria As String = ""
        If InStr(productModel, ",", CompareMethod.Binary) = 0 Then
            ' Unlike the list branch, the single model is not trimmed here, so surrounding spaces
            ' take part in the match.
            productModelSearchCriteria = "Models.ModelDescription='" & productModel.Replace("'", "''") & "'"
        Else
            'In case of more than one discrete string item, we will build up a search string
            'for each item and connect them together with OR statement 
            Dim customStringArray() As String
            customStringArray = Split(productModel, ",", , CompareMethod.Binary)
            productModelSearchCriteria = "("
            For Each item As String In customStringArray
                productModelSearchCriteria = productModelSearchCriteria & "Models.ModelDescription='" & item.Trim.Replace("'", "''") & "' OR "
            Next item
            productModelSearchCriteria = productModelSearchCriteria.Remove(productModelSearchCriteria.LastIndexOf("OR "), 3)
            productModelSearchCriteria = productModelSearchCriteria & ")"
        End If

        Dim verifyProductOptions As Match = Regex.Match(productOptions, "[^0-9a-zA-Z ;,!/]")
        If (verifyProductOptions.Success) Then
            SendError("Product Options contains invalid character '" & verifyProductOptions.Value & "'")
            Return False
        End If
        predecessorID = "ExtReportID.TestValue"
        If trans.Type = Transaction.TransactionType.MSAccess Then
            predecessorID = "IIf(IsNumeric(ExtReportID.TestValue), CLng(ExtReportID.TestValue), NULL)"
        End If

        ' The WHERE clause on ModelDescription and the station column drops rows that the LEFT
        ' JOINs left without a model, so only specs joined to the model return. A row must also
        ' have a serial range that contains the parsed serial. The default "9999999" picks the
        ' specs whose range reaches the maximum.
        sqlString = "SELECT " & fields & _
                " FROM (((Specifications LEFT JOIN (ModelSpecsJoin " & _
                " LEFT JOIN Models ON ModelSpecsJoin.ModelID = Models.ModelID) ON Specifications.SpecsID = ModelSpecsJoin.SpecsID) " & _
                " LEFT JOIN ModelSpecsFilter ON ModelSpecsFilter.FilterID=ModelSpecsJoin.FilterID" & _
                ") LEFT JOIN ((((Tests LEFT JOIN ServiceTestGroup ON Tests.ServiceGroupID = ServiceTestGroup.ServiceGroupID) " & _
                " LEFT JOIN TestListModifiers ON Tests.TestListModID = TestListModifiers.TestListModID) " & _
                " LEFT JOIN TestFlow ON Tests.TestFlowID = TestFlow.TestFlowID) " & _
                " LEFT JOIN TestResultType ON Tests.ResultTypeID = TestResultType.ResultTypeID)" & _
                " ON Specifications.TestID = Tests.TestID) " & _
                " WHERE " & productModelSearchCriteria & " AND " & station.ToString & "Test=" & DBBool(isTested, Nothing) & _
                " AND TestType " & sqlTestTypeFilter & "  AND " & DBExtSNFilterCriteria(sqlSearchCriteria) & " ORDER BY " & station.ToString & "Sequence"

        SendUpdate("Querying tables for " & productModel & " tests and specifications...")
        If Not QueryDB(allLatestSpecs, sqlString, True, CommandBehavior.Default) Then
            Return False
        End If

        'Get the required records where Report Options are resolved
        If (productOptions.ToUpper().Trim() = "NONE") Then
            productOptions = "0"
        End If

        ' Only the DESIGN model with no options skips filtering. For any other model, an empty
        ' option string still goes through the service filter, with no codes after the split.
        If (productOptions = "" And productModel = "DESIGN") Then
            table = allLatestSpecs
        Else
            FilterDataBasedOnServiceOptionCode(allLatestSpecs, table, productOptions)
        End If

        Return True
    End Function

    Private Sub FilterDataBasedOnOptionCode(ByVal allLatestSpecs As DataTable, ByRef table As DataTable, _
                                            ByVal productOptions As String, ByVal optionsColumnName As String)

        Dim optCodeFilterRes As New Dictionary(Of String, Boolean)
        ' Clone copies the schema only. Rows are imported below, and the caller's table is
        ' replaced.
        table = allLatestSpecs.Clone()

        For Each testRow As DataRow In allLatestSpecs.Rows
            ' Tests without an option code are always kept.
            If IsDBNull(testRow(optionsColumnName)) Then
                table.ImportRow(testRow)
            Else
                Dim optionCode As String = testRow(optionsColumnName)
                ' Each distinct option code is checked once, and the result is reused for later
                ' rows. The product options are split on comma, slash and space, dropping empty
                ' entries.
                If (Not optCodeFilterRes.ContainsKey(optionCode)) Then
                    optCodeFilterRes.Add(optionCode, OptionCodeProcessor.DoesTestHaveValidOptionCode(productOptions.Split(",/ ".ToCharArray, StringSplitOptions.RemoveEmptyEntries), optionCode))
                End If
                If (optCodeFilterRes(optionCode)) Then
                    table.ImportRow(testRow)
                End If
            End If
        Next
    End Sub


    Private Sub FilterDataBasedOnServiceOptionCode(ByVal allLatestSpecs As DataTable, ByRef table As DataTable, ByVal productOptions As String)
        FilterDataBasedOnOptionCode(allLatestSpecs, table, productOptions, "ServiceOptionCode")
    End Sub
    ' Note that Service and Imaging station normally query the latest Test Specifications based only on the ServiceOptionCode.

    Private Sub FilterDataBasedOnReportOptionCode(ByRef specsTable As DataTable, ByVal productOptions As String)
        Dim testIDName As String
        If (specsTable.Columns.Contains("TestID")) Then
            testIDName = "TestID"
        ElseIf (specsTable.Columns.Contains("Tests.TestID")) Then
            testIDName = "Tests.TestID"
        Else
            Return
        End If
        Dim measurementsTable As New DataTable("Measurements")

        'Does additional filtering based on Report Option Code
        If specsTable.Rows.Count >= 2 Then

            If (productOptions.ToUpper().Trim() = "NONE") Then
                productOptions = "0"
            End If

            If (Not productOptions.Equals("")) Then
                'Filter rows based on ReportOptionCode
                FilterDataBasedOnOptionCode(specsTable, measurementsTable, productOptions, "ReportOptionCode")
                specsTable = measurementsTable.Copy()
            End If
        End If

        If specsTable.Rows.Count >= 2 Then
            'Override rows so that only the first instance of Measurement name is there for test
            Dim rowsToRemove As New List(Of Integer)
            For specsRowNum1 As Integer = 0 To specsTable.Rows.Count - 2
                For specsRowNum2 As Integer = specsRowNum1 + 1 To specsTable.Rows.Count - 1
                    ' For each pair of rows with the same test, the earlier row survives only if
                    ' its ReportOptionCode contains one of 880 to 885. Otherwise the earlier row
                    ' goes and the later one stays a candidate. Example: rows 0 and 3 share a test
                    ' and row 0 holds "881", so row 3 is dropped.
                    If specsTable.Rows(specsRowNum1)(testIDName) = specsTable.Rows(specsRowNum2)(testIDName) Then

                        ' These are substring tests, so a code text that merely contains one of
                        ' these digit groups, such as "1880", also matches.
                        If specsTable.Rows(specsRowNum1)("ReportOptionCode").ToString().Contains("880") Or _
                            specsTable.Rows(specsRowNum1)("ReportOptionCode").ToString().Contains("881") Or _
                            specsTable.Rows(specsRowNum1)("ReportOptionCode").ToString().Contains("882") Or _
                            specsTable.Rows(specsRowNum1)("ReportOptionCode").ToString().Contains("883") Or _
                            specsTable.Rows(specsRowNum1)("ReportOptionCode").ToString().Contains("884") Or _
                            specsTable.Rows(specsRowNum1)("ReportOptionCode").ToString().Contains("885") Then

                            If Not rowsToRemove.Contains(specsRowNum2) Then
                                rowsToRemove.Add(specsRowNum2)
                            End If

                        Else

                            If Not rowsToRemove.Contains(specsRowNum1) Then
                                rowsToRemove.Add(specsRowNum1)
                            End If

                        End If

                    End If
                Next specsRowNum2
            Next specsRowNum1

            ' Indices are collected out of order, so they are sorted and removed from the highest
            ' down. Removing a lower row first would shift the indices of every row after it.
            rowsToRemove.Sort()
            For RowNum As Integer = rowsToRemove.Count - 1 To 0 Step -1
                specsTable.Rows.Remove(specsTable.Rows(rowsToRemove(RowNum)))
            Next RowNum
        End If
    End Sub

    ''' <summary>
    ''' Gets the Latest Test Specifications for the Initialize stations.
    ''' </summary>
    ''' <param name="table">Returns the table with the query results.</param>
    ''' <param name="productModel">Gets the Latest Test Specifications for this product model.</param>
    ''' <param name="station">Gets the Latest Test Specifications for this type of Initialize station.</param>
    ''' <param name="fields">Gets the list of fields in the test specs tables and calibration tables (Default = "ModelDescription,Test,Measurement").</param>
    ''' <returns>Returns true if the table has been successfully filled; otherwise, returns false.</returns>
    ''' <remarks>Test Column name should alias to Tests.TestID as TestID when Fields="*". The attributeKey is case-sensitive and so should match the case of the AttributeKey entered in the database</remarks>
    Public Function GetInitializationTestSpecifications(ByRef table As DataTable, ByVal productModel As String, _
                ByVal station As StationType, Optional ByVal fields As String = "ModelDescription,Test,Measurement") As Boolean

        ' This public function checks to ensure that fields are not empty, then it builds the SQL statement for calling the QueryDB function with only the tests
        ' that are calls to Initialize DLLs. That means that TestListModID in the Tests table = 4 and the station's Test field = True.
        If productModel = Nothing Then
            Return False
        End If
        ' Empty fields select every column here, and SpecsID is not appended.
        If (String.IsNullOrEmpty(fields)) Then
            fields = "*"
        End If

        Dim sqlString As String
        ' Only tests whose TestListModID equals TestListModifiers.Initialization and whose station flag
        ' is True are returned.
        sqlString = "SELECT " & fields & _
        " FROM ((((Tests INNER JOIN TestGroup ON Tests.GroupID=TestGroup.GroupID) INNER JOIN TestListModifiers ON Tests.TestListModID=TestListModifiers.TestListModID)" & _
        " INNER JOIN TestFlow ON Tests.TestFlowID=TestFlow.TestFlowID)" & _
        " INNER JOIN TestResultType ON Tests.ResultTypeID=TestResultType.ResultTypeID)" & _
        " INNER JOIN (Specifications INNER JOIN (ModelSpecsJoin INNER JOIN Models ON Models.ModelID=ModelSpecsJoin.ModelID)" & _
        " ON ModelSpecsJoin.SpecsID=Specifications.SpecsID) ON Specifications.TestID=Tests.TestID" & _
        " WHERE Models.ModelDescription='" & productModel.Replace("'", "''") & "' AND " & station.ToString & "Test=" & DBBool(True, Nothing) & _
        " AND Tests.TestListModID=" & CStr(TestListModifiers.Initialization) & _
        " ORDER BY " & station.ToString & "Sequence"

        ' JOIN the GroupID, ReportTitle in TestGroup and CalSequence, RepSequence in Tests

        SendUpdate("Querying tables for " & productModel & " tests and specifications...")
        Return QueryDB(table, sqlString, True, CommandBehavior.Default)

    End Function

    ''' <summary>
    ''' Gets the Latest Test Specifications for only one test on one product model.
    ''' </summary>
    ''' <param name="table">Returns the table with the query results.</param>
    ''' <param name="productModel">Gets the Latest Test Specifications for this product model.</param>
    ''' <param name="station">Gets the Latest Test Specifications for this type of Calibration station.</param>
    ''' <param name="testID">A unique key to identify the Latest Test Specification.</param>
    ''' <returns>Returns true if the table has been successfully filled; otherwise, returns false.</returns>
    ''' <remarks></remarks>
    Public Function GetOneProductTestSpecification(ByRef table As DataTable, ByVal productModel As String, _
                    ByVal station As StationType, ByVal testID As Long, Optional ByVal fields As String = "*") As Boolean

        ' This public function checks to ensure that fields are not empty, then it builds the SQL statement for calling the QueryDB function with only one test

        If productModel = Nothing Then
            Return False
        End If
        If (String.IsNullOrEmpty(fields)) Then
            fields = "*"
        End If

        Dim sqlString As String
        sqlString = "SELECT " & fields & _
        " FROM ((((Tests INNER JOIN TestGroup ON Tests.GroupID=TestGroup.GroupID) INNER JOIN TestListModifiers ON Tests.TestListModID=TestListModifiers.TestListModID)" & _
        " INNER JOIN TestFlow ON Tests.TestFlowID=TestFlow.TestFlowID)" & _
        " INNER JOIN TestResultType ON Tests.ResultTypeID=TestResultType.ResultTypeID)" & _
        " INNER JOIN (Specifications INNER JOIN (ModelSpecsJoin INNER JOIN Models ON Models.ModelID=ModelSpecsJoin.ModelID)" & _
        " ON ModelSpecsJoin.SpecsID=Specifications.SpecsID) ON Specifications.TestID=Tests.TestID" & _
        " WHERE Tests.TestID=" & testID & " AND Models.ModelDescription='" & productModel.Replace("'", "''") & "' AND " & station.ToString & "Test=" & DBBool(True, Nothing) & _
        " ORDER BY " & station.ToString & "Sequence"

        ' JOIN the GroupID, ReportTitle in TestGroup and CalSequence, RepSequence in Tests

        SendUpdate("Querying tables for '" & productModel & "' TestID(" & testID & ")...")
        If Not QueryDB(table, sqlString, True, CommandBehavior.Default) Then
            Return False
        End If

        ' More than one row returns False even though the table stays filled. No rows returns
        ' True, so callers must check the row count.
        If table.Rows.Count > 1 Then
            Return False
        Else
            Return True
        End If

    End Function

#End Region
End Class
