Partial Public Class Adapter

#Region "Public methods"

#Region "General"

	''' <summary>
	''' Get the assets used for the latest result of the specified test and measurement for a product
	''' </summary>
	''' <param name="serialNumber">the serial number of the product measured</param>
	''' <param name="productModel">the model of the product measured</param>
	''' <param name="testName">the test for which the assets used will be returned</param>
	''' <param name="measurementName">the measurement for which the assets used will be returned</param>
	''' <param name="groupDescription">the test group for which the assets used will be returned</param>
	''' <param name="station">the station</param>
	''' <param name="productStatus">the product status</param>
	''' <param name="assetsUsed">the assets used for the latest result</param>
	''' <param name="filter">a filter to use on the SQL statement</param>	
	Public Function GetAssetUsedLatest(ByVal serialNumber As String, ByVal productModel As String, ByVal testName As String, ByVal measurementName As String, ByVal groupDescription As String, _
									   ByVal station As StationType, _
									   ByVal productStatus As ProductStatus, _
									   ByRef assetsUsed As String, _
									   Optional ByVal filter As String = "") As Boolean

		Dim assetsUsedTable As New DataTable
		' In VB, comparing a String to Nothing is also true for "", so an empty serial number or
		' model returns False as well.
		If serialNumber = Nothing Or productModel = Nothing Then Return False

		' The trailing space in the format matters because the next SQL fragment starts with "AND"
		' and has no leading space. The caller's filter must be a bare condition without its own
		' AND.
		If filter <> "" Then
			filter = String.Format(" AND {0} ", filter)
		End If
		' The station name is spliced into column names, so StationType.Service reads the
		' ServiceTest column, and renaming an enum member changes which column is queried. The
		' DateRevised subquery is correlated to the outer spec and product, so only the most
		' recent revision of this measurement for this product qualifies.
		Dim sql As String = "SELECT Measurements.AssetUsed" _
							& " FROM ((((Tests INNER JOIN TestGroup ON Tests.GroupID = TestGroup.GroupID)" _
							& " INNER JOIN Specifications ON Tests.TestID = Specifications.TestID)" _
							& " INNER JOIN ModelSpecsJoin ON Specifications.SpecsID = ModelSpecsJoin.SpecsID)" _
							& " INNER JOIN Models ON ModelSpecsJoin.ModelID = Models.ModelID)" _
							& " INNER JOIN (Products INNER JOIN Measurements ON Products.ProductID = Measurements.ProductID)" _
							& " ON Models.ModelID = Products.ModelID" _
							& " WHERE " _
							& " ModelSpecsJoin.SpecsID=Measurements.SpecsID" _
							& " AND ModelDescription='" & SqlText(productModel) & "'" _
							& " AND SerialNumber='" & SqlText(serialNumber) & "'" _
							& " AND " & station.ToString & "Test=" & DBBool(True, Nothing) _
							& " AND " & GetSQLProductStatus(productStatus) _
							& " AND MoreTesting=" & DBBool(False, Nothing) _
							& " " & filter _
							& "AND TestGroup.GroupDescription='" & SqlText(groupDescription) & "'" _
							& " AND Tests.Test='" & SqlText(testName) & "'" _
							& " AND Tests.Measurement='" & SqlText(measurementName) & "'" _
							& " AND DateRevised=(SELECT MAX(DateRevised) FROM Measurements" _
							& " WHERE ModelSpecsJoin.SpecsID=Measurements.SpecsID" _
							& " AND Products.ProductID=Measurements.ProductID) "
		SendUpdate("Querying Measurements for latest asset used test results...")
		If Not QueryDB(assetsUsedTable, sql, True, CommandBehavior.Default) Then Return False
		' Zero rows and more than one row both fail, and two measurements sharing the latest
		' DateRevised also give more than one row. assetsUsed is left unchanged on every False
		' return.
		If assetsUsedTable.Rows.Count <> 1 Then
			SendUpdate("Zero or more than one result found")
			Return False
		End If
		' A null AssetUsed is returned as "", so callers cannot tell null from empty.
		If TypeOf assetsUsedTable.Rows(0)("AssetUsed") Is DBNull Then
			assetsUsed = ""
		Else
			assetsUsed = CStr(assetsUsedTable.Rows(0)("AssetUsed"))
		End If
		Return True
	End Function
	''' <summary>
	''' Retrieves all test data found in the Measurements table for the specified measurement in the specified product groups
	''' </summary>
	''' <param name="table">A datatable to populate with queried data</param>
	''' <param name="serialNumber">The product serial number</param>
	''' <param name="productModel">The product model</param>
	Public Function GetAllMeasurementAssetInfo(ByRef table As DataTable, ByVal serialNumber As String, ByVal productModel As String) As Boolean
		' DISTINCT collapses an asset used in several measurements of the same group into one row.
		' ExtTestGroupTitle <> '' also drops rows whose title is null.
		Dim sql As String = "SELECT DISTINCT Tests.ExtTestGroupTitle, Assets.AssetNumber, Assets.ModelNumber, Assets.Manufacturer, Assets.Description, Assets.SerialNumber, Assets.CalDueDate " & _
					"FROM ((Measurements INNER JOIN (Products INNER JOIN Models ON Products.ModelID = Models.ModelID) ON Measurements.ProductID = Products.ProductID) " & _
					"INNER JOIN (Specifications INNER JOIN Tests ON Specifications.TestID = Tests.TestID) ON Measurements.SpecsID = Specifications.SpecsID) " & _
					"INNER JOIN (AssetUsed INNER JOIN Assets ON AssetUsed.AssetNumber = Assets.AssetNumber) ON Measurements.MeasurementID = AssetUsed.MeasurementID " & _
					"WHERE Tests.ExtTestGroupTitle <> '' " & _
					"AND ModelDescription='" & SqlText(productModel) & "' AND Products.SerialNumber='" & SqlText(serialNumber) & "' " & _
					"ORDER BY Assets.Manufacturer, Assets.ModelNumber, Assets.Description, Assets.SerialNumber"

		SendUpdate("Querying external Asset Info...")
		Return QueryDB(table, sql, True, CommandBehavior.Default)
	End Function

	''' <summary>
	''' Gets information for the specified product.
	''' </summary>
	''' <param name="table">Table to place the results into.</param>
	''' <param name="serialNumber">Serial number of the product</param>
	''' <param name="productModel">Model of the ptoduct.</param>
	''' <param name="status">Status we want</param>
	''' <param name="fields">Fields to query</param>
	Public Function GetProductInformation(ByRef table As DataTable, _
								ByVal serialNumber As String, _
								ByVal productModel As String, _
								ByVal status As ProductStatus, _
									Optional ByVal fields As String = "") As Boolean
		' Only the serial number is checked here, and "" counts as Nothing.
		If serialNumber = Nothing Then Return False

		' The default list aliases [Products].ProductID because Manufacturing also has a
		' ProductID, which would otherwise be ambiguous. Caller-supplied fields are used verbatim.
		If fields = "" Then fields = "[Products].ProductID AS ProductID,ModelDescription,Options,SerialNumber,FirstPassYield"

		' The inner join with Manufacturing leaves out products that have no Manufacturing row.
		Dim sql As String = "SELECT " & fields & " FROM Models INNER JOIN (Products INNER JOIN Manufacturing ON Products.ProductID=Manufacturing.ProductID) ON Products.ModelID=Models.ModelID WHERE SerialNumber='" & SqlText(serialNumber) & "' AND ModelDescription='" & SqlText(productModel) & "' AND " & GetSQLProductStatus(status)
		SendUpdate("Querying Products for product information of '" & productModel & "' (S/N: " & serialNumber & ", Status: " & status.ToString() & ")...")
		Return QueryDB(table, sql, True, CommandBehavior.Default)
	End Function
	''' <summary>
	''' Get the tests that depend on the specified test
	''' </summary>
	''' <param name="table">Table to store the results. Will be empty if there are no dependents.</param>
	''' <param name="testID">The test ID of the test for which we want dependents</param>
	''' <returns>True on success. False otherwise; use GetLastError method for more info.</returns>
	Public Function GetTestDependents(ByRef table As DataTable, ByVal testID As Long) As Boolean
		' This reads the PredecessorTestID column on Tests, which applies to every model; the
		' overload taking a model reads the per-model TestAttributes instead. testID is numeric,
		' so it needs no quoting.
		Dim sql As String = "SELECT TestID,Test,Measurement,TestDescription,MeasurementDescription,GroupDescription FROM Tests INNER JOIN TestGroup ON TestGroup.GroupID=Tests.GroupID WHERE PredecessorTestID=" & testID
		SendUpdate("Querying 'Tests' table for dependents...")
		Return QueryDB(table, sql, True, CommandBehavior.Default)
	End Function
	''' <summary>
	''' Get the tests for the specified model that depend on the specified test
	''' </summary>
	''' <param name="table">Table to store the results. Will be empty if there are no dependents.</param>
	''' <param name="testID">The test ID of the test for which we want dependents</param>
	''' <param name="productModel">The product model</param>
	''' <returns>True on success. False otherwise; use GetLastError method for more info.</returns>
	Public Function GetTestDependents(ByRef table As DataTable, ByVal testID As Long, ByVal productModel As String) As Boolean
		' Query the attributes table for those attributes with key PredecessorTestID and value testID.
		Dim sql As String = "SELECT Tests.TestID,Test,Measurement,TestDescription,MeasurementDescription,GroupDescription " & _
									"FROM (Tests INNER JOIN TestGroup ON TestGroup.GroupID=Tests.GroupID) INNER JOIN TestAttributes ON TestAttributes.TestID = Tests.TestID " & _
									"WHERE (((TestAttributes.ModelID)=(SELECT [Models].[ModelID] FROM [Models] WHERE [Models].[ModelDescription] = '" & SqlText(productModel) & "')) " & _
									"AND ((TestAttributes.TestValue)='" & testID & "') AND ((TestAttributes.TestKey)='PredecessorTestID'))"

		' TestValue is text, so the ID is compared as a quoted string. An unknown model
		' description makes the ModelID subquery yield no value, and then no rows are returned.
		SendUpdate("Querying 'TestsAttributes' table for dependents...")
		Return QueryDB(table, sql, True, CommandBehavior.Default)
	End Function
	''' <summary>
	''' Get the test that the specified test depends on, with the information if passed or not
	''' </summary>
	''' <param name="table">Table to store the results. Will be empty if there are no dependents.</param>
	''' <param name="testID">The test ID of the test for which we want the predecessor</param>
	''' <param name="productModel">The product model</param>
	''' <param name="productSN">The product serial number</param>
	''' <param name="productStatus">The product status</param>
	''' <returns>True on success. False otherwise; use GetLastError method for more info.</returns>
	Public Function GetTestPredecessorWithPassedFlag(ByRef table As DataTable, ByVal testID As Long, ByVal productModel As String, productSN As String, productStatus As ProductStatus) As Boolean
		' Query the attributes table for those attributes with key PredecessorTestID and value testID.
		Dim sql As String = "SELECT T.*, MP.Passed, MP.PredecessorTestDescription FROM ( " _
								& " SELECT Tests.TestID,Test,Measurement,TestDescription,MeasurementDescription,GroupDescription, TestValue" _
								& " FROM (	Tests INNER JOIN TestGroup ON TestGroup.GroupID=Tests.GroupID) INNER JOIN " _
								& " TestAttributes ON TestAttributes.TestID = Tests.TestID " _
								& " WHERE (((TestAttributes.ModelID)=(SELECT [Models].[ModelID] " _
								& " FROM [Models] WHERE [Models].[ModelDescription] = '" & SqlText(productModel) & "') " _
								& " ) AND ((TestAttributes.TestID)= " & testID & ") AND ((TestAttributes.TestKey)='PredecessorTestID'))  " _
								& " ) AS T LEFT JOIN  ( " _
								& " SELECT Tests.TestID, Passed, TestDescription as PredecessorTestDescription from ((((  Products " _
								& " INNER JOIN Measurements on Products.ProductID=Measurements.ProductID)  " _
								& " INNER JOIN Specifications on Specifications.SpecsID=Measurements.SpecsID) " _
								& " INNER JOIN  Tests on Tests.TestID=Specifications.TestID )  " _
								& " INNER JOIN Models on Products.ModelID=Models.ModelID ) " _
								& " WHERE Products.SerialNumber='" & SqlText(productSN) & "' AND ModelDescription='" & SqlText(productModel) & "'" _
								& " AND Measurements.MoreTesting = " & DBBool(False, Nothing) & " AND " & GetSQLProductStatus(productStatus) _
								& " AND DateRevised=(SELECT MAX(DateRevised) FROM Measurements WHERE Specifications.SpecsID=Measurements.SpecsID " _
								& " AND Products.ProductID=Measurements.ProductID AND Models.ModelID = Products.ModelID) " _
								& " ) AS MP ON T.TestValue like MP.TestID"
		' T holds this test's own PredecessorTestID attributes, whose TestValue names the
		' predecessor. MP holds the product's latest results that are not MoreTesting, and it is
		' matched to TestValue with LIKE because the attribute value is text. The LEFT JOIN keeps
		' a predecessor that has no result, with Passed null. Two results sharing the latest
		' DateRevised give duplicate rows.
		SendUpdate("Querying 'TestsAttributes' table for dependents...")
		Return QueryDB(table, sql, True, CommandBehavior.Default)
	End Function
	''' <summary>
	''' Get the tests for the specified model and product that depend on the specified test
	''' </summary>
	''' <param name="table">Table to store the results. Will be empty if there are no dependents.</param>
	''' <param name="testID">The test ID of the test for which we want dependents</param>
	''' <param name="productModel">The product model</param>
	''' <param name="productSN">The product serial number</param>
	''' <param name="productStatus">The product status</param>
	''' <returns>True on success. False otherwise; use GetLastError method for more info.</returns>
	Public Function GetTestDependentsWithMeasurements(ByRef table As DataTable, ByVal testID As Long, ByVal productModel As String, productSN As String, productStatus As ProductStatus) As Boolean
		' Query the attributes table for those attributes with key PredecessorTestID and value testID.
		Dim sql As String = "SELECT T.* FROM ( " _
								& "SELECT Tests.TestID,Test,Measurement,TestDescription,MeasurementDescription,GroupDescription " _
								& "FROM (Tests INNER JOIN TestGroup ON TestGroup.GroupID=Tests.GroupID) INNER JOIN TestAttributes ON TestAttributes.TestID = Tests.TestID " _
								& "WHERE (((TestAttributes.ModelID)=(SELECT [Models].[ModelID] FROM [Models] WHERE [Models].[ModelDescription] = '" & SqlText(productModel) & "')) " _
								& "AND ((TestAttributes.TestValue)='" & testID & "') AND ((TestAttributes.TestKey)='PredecessorTestID')) " _
								& ") AS T INNER JOIN ( " _
								& " SELECT Tests.TestID from ((((  Products INNER JOIN Measurements on Products.ProductID=Measurements.ProductID) " _
								& " INNER JOIN Specifications on Specifications.SpecsID=Measurements.SpecsID) " _
								& " INNER JOIN Tests on Tests.TestID=Specifications.TestID ) " _
								& " INNER JOIN Models on Products.ModelID=Models.ModelID ) " _
								& " WHERE Products.SerialNumber='" & SqlText(productSN) & "' AND ModelDescription='" & SqlText(productModel) & "'" _
								& " AND Measurements.MoreTesting = " & DBBool(False, Nothing) & " AND " & GetSQLProductStatus(productStatus) _
								& " ) AS M ON T.TestID=M.TestID"
		' M has no latest-revision filter, so a dependent measured more than once for this product
		' returns one row per measurement. Dependents never measured for this product are dropped
		' by the inner join.
		SendUpdate("Querying 'TestsAttributes' table for dependents...")
		Return QueryDB(table, sql, True, CommandBehavior.Default)
	End Function

	''' <summary>
	''' Get all of the test points associated with the specified test ID
	''' </summary>
	''' <param name="table">Table to store the results. Will be empty if no test points.</param>
	''' <param name="testID">The test ID of the test for which we want test point data</param>
	''' <returns>True on success. False otherwise; use GetLastError method for more info.</returns>
	Public Function GetTestPoints(ByRef table As DataTable, ByVal testID As Long) As Boolean
		Dim fields As String = ""
		' Builds Parameter1,Parameter1Unit, through Parameter5Unit, and leaves a trailing comma
		' that the next line's field list follows. The bound must match the Parameter columns in
		' TestPoints.
		For i As Integer = 1 To 5 ' size needs adjusting for test point parameters
			fields = fields & "Parameter" & i & ",Parameter" & i & "Unit,"
		Next i
		fields = fields & "StringParameter,StringParameterDescription,TestPointSequence,TestPoints.SetID AS SetID,TestPoints.TestPointID,Reported,IsCurrent"
		Dim sql As String
		' The test points should be joined with the extension tables too if they
		' exist in the current database schema
		If TableExists("TestPointsExtension") Then
			' The LEFT JOINs keep test points that have no extension rows, with null extension
			' columns.
			sql = "SELECT " & fields & ",TestPointUncertaintyUnit, TestPointSpecUnits, TestPointSpecDescription, TestPointUncertainty, TestPointSalesSpecLowerLimit, TestPointSalesSpecUpperLimit, TestPointTestSpecLowerLimit, TestPointTestSpecUpperLimit " & _
						  " FROM ((( TestPoints INNER JOIN TestPointSet ON TestPoints.SetID=TestPointSet.SetID ) " & _
						  "  left join TestPointSetExtension on TestPointSetExtension.SetID=TestPointSet.SetID ) " & _
						  "  left join TestPointsExtension on TestPointsExtension.TestPointID=TestPoints.TestPointID) "
		Else
			sql = "SELECT " & fields & " FROM TestPoints INNER JOIN TestPointSet ON TestPoints.SetID=TestPointSet.SetID "
		End If
		' Both FROM forms end in a space, so WHERE attaches to either one. Only current points are
		' returned, in sequence order.
		sql = sql & "WHERE TestID=" & testID & " AND IsCurrent=" & DBBool(True, Nothing) & " ORDER BY TestPointSequence"
		SendUpdate("Querying 'TestPoints' table...")
		Return QueryDB(table, sql, True, CommandBehavior.Default)
	End Function
	''' <summary>
	''' Gets the SetupVariables for the specified tests.
	''' </summary>
	''' <param name="table">Table to place the results into.</param>
	''' <param name="tests">Sting containing comma-separated list of test IDs for the setup variables to retrieve.</param>
	Public Function GetSetupsForTests(ByRef table As DataTable, ByVal tests As String) As Boolean
		If tests Is Nothing Then Return False
		' Every part is parsed and written back as a Long, so only numbers reach the IN list; for
		' example " 12, 7" becomes "12,7". One unparsable part, including the empty one from "" or
		' a trailing comma, fails the whole call.
		Dim parts() As String = tests.Split(","c)
		Dim ids(parts.Length - 1) As String
		For i As Integer = 0 To parts.Length - 1
			Dim id As Long
			If Not Long.TryParse(parts(i).Trim, id) Then Return False
			ids(i) = id.ToString()
		Next
		Dim sql As String
		sql = "SELECT * FROM ((Tests INNER JOIN TestGroup ON Tests.GroupID = TestGroup.GroupID)" & _
			  " INNER JOIN TestSetupJoin ON Tests.TestID = TestSetupJoin.TestID)" & _
			  " INNER JOIN TestSetup ON TestSetupJoin.SetupID = TestSetup.SetupID" & _
			  " WHERE TestSetupJoin.testID In (" & String.Join(",", ids) & ")"

		Return QueryDB(table, sql, True, CommandBehavior.Default)
	End Function
	''' <summary>
	''' Gets all tests for a given product
	''' </summary>
	''' <param name="table">Table to place the results into.</param>
	''' <param name="fields">Fields to retrieve.</param>
	''' <param name="orderFields">Fields to order by. </param>
	''' <param name="station">The testing station.</param>
	''' <param name="productModel">Model of the product.</param>
	Public Function GetAllTestsWithTestSetups(ByRef table As DataTable, ByVal fields As String, ByVal orderFields As String,
											  ByVal station As StationType, Optional ByVal productModel As String = "") As Boolean

		Dim likePattern As String = ""
		' The comparisons use equality, not LIKE, so wildcards in productModel are matched
		' literally. productModel must not be Nothing, because Trim is called on it; pass "" to
		' get all models.
		If InStr(productModel, ",", CompareMethod.Binary) = 0 Then
			likePattern = "Models.ModelDescription='" & SqlText(productModel.Trim) & "'"
		Else
			Dim models() As String
			models = Split(productModel, ",")
			likePattern = "("
			For Each model As String In models
				likePattern = likePattern & "Models.ModelDescription='" & SqlText(model.Trim) & "' OR "
			Next
			' Only the last "OR " is removed, so "A, B" gives "(Models.ModelDescription='A' OR
			' Models.ModelDescription='B' )". An empty entry, as in "A,", adds a match on an empty
			' description.
			likePattern = likePattern.Remove(likePattern.LastIndexOf("OR "), 3)
			likePattern = likePattern & ")"
		End If
		Dim sql As String
		' The LEFT JOINs keep tests that have no setup, with null setup columns, and repeat a test
		' once per setup. fields and orderFields go in verbatim and must be valid, non-empty SQL.
		sql = "SELECT " & fields & " " & _
				"FROM ((((((Models INNER JOIN ModelSpecsJoin" & _
				" ON Models.ModelID = ModelSpecsJoin.ModelID)" & _
				" INNER JOIN Specifications ON ModelSpecsJoin.SpecsID" & _
				" = Specifications.SpecsID) " & _
				" INNER JOIN Tests ON Specifications.TestID = Tests.TestID)" & _
				" LEFT JOIN TestSetupJoin ON Tests.TestID = TestSetupJoin.TestID)" & _
				" LEFT JOIN  TestSetup ON TestSetupJoin.SetupID = TestSetup.SetupID)" & _
				" INNER JOIN TestGroup ON Tests.GroupID = TestGroup.GroupID)" & _
				" LEFT JOIN  ServiceTestGroup ON Tests.ServiceGroupID = ServiceTestGroup.ServiceGroupID " & _
				" WHERE " & station.ToString & "Test=" & DBBool(True, Nothing)
		' With an empty productModel the model filter is dropped, and every model's tests for the
		' station are returned.
		If productModel.Length <> 0 Then
			sql = sql & " AND " & likePattern
		End If
		sql = sql & " ORDER BY " & orderFields
		Return QueryDB(table, sql, True, CommandBehavior.Default)
	End Function


	''' <summary>
	''' Gets all tests for a given product
	''' </summary>
	''' <param name="table">Table to place the results into.</param>
	''' <param name="fields">Fields to retrieve.</param>
	''' <param name="orderFields">Fields to order by. </param>
	''' <param name="station">The testing station.</param>
	''' <param name="productModel">Model of the product.</param>
	Public Function GetAllTestsWithTestPoints(ByRef table As DataTable, ByVal fields As String, ByVal orderFields As String, _
											  ByVal station As StationType, Optional ByVal productModel As String = "") As Boolean

		Dim likePattern As String = ""
		' Model matching here works as in GetAllTestsWithTestSetups: equality on a comma-separated
		' list, and productModel must not be Nothing.
		If InStr(productModel, ",", CompareMethod.Binary) = 0 Then
			likePattern = "Models.ModelDescription='" & SqlText(productModel.Trim) & "'"
		Else
			Dim models() As String
			models = Split(productModel, ",")
			likePattern = "("
			For Each model As String In models
				likePattern = likePattern & "Models.ModelDescription='" & SqlText(model.Trim) & "' OR "
			Next
			likePattern = likePattern.Remove(likePattern.LastIndexOf("OR "), 3)
			likePattern = likePattern & ")"
		End If
		Dim sql As String
		' This returns one row per test point. A test with no point set or no points still appears
		' once, with null point columns.
		sql = "SELECT " & fields & " " & _
				"FROM ((((((((Models INNER JOIN ModelSpecsJoin" & _
				" ON Models.ModelID = ModelSpecsJoin.ModelID)" & _
				" INNER JOIN Specifications ON ModelSpecsJoin.SpecsID" & _
				" = Specifications.SpecsID)" & _
				" INNER JOIN  Tests ON Specifications.TestID = Tests.TestID)" & _
				" INNER JOIN TestGroup ON Tests.GroupID = TestGroup.GroupID)" & _
				" LEFT JOIN TestPointSet ON Tests.TestID = TestPointSet.TestID)" & _
				" LEFT JOIN   TestPointSetExtension ON TestPointSet.SetID = TestPointSetExtension.SetID)" & _
				" LEFT JOIN TestPoints ON TestPointSet.SetID = TestPoints.SetID)" & _
				" LEFT JOIN   ServiceTestGroup ON Tests.ServiceGroupID = ServiceTestGroup.ServiceGroupID)" & _
				" LEFT JOIN TestPointsExtension ON TestPoints.TestPointID = TestPointsExtension.TestPointID " & _
				" WHERE " & station.ToString & "Test=" & DBBool(True, Nothing)
		If productModel.Length <> 0 Then
			sql = sql & " AND " & likePattern
		End If
		sql = sql & " ORDER BY " & orderFields
		Return QueryDB(table, sql, True, CommandBehavior.Default)
	End Function

	''' <summary>
	''' Gets tests in the folowing fields for products that pass the like-patterns above but are not anti-patterns.
	''' </summary>
	''' <param name="includeModels">SQL like-patterns for included models.</param>
	''' <param name="excludeModels">SQL like-patterns for excluded models.</param>
	''' <param name="includeTests">SQL like-patterns for included tests</param>
	''' <param name="excludeTests">SQL like-patterns for excluded tests.</param>
	''' <param name="station">Name of station.</param>
	''' <param name="fields">Fields to retrieve.</param>
	''' <remarks>each of the string parameters can be sent a comma-separated string of like-patterns, or
	'''				a single string pattern.</remarks>
	Public Function GetTestListForBatchConfiguration(ByRef table As DataTable, ByVal includeModels As String,
													 ByVal excludeModels As String, ByVal includeTests As String, ByVal excludeTests As String,
													 ByVal station As StationType, ByVal fields As String) As Boolean
		' Conversion runs on the whole comma-separated string; the comma split happens later, in
		' BatchLikeList.
		includeModels = DBLikePatternFromVB(includeModels, Nothing)
		excludeModels = DBLikePatternFromVB(excludeModels, Nothing)
		includeTests = DBLikePatternFromVB(includeTests, Nothing)
		excludeTests = DBLikePatternFromVB(excludeTests, Nothing)

		Dim sql As String
		sql = "SELECT " & fields & " FROM (((((Models " & _
			  "INNER JOIN ModelSpecsJoin ON Models.ModelID = ModelSpecsJoin.ModelID)" &
			  " INNER JOIN Specifications ON ModelSpecsJoin.SpecsID = Specifications.SpecsID) " &
			  " INNER JOIN Tests ON Specifications.TestID = Tests.TestID) " &
			  "INNER JOIN TestGroup ON Tests.GroupID = TestGroup.GroupID)" &
			  " LEFT JOIN TestSetupJoin ON Tests.TestID = TestSetupJoin.TestID) " &
			  " LEFT JOIN TestSetup ON TestSetupJoin.SetupID = TestSetup.SetupID" &
			  " WHERE " & station.ToString & "Test=" & DBBool(True, Nothing)
		' Lets build the filters....
		If includeModels.Trim.Length > 0 Then
			sql = sql & " AND " & BatchLikeList("ModelDescription", includeModels)
		End If
		If excludeModels.Trim.Length > 0 Then
			' NOT over the OR group excludes a row that matches any one of the exclude patterns.
			sql = sql & " AND NOT " & BatchLikeList("ModelDescription", excludeModels)
		End If
		If includeTests.Trim.Length > 0 Then
			sql = sql & " AND " & BatchLikeList("TestDescription", includeTests)
		End If
		If excludeTests.Trim.Length > 0 Then
			sql = sql & " AND NOT " & BatchLikeList("TestDescription", excludeTests)
		End If
		' The ordering column is built from the station name; for example, StationType.Service
		' orders by ServiceSequence.
		sql = sql & " ORDER BY " & station.ToString & "Sequence"
		Return QueryDB(table, sql, True, CommandBehavior.Default) ' execute the query
	End Function
	' Helper function to build a sql likepattern list.
	Private Function BatchLikeList(ByVal field As String, ByVal pattern As String) As String
		Dim likePattern As String = pattern
		Dim sqlstring As String
		Dim patterns() As String = likePattern.Split(New [Char]() {","c})
		Dim indx As Integer
		sqlstring = "("
		For indx = 0 To patterns.Length - 1
			sqlstring = sqlstring & field & " LIKE '" & SqlText(patterns(indx)) & "' OR "
		Next
		' Drops the final " OR " (4 characters). Split always yields at least one element, so
		' there is always a clause to cut from. Patterns are not trimmed, so "A%, B%" searches for
		' " B%" with its leading space, and a comma cannot be part of a pattern. Example: field
		' ModelDescription with "A%,B%" gives "(ModelDescription LIKE 'A%' OR ModelDescription
		' LIKE 'B%')".
		sqlstring = sqlstring.Substring(0, sqlstring.Length - 4)
		sqlstring = sqlstring & ")"
		Return sqlstring
	End Function

	' Helper function to quote a text value for use inside a SQL string literal.
	Private Shared Function SqlText(ByVal value As String) As String
		' Doubling single quotes keeps a value inside its SQL literal, so "O'Brien" becomes
		' "O''Brien". Only quotes are handled; LIKE wildcards and all other characters pass
		' through unchanged.
		Return Replace(value, "'", "''")
	End Function


	''' <summary>
	''' Get all of the test points associated with the specified test ID
	''' </summary>
	''' <param name="table">Table to store the results. Will be empty if no test points.</param>
	''' <param name="testID">The test ID of the test for which we want test point data</param>
	''' <param name="model">The product model for which the uncertainty is retrieved</param>
	''' <returns>True on success. False otherwise; use GetLastError method for more info.</returns>
	Public Function GetTestPointsByModelID(ByRef table As DataTable, ByVal testID As Long, ByVal model As String) As Boolean
		Dim fields As String = ""
		' This uses the same five Parameter columns as GetTestPoints, so both bounds must stay in
		' step with the TestPoints columns.
		For i As Integer = 1 To 5 ' size needs adjusting for test point parameters
			fields = fields & "Parameter" & i & ",Parameter" & i & "Unit,"
		Next i
		fields = fields & "StringParameter,StringParameterDescription,TestPointSequence,TestPoints.SetID AS SetID,TestPointID,Reported,IsCurrent, TestValue As Uncertainty"

		' The model's Uncertainty attribute rows for this test are matched to points by
		' TestPointSequence = Strength. A point without such a row gets a null Uncertainty, and
		' two rows with the same Strength repeat the point.
		Dim sql As String = "SELECT " & fields & " FROM (TestPoints INNER JOIN TestPointSet ON TestPoints.SetID=TestPointSet.SetID)" &
							" Left join (SELECT TestAttributes.* FROM TestAttributes Inner Join Models ON Models.ModelID = TestAttributes.ModelID WHERE TestKey = 'Uncertainty' AND Models.ModelDescription='" & SqlText(model) & "' AND TestID=" & testID & " ) As Uncertainty" &
							" ON TestPoints.TestPointSequence = Uncertainty.Strength " &
							" WHERE TestPointSet.TestID=" & testID & " AND IsCurrent=" & DBBool(True, Nothing) & " ORDER BY TestPoints.TestPointSequence"
		SendUpdate("Querying 'TestPoints' table...")
		Return QueryDB(table, sql, True, CommandBehavior.Default)
	End Function
	''' <summary>
	''' Gets all test points and the extensions
	''' </summary>
	''' <param name="table">Table to place the results into.</param>
	''' <param name="testID">The test ID to query for</param>
	Public Function GetTestPointsAndExtensionsByTestID(ByRef table As DataTable, ByVal testID As Long) As Boolean
		' The query starts from TestPointSet with LEFT JOINs, so a set with no points still gives
		' one row with null point columns. Unlike GetTestPoints there is no IsCurrent filter, so
		' points that are not current are included.
		Dim sql As String = "select * FROM ((" &
				"( TestPointSet LEFT JOIN TestPoints ON TestPoints.SetID=TestPointSet.SetID)" & _
				" LEFT JOIN TestPointSetExtension ON TestPointSetExtension.SetID=TestPointSet.SetID)" & _
				" LEFT JOIN TestPointsExtension on TestPointsExtension.TestPointID=TestPoints.TestPointID) " & _
				" WHERE TestPointSet.TestID=" & testID & " ORDER BY TestPoints.TestPointSequence"
		SendUpdate("Querying 'TestPoints' table...")
		Return QueryDB(table, sql, True, CommandBehavior.Default)
	End Function
	''' <summary>
	''' Gets the tests using the specified equipment
	''' </summary>
	''' <param name="table">Table to place the results into.</param>
	''' <param name="productModel">The model number of the product</param>
	''' <param name="station">The station to query for</param>
	''' <param name="productOptions">Product options to filter</param>
	Public Function GetTestsUsingEquipment(ByRef table As DataTable, ByVal productModel As String, ByVal station As StationType, Optional ByVal productOptions As String = "") As Boolean
		' Equipment<>'' drops tests whose Equipment is empty or null.
		Dim sql As String = "SELECT Test,Measurement,GroupDescription,Equipment, OptionCode FROM ((Tests " & _
							"INNER JOIN (TestSetupJoin INNER JOIN TestSetup ON TestSetupJoin.SetupID=TestSetup.SetupID) ON Tests.TestID=TestSetupJoin.TestID) " & _
							"INNER JOIN TestGroup ON Tests.GroupID=TestGroup.GroupID) INNER JOIN (Specifications INNER JOIN (ModelSpecsJoin INNER JOIN " & _
							"Models ON Models.ModelID=ModelSpecsJoin.ModelID) ON ModelSpecsJoin.SpecsID=Specifications.SpecsID) ON Specifications.TestID=Tests.TestID " & _
							"WHERE Models.ModelDescription='" & SqlText(productModel) & "' AND " & station.ToString & "Test=" & DBBool(True, Nothing) & " AND Equipment<>'' " & _
							"ORDER BY " & station.ToString & "Sequence"
		' The Service query aliases its group and option columns to GroupDescription and
		' OptionCode. Callers and the option filter below then see the same column names for every
		' station.
		If station = StationType.Service Then
			sql = "SELECT Test,Measurement,ServiceGroupDescription as GroupDescription,Equipment, ServiceOptionCode as OptionCode FROM ((Tests " & _
				  "INNER JOIN (TestSetupJoin INNER JOIN TestSetup ON TestSetupJoin.SetupID=TestSetup.SetupID) ON Tests.TestID=TestSetupJoin.TestID) " & _
				  "INNER JOIN ServiceTestGroup ON Tests.ServiceGroupID=ServiceTestGroup.ServiceGroupID) INNER JOIN (Specifications INNER JOIN (ModelSpecsJoin INNER JOIN " & _
				  "Models ON Models.ModelID=ModelSpecsJoin.ModelID) ON ModelSpecsJoin.SpecsID=Specifications.SpecsID) ON Specifications.TestID=Tests.TestID " & _
				  "WHERE Models.ModelDescription='" & SqlText(productModel) & "' AND " & station.ToString & "Test=" & DBBool(True, Nothing) & " AND Equipment<>'' " & _
				  "ORDER BY " & station.ToString & "Sequence"
		End If
		SendUpdate("Querying for tests with equipment")
		Dim tempTable As New DataTable
		' On failure, table is left as the caller passed it.
		If Not QueryDB(tempTable, sql, True, CommandBehavior.Default) Then Return False 'query failed for some reason.
		' "NONE", in any case and with surrounding spaces, becomes "0" before filtering.
		' productOptions must not be Nothing, because ToUpper is called on it.
		If productOptions.ToUpper.Trim = "NONE" Then productOptions = "0"
		' With no options, the query table itself is handed back through the ByRef parameter.
		If productOptions = "" Then
			table = tempTable
		Else
			FilterDataBasedOnOptionCode(tempTable, table, productOptions, "OptionCode")
		End If
		Return True
	End Function

	Public Function GetTestSetupFromSetupID(ByRef table As DataTable, ByVal setupID As Long) As Boolean
		Dim sql As String = "SELECT * FROM TestSetup WHERE SetupID=" & setupID
		If Not QueryDB(table, sql, True, CommandBehavior.Default) Then Return False
		' An unknown SetupID gives zero rows and fails just like a query error; more than one row
		' fails too.
		If table.Rows.Count <> 1 Then Return False
		Return True
	End Function

	Public Function GetTestTime(ByRef table As DataTable, Optional ByVal filter As String = "") As Boolean

		' The filter lands after the DateRevised subquery and before GROUP BY, so it must be a
		' bare row condition, not an aggregate one.
		If Not String.IsNullOrEmpty(filter) Then filter = "AND " & filter
		' Measurements are reached through ModelSpecsJoin, and a spec can be joined to more than
		' one model. The ModelSpecsJoin.ModelID = Products.ModelID condition keeps each
		' measurement under its own product's model only. Product status and MoreTesting are fixed
		' literals here, so callers cannot choose another status. Only the latest revision per
		' spec and product is averaged, and Sample counts the rows that remain. ProductionSequence
		' is grouped on so it can be ordered by, so two sequences sharing the same descriptions
		' give separate rows.
		Dim sql As String = "SELECT Models.ModelDescription, " & _
				"TestGroup.GroupDescription, " & _
				"Tests.TestDescription, " & _
				"Tests.MeasurementDescription, " & _
				"AVG(Measurements.TestTime) as 'TestTime', " & _
				"COUNT(SerialNumber) as 'Sample' " & _
				"FROM Tests " & _
				"INNER JOIN Specifications ON Tests.TestID = Specifications.TestID " & _
				"INNER JOIN TestGroup ON Tests.GroupID = TestGroup.GroupID " & _
				"INNER JOIN ModelSpecsJoin ON Specifications.SpecsID = ModelSpecsJoin.SpecsID " & _
				"INNER JOIN Models ON ModelSpecsJoin.ModelID = Models.ModelID " & _
				"INNER JOIN Measurements ON ModelSpecsJoin.SpecsID = Measurements.SpecsID " & _
				"INNER JOIN Products ON Measurements.ProductID = Products.ProductID " & _
				"INNER JOIN Manufacturing ON Products.ProductID = Manufacturing.ProductID " & _
				"WHERE(ModelSpecsJoin.ModelID = Products.ModelID) And Products.ProductStatus = 4 " & _
				"AND Measurements.MoreTesting = 0 " & _
				"AND DateRevised = (Select MAX(DateRevised) FROM Measurements A " & _
				"WHERE A.SpecsID = ModelSpecsJoin.SpecsID AND A.ProductID = Products.ProductID) " & filter & " " & _
				"GROUP BY ModelDescription, " & _
				"GroupDescription, " & _
				"TestDescription, " & _
				"MeasurementDescription, " & _
				"ProductionSequence " & _
				"ORDER BY ProductionSequence"

		SendUpdate("Querying test time information...")
		Return QueryDB(table, sql, True, CommandBehavior.Default)

	End Function

#End Region

#End Region

End Class
