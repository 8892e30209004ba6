Option Explicit On
Option Infer On

Imports System.Data.OleDb
Imports MSScriptControl
Imports Rendalor.DatabaseLibrary.Transaction.TransactionException
Imports Rendalor.DatabaseLibrary.Transaction.TransactionState
Imports Rendalor.DatabaseLibrary.Transaction.OpenDBFailedException
Imports DL = Rendalor.DatabaseLibrary.LogicLayer
Imports Rendalor.DatabaseLibrary.Exceptions

''' <summary>
''' Main access class for the Frontline Test System library. This class is used to connect and retrieve/store data
''' </summary>
''' <remarks>This class must be used to get/write data to the Frontline Test System data server. All other access files are private</remarks>
Partial Public Class Adapter

#Region "Fixture Yield Info"

    ''' <summary>Retrieves yield data for the first run or the last run measurements depending on the run number parameter.</summary>
    ''' <param name="table">Datatable to fill</param>
    ''' <param name="runNumber">Specifies 1 for the 1st run measurement and 2 for the last run measurement</param>
    ''' <param name="isGroupedByModel">Indicates if the query must be grouped by ModelID</param>
    ''' <returns>True if successful, otherwise false</returns>
    Public Function GetYieldData(ByRef table As DataTable, ByVal runNumber As Integer, ByVal isGroupedByModel As Boolean, Optional ByVal filter As String = "") As Boolean

        Dim earliestDateStr As String = String.Empty
        If runNumber = 1 Then
            earliestDateStr = _
                " AND DateRevised = (Select MIN(DateRevised) FROM Measurements A WHERE A.SpecsID = ModelSpecsJoin.SpecsID " & _
                " AND A.MoreTesting = 0 " & _
                " AND A.ProductID = Products.ProductID) "
        ElseIf runNumber = 2 Then
            earliestDateStr = _
                " AND DateRevised = (Select MAX(DateRevised) FROM Measurements A WHERE A.SpecsID = ModelSpecsJoin.SpecsID " & _
                " AND A.MoreTesting = 0 " & _
                " AND A.ProductID = Products.ProductID) "
        End If

        Dim groupByStr As String = String.Empty
        Dim desStr As String = String.Empty
        Dim orderByStr As String = String.Empty
        If (isGroupedByModel) Then
            groupByStr = "ModelDescription, GroupDescription, TestDescription, MeasurementDescription, " & _
                "SUM(Passed*1) AS 'Passed', COUNT(SerialNumber) AS 'Sample' "
            desStr = "ModelDescription, GroupDescription, TestDescription, MeasurementDescription, ProductionSequence "
            orderByStr = "ModelDescription, ProductionSequence"
        Else
            groupByStr = "GroupDescription, TestDescription, MeasurementDescription, " & _
                "SUM(Passed*1) AS 'Passed', COUNT(SerialNumber) AS 'Sample' "
            desStr = "GroupDescription, TestDescription, MeasurementDescription "
            orderByStr = desStr
        End If

        If (Not String.IsNullOrEmpty(filter)) Then
            filter = "AND " & filter
        End If

        Dim cmdStr As String = "SELECT " & groupByStr & _
            "FROM (" & _
                "SELECT Models.ModelDescription, TestGroup.GroupDescription, Tests.TestDescription,  Tests.MeasurementDescription, ProductionSequence, " & _
                "Products.SerialNumber, Measurements.DateRevised, Measurements.Passed  FROM Tests " & _
                "INNER JOIN Specifications ON Tests.TestID = Specifications.TestID " & _
                " INNER JOIN TestGroup ON Tests.GroupID = TestGroup.GroupID " & _
                " INNER JOIN ModelSpecsJoin ON Specifications.SpecsID = ModelSpecsJoin.SpecsID " & _
                " INNER JOIN Models ON ModelSpecsJoin.ModelID = Models.ModelID " & _
                " INNER JOIN Measurements ON ModelSpecsJoin.SpecsID = Measurements.SpecsID " & _
                " INNER JOIN Products ON Measurements.ProductID = Products.ProductID " & _
                " INNER JOIN Manufacturing ON Products.ProductID = Manufacturing.ProductID " & _
                " INNER JOIN SessionDetail ON Measurements.SessionID = SessionDetail.SessionID " & _
                " INNER JOIN StationList ON SessionDetail.StationID = StationList.StationID " & _
                " INNER JOIN FirmwareDetail ON SessionDetail.FirmwareID = FirmwareDetail.FirmwareID " & _
                " WHERE(ModelSpecsJoin.ModelID = Products.ModelID) " & earliestDateStr & filter & _
            ") B GROUP BY " & desStr & "ORDER BY " & orderByStr

        SendUpdate("Querying FPY data...")
        Return QueryDB(table, cmdStr, True, CommandBehavior.Default)
    End Function

#End Region

#Region "Report Info"
    Public Function GetReportsFileName(ByRef table As DataTable, ByVal modelDescription As String) As Boolean
        Dim cmdStr As String = "SELECT * FROM Reports INNER JOIN Models ON Reports.ReportID=Models.ReportID " & _
            "WHERE Models.ModelDescription='" & Replace(modelDescription, "'", "''") & "'"

        SendUpdate("Querying 'Reports' table...")
        Return QueryDB(table, cmdStr, True, CommandBehavior.Default)
    End Function
#End Region

#Region "TestLibraries Info"
    Public Function GetTestLibraryName(ByRef table As DataTable, ByVal modelDescription As String) As Boolean
        Dim cmdStr As String = "SELECT * FROM TestLibraries INNER JOIN Models ON TestLibraries.TestLibraryID=Models.TestLibraryID " & _
            "WHERE Models.ModelDescription='" & Replace(modelDescription, "'", "''") & "'"

        SendUpdate("Querying 'TestLibraries' table...")
        Return QueryDB(table, cmdStr, True, CommandBehavior.Default)
    End Function

#End Region

#Region "Model Info"

    ''' <summary>Retrieves Models record matching the model description. Wildcards are allowed.</summary>
    ''' <param name="table">Datatable to fill</param>
    ''' <param name="modelDescription">Model description to find matching results. Wildcards<para>
    ''' | Char | Meaning                   |</para><para>
    ''' |   %  | Wildcard (zero-or-more)   |</para><para>
    ''' |   _  | Wildcard (1-char )        |</para><para>
    ''' |   []  | Selection for single char |</para><para>
    ''' |   [^] | Negation for sing char    |</para></param>
    ''' <returns>True if successful, otherwise false</returns>
    Public Function GetModelInfo(ByRef table As DataTable, ByVal modelDescription As String) As Boolean
        Dim cmdStr As String = "SELECT * FROM Models WHERE Models.ModelDescription LIKE '" & Replace(modelDescription, "'", "''") & "'"

        SendUpdate("Querying 'Models' table...")
        Return QueryDB(table, cmdStr, True, CommandBehavior.Default)
    End Function

    ''' <summary>Retrieves Models record matching the Model ID.</summary>
    ''' <param name="table">Datatable to fill</param>
    ''' <param name="modelID">Model ID to match</param>
    ''' <returns>True if successful, otherwise false</returns>
    Public Function GetModelInfo(ByRef table As DataTable, ByVal modelID As Long) As Boolean
        Dim cmdStr As String = "SELECT * FROM Models WHERE Models.ModelID = " & modelID.ToString

        SendUpdate("Querying 'Models' table...")
        Return QueryDB(table, cmdStr, True, CommandBehavior.Default)
    End Function

    ''' <summary>Retrieves Models records with model descriptions containing "EQP_*"</summary>
    ''' <param name="table">Datatable to fill</param>
    ''' <returns>True if successful, otherwise false</returns>
    Public Function GetStationAssetVerificationModels(ByRef table As DataTable) As Boolean
        Dim cmdStr = "SELECT * FROM Models"
        SendUpdate("Querying 'Models' table...")
        Dim dt As DataTable
        If Not QueryDB(dt, cmdStr, True, CommandBehavior.Default) Then
            Return False
        End If

        Dim rows() As DataRow = dt.Select("ModelDescription like 'EQP_*'")

        table = New DataTable()
        table = dt.Clone()

        For Each dr As DataRow In rows
            table.Rows.Add(dr.ItemArray)
        Next

        Return True
    End Function
#End Region

#Region "SpecificationInfo"

    ''' <summary>Retrieves Specification and Tests record that match the given SpecsID </summary>
    ''' <param name="table">Datatable to fill</param>
    ''' <param name="specsID">SpecsID used to retrieve records</param>
    ''' <returns>True if successful, otherwise false</returns>
    Public Function GetTestSpecInfo(ByRef table As DataTable, ByVal specsID As Long) As Boolean
        Dim cmdStr As String = "SELECT * FROM Specifications INNER JOIN Tests ON Specifications.TestID=Tests.TestID " & _
            "WHERE Specifications.SpecsID = " & specsID.ToString

        SendUpdate("Querying 'Models' table...")
        Return QueryDB(table, cmdStr, True, CommandBehavior.Default)

    End Function

    ''' <summary>Retrieves Tests record that match the given TestID </summary>
    ''' <param name="table">Datatable to fill</param>
    ''' <param name="testID">TestID used to retrieve record</param>
    ''' <returns>True if successful, otherwise false</returns>
    Public Function GetTestInfo(ByRef table As DataTable, ByVal testID As Long) As Boolean
        Dim cmdStr As String = "SELECT * FROM  Tests " & _
            " WHERE Tests.TestID = " & testID.ToString

        SendUpdate("Querying 'Tests' table...")
        Return QueryDB(table, cmdStr, True, CommandBehavior.Default)

    End Function

#End Region

#Region "Test Attributes"
    Public Function GetTestAttributesInfo(ByRef table As DataTable, ByVal modelID As Long, ByVal testID As Long, _
                                           ByVal testKey As String) As Boolean
        Dim cmdStr As String = "SELECT * FROM  Tests INNER JOIN (SELECT * from TestAttributes WHERE TestKey='" & _
                               Replace(testKey, "'", "''") & "' AND ModelID=" & modelID.ToString() & _
                               ") AS TA ON Tests.TestID=TA.TestID INNER JOIN Models ON Models.ModelID=TA.ModelID"
        If testKey.Equals("ExtReportID") Then
            'left join with extendedReportDetail
            cmdStr &= " LEFT JOIN ExtReportDetail ON TA.TestValue=ExtReportDetail.ExtReportID "
        End If

        cmdStr &= " WHERE Tests.TestID = " & testID.ToString & _
                  " AND Models.ModelID = " & modelID.ToString
        SendUpdate("Querying 'TestAttributes' table...")
        Return QueryDB(table, cmdStr, True, CommandBehavior.Default)
    End Function

#End Region

#Region "Dashboard Info"

    ''' <summary>Retrieves measurement results matching a set of TestGroup, Test, Measurement, Model, Date From and To values</summary>
    ''' <param name="table">Datatable to fill</param>
    ''' <param name="modelDescription">ModelDescription for results</param>
    ''' <param name="testDescription">TestDescription for results</param>
    ''' <param name="measurementDescription">MeasurementDescription for results</param>
    ''' <param name="groupDescription_1">GroupDescription for results of the 1st TestGroup</param>
    ''' <param name="groupDescription_2">GroupDescription for results of the 2nd TestGroup</param>
    ''' <param name="dateFrom">DateRevised to include in the results</param>
    ''' <param name="dateTo">DateRevised to include in the results</param>
    ''' <returns>True if successful, otherwise false</returns>
    Public Function GetMeasurementResultwSameSN(ByRef table As DataTable, ByVal modelDescription As String, ByVal testDescription As String, ByVal measurementDescription As String, ByVal groupDescription_1 As String, ByVal groupDescription_2 As String, ByVal dateFrom As String, ByVal dateTo As String) As Boolean

        Dim cmdStr As String = "SELECT " & _
        " A.SerialNumber, A.TestDescription, A.MeasurementDescription, A.GroupDescription as Group1, " & _
        "A.Result*1 as Result1, A.ResultLocation as ResultLocation1, " & _
        "B.GroupDescription as Group2, B.Result*1 as Result2, B.ResultLocation as ResultLocation2, " & _
        "A.TestTime as TestTime1, B.TestTime as TestTime2 " & _
        "FROM (SELECT distinct GroupDescription, TestDescription, MeasurementDescription, " & _
        "SerialNumber,  Result, ResultDescription, ResultLocation, TestTime " & _
        "FROM Measurements " & _
        "INNER JOIN Products on Products.ProductID = Measurements.ProductID " & _
        "INNER JOIN Models on Products.ModelID = Models.ModelID " & _
        "INNER JOIN ModelSpecsJoin on ModelSpecsJoin.ModelID = Models.ModelID " & _
        "INNER JOIN Specifications on Specifications.SpecsID = ModelSpecsJoin.SpecsID " & _
        "AND Measurements.SpecsID = Specifications.SpecsID " & _
        "INNER JOIN Tests on Tests.TestID =  Specifications.TestID " & _
        "INNER JOIN TestGroup on TestGroup.GroupID = Tests.GroupID " & _
        "WHERE ModelDescription = '" & Replace(modelDescription, "'", "''") & "' AND TestDescription = '" & Replace(testDescription, "'", "''") & "' " & _
        "AND MeasurementDescription = '" & Replace(measurementDescription, "'", "''") & "' " & _
        "AND GroupDescription = '" & Replace(groupDescription_1, "'", "''") & "' AND DateRevised >= '" & Replace(dateFrom, "'", "''") & "' AND DateRevised <= '" & _
        Replace(dateTo, "'", "''") & "'" & "AND Passed = '1') A " & _
        "INNER JOIN " & _
        "(SELECT distinct GroupDescription, TestDescription, MeasurementDescription, " & _
        "SerialNumber,  Result, ResultDescription, ResultLocation, TestTime " & _
        "FROM Measurements " & _
        "INNER JOIN products on Products.ProductID = Measurements.ProductID " & _
        "INNER JOIN Models on Products.ModelID = Models.ModelID " & _
        "INNER JOIN ModelSpecsJoin on ModelSpecsJoin.ModelID = Models.ModelID " & _
        "INNER JOIN Specifications on Specifications.SpecsID = ModelSpecsJoin.SpecsID " & _
        "AND Measurements.SpecsID = Specifications.SpecsID " & _
        "INNER JOIN Tests on Tests.TestID =  Specifications.TestID " & _
        "INNER JOIN TestGroup on TestGroup.GroupID = Tests.GroupID " & _
        "WHERE ModelDescription = '" & Replace(modelDescription, "'", "''") & "' AND TestDescription = '" & Replace(testDescription, "'", "''") & "' " & _
        "AND MeasurementDescription = '" & Replace(measurementDescription, "'", "''") & "' " & _
        "AND GroupDescription = '" & Replace(groupDescription_2, "'", "''") & "' AND DateRevised >= '" & Replace(dateFrom, "'", "''") & "' AND DateRevised <= '" & _
        Replace(dateTo, "'", "''") & "'" & "AND Passed = '1') B " & _
        "on A.SerialNumber = B.SerialNumber"

        SendUpdate("Querying measurement results FROM two TestGroups for the same S/N...")
        Return QueryDB(table, cmdStr, True, CommandBehavior.Default)
    End Function

    ''' <summary>Retrieves measurement results matching a result filter where clause. Use the fields variable to restrict fields to select.</summary>
    ''' <param name="table">Datatable to fill</param>
    ''' <param name="resultFilter">An SQL where clause to filter measurement results (the SQL 'WHERE' keyword should not be input into this variable)</param>
    ''' <param name="fields">Indicate SQL query fields to be retrieved from the adapter</param>
    ''' <returns>True if successful, otherwise false</returns>
    Public Function GetMeasurementResultwfilter(ByRef table As DataTable, Optional ByVal resultFilter As String = "", Optional ByVal fields As String = " * ") As Boolean
        Dim cmdStr As String = "SELECT " & fields & "FROM Measurements " & _
        "INNER JOIN Products on Products.ProductID = Measurements.ProductID " & _
        "INNER JOIN Models on Products.ModelID = Models.ModelID " & _
        "INNER JOIN ModelSpecsJoin on ModelSpecsJoin.ModelID = Models.ModelID " & _
        "INNER JOIN Specifications on Specifications.SpecsID = ModelSpecsJoin.SpecsID " & _
        "AND Measurements.SpecsID = Specifications.SpecsID " & _
        "INNER JOIN Tests on Tests.TestID =  Specifications.TestID " & _
        "INNER JOIN TestGroup on TestGroup.GroupID = Tests.GroupID " & _
        If(String.IsNullOrEmpty(resultFilter), "", "WHERE " & resultFilter)

        SendUpdate("Querying measurement results ...")
        Return QueryDB(table, cmdStr, True, CommandBehavior.Default)
    End Function

#End Region

#Region "Correlation Tests"


    Public Function GetCorrelationTestList(ByRef table As DataTable, ByVal modelDescription As String) As Boolean
        Dim cmdStr As String = "SELECT GroupDescription, testdescription, measurementdescription, " & _
        "(TestDescription + MeasurementDescription) as Test_Measurement FROM tests " & _
        "INNER JOIN Specifications " & _
        "on tests.TestID = Specifications.TestID " & _
        "INNER JOIN ModelSpecsJoin on Specifications.SpecsID =  ModelSpecsJoin.SpecsID " & _
        "INNER JOIN Models on ModelSpecsJoin.ModelID = Models.ModelID " & _
        "INNER JOIN TestGroup on TestGroup.GroupID = Tests.GroupID  " & _
        "WHERE ModelDescription = '" & Replace(modelDescription, "'", "''") & "'" & _
        "AND ProductionTest = '1'" & _
        "ORDER BY Test_Measurement, GroupDescription"

        SendUpdate("Querying correlation-qualify test list...")
        Return QueryDB(table, cmdStr, True, CommandBehavior.Default)
    End Function

#End Region


#Region "Measurement AddEntry"
    ''' <summary>Adds measurements to database. If a database error occurs continues to save to backup adapter if it exists. NOTE: This function must be used under special circumstances (such as adding a provisioned database to a backup server) Consider using AddMeasurement instead</summary>
    ''' <param name="measurements">Measurements table</param>
    ''' <param name="products">Products table needed when data is being saved to a backup database as per system configuration</param>
    ''' <returns>True if successful, otherwise false</returns>
    Public Function AddMeasurements(ByVal measurements As DataTable, ByVal products As DataTable) As Boolean
        If measurements Is Nothing Then
            SendError("Null parameter: Provide a valid table with the 'Measurements' table schema")
            Return False
        End If

        If measurements.Columns.Count > 0 Then
            If measurements.Rows.Count = 0 Then
                ' No rows to save
                Return True
            End If
        Else
            SendError("Columns cannot be zero")
            Return False
        End If

        Dim noConcurrent As Boolean = True
        Dim retval As Boolean
        Dim totalNewMeasurements As Integer

        SendUpdate("Saving data to 'Measurements' table...")

        If (transactionCount = 0) Then
            Try


                retval = SyncMeasurement(measurements, trans, totalNewMeasurements)

                If retval = False Then Return False
            Catch ex As Transaction.OpenDBFailedException
                noConcurrent = False
            Catch oEx As Transaction.TransactionException
                SendError(oEx.TransactionString & vbCrLf & oEx.ToString())
                Return False
            Catch ex As Exception
                SendError(ex.ToString())
                Return False
            End Try

        Else
            noConcurrent = False
        End If

        If (noConcurrent) Then
            If (BackupMode) Then
                RaiseEvent DatabaseReconnected()
            End If
        Else
            If Not (BackupMode) Then
                'Raise Disconnected Event
                RaiseEvent DatabaseDisconnected()
            End If
            If backupTrans Is Nothing Then
                SendError("Backup not available to save measurement results")
                Return False
            End If
            transactionCount = 1

            If AddProducts(products) = False Then Return False

            If CorrectProductIDOfTable(products, measurements) = False Then Return False

            Try
                retval = SyncMeasurement(measurements, backupTrans, totalNewMeasurements)
                If retval = False Then Return False
            Catch oEx As Transaction.TransactionException
                SendError(oEx.TransactionString & vbCrLf & oEx.ToString())
                Return False
            Catch ex As Exception
                SendError(ex.ToString())
                Return False
            End Try
            BackupMode = True
        End If
        SendUpdate("Saved " & CStr(totalNewMeasurements) & " record(s) [" & (measurements.Rows.Count - totalNewMeasurements) & " not saved]")

        Return True
    End Function

    ''' <summary>Adds a single measurement to database and corresponding test point results. Frontline specific function that ensures 'MeasurementID', 'ResultEndDate', 'ResultLocation' is retrieved automatically for the test point results table.</summary>
    ''' <param name="measurement">Measurement row</param>
    ''' <param name="testpointResults">TestPointResults table</param>
    ''' <param name="products">Products table needed when data is being saved to a backup database as per system configuration</param>
    ''' <param name="station">Station record to select corresponding 'ResultLocation' row</param>
    ''' <returns>True if successful, otherwise false</returns>
    Public Function AddMeasurement(ByVal measurement As DataTable, ByVal testpointResults As DataTable, ByVal products As DataTable, ByVal station As StationType) As Boolean
        'Initialize variables
        Dim groupDescription As String
        Dim testDescription As String
        Dim testID As Long
        Dim productionType As ProductStatus
        Dim measurementTable As DataTable
        Dim noConcurrent As Boolean = True

        If (measurement Is Nothing) Or (testpointResults Is Nothing) Then
            SendError("Null parameter: Provide a valid table with 'Measurements' and 'TestPointResults' table schema")
            Return False
        End If

        If measurement.Columns.Count > 0 Then
            If measurement.Rows.Count = 0 Then
                'No rows to save
                Return True
            End If
        Else
            SendError("Columns cannot be zero")
            Return False
        End If

        If measurement.Rows.Count > 1 Then
            SendError("Multiple measurements cannot be saved when test point results are provided")
            Return False
        End If

        If AddMeasurements(measurement, products) = False Then Return False
        If testpointResults.Columns.Count > 0 Then
            If testpointResults.Rows.Count = 0 Then
                Return True
            End If
        Else
            SendError("Given 'TestPointResults' table does not have columns")
            Return False
        End If


        'Get measurement params
        groupDescription = ""
        testDescription = ""
        If GetMeasurementParams(measurement, groupDescription, testDescription, testID, productionType) = False Then
            Return False
        End If

        'Get latest measurement result 
        measurementTable = New DataTable
        If GetMeasurementResultLatest(measurementTable, groupDescription, testDescription, station, _
                                "MeasurementID", testID, productionType) = False Then
            SendError("Failed to get latest production measurement result for TestID(" & testID & ")")
            Return False
        End If

        If measurementTable.Rows.Count = 0 Then
            SendError("Measurement result for '" & groupDescription & "','" & testDescription & _
                      "' and TestID(" & testID & ") was not found")
            Return False
        ElseIf measurementTable.Rows.Count > 1 Then
            'Duplicate entries - error out!!
            SendError("Duplicate measurement results found for TestID(" & testID & ")")
            Return False
        End If

        For Each row As DataRow In testpointResults.Rows()
            row("MeasurementID") = measurementTable.Rows(0).Item("MeasurementID")
        Next

        noConcurrent = True
        Dim retval As Boolean

        SendUpdate("Saving data to 'TestPointResults' table...")

        If (transactionCount = 0) Then
            Try


                retval = SyncTestPointResults(testpointResults, trans)

                If retval = False Then Return False
            Catch ex As Transaction.OpenDBFailedException
                noConcurrent = False
            Catch oEx As Transaction.TransactionException
                SendError(oEx.TransactionString & vbCrLf & oEx.ToString())
                Return False
            Catch ex As Exception
                SendError(ex.ToString())
                Return False
            End Try

        Else
            noConcurrent = False
        End If


        If (noConcurrent) Then
            If (BackupMode) Then
                RaiseEvent DatabaseReconnected()
            End If
        Else
            If Not (BackupMode) Then
                'Raise Disconnected Event
                RaiseEvent DatabaseDisconnected()
            End If
            If backupTrans Is Nothing Then
                SendError("Backup not available to save test point results")
                Return False
            End If
            Try
                retval = SyncTestPointResults(testpointResults, backupTrans)
                If retval = False Then Return False
            Catch oEx As Transaction.TransactionException
                SendError(oEx.TransactionString & vbCrLf & oEx.ToString())
                Return False
            Catch ex As Exception
                SendError(ex.ToString())
                Return False
            End Try
            BackupMode = True
        End If

        SendUpdate("Saved test point results")

        Return True
    End Function

    ''' <summary>Given a productID, get the components that are attached to the system.</summary>
    ''' <param name="productID">Specifies the ProductID FROM which to retrieve reported parts</param>
    ''' <param name="components">DataTable wherein the components will be added. If components are not found, then the DataTable returned will still have a column name, but will have no rows</param>
    Public Sub GetReportedComponentsForProduct(ByVal productID As Long, ByRef components As DataTable, ByVal station As StationType)
        components = New DataTable
        Dim measurements As New DataTable
        Dim components_Rows() As DataRow

        GetMeasurementResultLatestForProduct(measurements, productID, station, "Test, Measurement, GroupDescription, Measurements.*", 0L)
        components_Rows = measurements.Select("Test='Op99PartsConfiguration'")
        If components_Rows.Length > 1 Then
            Throw New Exception("Faild to find unique test result for Op99PartsConfiguration test.")
        ElseIf components_Rows.Length = 1 Then

            Dim partPositions As String() = Split(CStr(components_Rows(0).Item("ResultLocationDescription")), ",")
            Dim allComponents As String() = Split(CStr(components_Rows(0).Item("ResultDescription")), "|")
            'Creating a consecutive datatable for the allComponents
            For IndexRow As Integer = 0 To allComponents.Length - 1

                components.Rows.Add(components.NewRow())
                Dim separatePos() As String = Split(allComponents(IndexRow), "~")
                For IndexPos As Integer = 0 To separatePos.Length - 1

                    If IndexRow = 0 Then
                        components.Columns.Add(New DataColumn(partPositions(IndexPos), GetType(String)))
                    End If
                    components.Rows(IndexRow).Item(IndexPos) = separatePos(IndexPos)
                Next
            Next

        End If

    End Sub


    ''' <summary>Copys a test result record to a different product. Requires destination product/serial number to exist in datbase. Useful to filling in test results of SN-changed/swapped units.</summary>
    ''' <param name="srcProductID">The source ProductID</param>
    ''' <param name="srcMeasurementID">The source MeasurementID</param>
    ''' <param name="destProductID">The destination ProductID</param>
    ''' <param name="destSpecID">The destination SpecID</param>
    Public Sub CopyTestResultProductToProduct(ByVal srcProductID As Long, ByVal srcMeasurementID As Long, ByVal destProductID As Long, ByVal destSpecID As Long)

        Dim dt As DataTable
        Dim cmdStr As String

        cmdStr = "SELECT * FROM Measurements WHERE ProductID=" & _
            srcProductID.ToString & " AND MeasurementID=" & srcMeasurementID.ToString
        dt = New DataTable
        trans.QueryRecordFromTable(dt, cmdStr, CommandBehavior.Default)
        If (dt.Rows.Count <> 1) Then
            Throw New Exception("Measurement was not found.")
        End If

        cmdStr = "SELECT * FROM TestPointResults WHERE MeasurementID=" & srcMeasurementID.ToString
        Dim tprDT As New DataTable
        trans.QueryRecordFromTable(tprDT, cmdStr, CommandBehavior.Default)

        cmdStr = "SELECT * FROM MeasurementAssetJoin WHERE MeasurementID=" & srcMeasurementID.ToString
        Dim maDT As New DataTable
        trans.QueryRecordFromTable(maDT, cmdStr, CommandBehavior.Default)

        Dim maxMeasIDDt As New DataTable
        cmdStr = "SELECT MAX(MeasurementID) FROM Measurements"
        trans.QueryRecordFromTable(maxMeasIDDt, cmdStr, CommandBehavior.Default)

        dt.Rows(0)("ProductID") = destProductID
        dt.Rows(0)("SpecsID") = destSpecID
        Dim retval As Integer = 0
        retval = trans.InsertRecordToTable(dt, "Measurements")

        cmdStr = "SELECT * FROM Measurements  WHERE ProductID=" & destProductID.ToString & " AND " + _
                 "SpecsID=" & destSpecID.ToString & " AND MeasurementID > " & _
                  maxMeasIDDt.Rows(0).Item(0).ToString
        Dim measDT As New DataTable
        trans.QueryRecordFromTable(measDT, cmdStr, CommandBehavior.Default)

        Dim destMeasID As Long = CLng(measDT.Rows(0).Item("MeasurementID"))

        If tprDT.Rows.Count > 0 Then
            For Each R As DataRow In tprDT.Rows
                R("MeasurementID") = destMeasID
            Next
            trans.InsertRecordToTable(tprDT, "TestPointResults")
        End If

        If maDT.Rows.Count > 0 Then
            For Each R As DataRow In maDT.Rows
                R("MeasurementID") = destMeasID
            Next
            trans.InsertRecordToTable(maDT, "MeasurementAssetJoin")
        End If

    End Sub

#End Region


End Class
