Option Explicit On
Option Infer Off

Imports System.Data.OleDb
Imports System.ComponentModel
Imports System.Text.RegularExpressions
Imports System.IO

Partial Public Class Adapter

#Region "Helper Functions"

#Region "Data Retrieval"
    Public Function GetMeasurementResultLatestAccreditedOnly(ByRef table As DataTable, ByVal serialNumber As String, ByVal productModel As String, _
                                                    ByVal station As Adapter.StationType, _
                                                    Optional ByVal fields As String = "Measurements.MeasurementID as MeasurementID,Test,Measurement,Result,Passed,Equipment,Assets.*", _
                                                    Optional ByVal testID As Long = 0, _
                                                    Optional ByVal status As ProductStatus = ProductStatus.Production) As Boolean
        Dim strTestFilter As String
        ' Service stations are handed off before any argument check, with fields, testID and
        ' status passed unchanged, so a default fields list from here reaches the service query as
        ' is.
        If station = StationType.Service Then
            Return GetMeasurementResultLatestServiceAccreditedOnly(table, serialNumber, productModel, station, fields, testID, status)
        End If
        ' In Visual Basic a string compared with Nothing equals it when null or empty, so an empty
        ' serial number or model also returns False before any query runs.
        If serialNumber = Nothing Or productModel = Nothing Then Return False
        If String.IsNullOrEmpty(fields) Then
            fields = "Measurements.MeasurementID as MeasurementID,Test,Measurement,Result,Passed,Equipment,Assets.*"
        End If
        ' A Long compared with Nothing is compared with 0, so testID 0 means every test, while
        ' testID 12 adds " AND Tests.TestID=12".
        If testID <> Nothing Then
            strTestFilter = " AND Tests.TestID=" & testID
        Else
            strTestFilter = ""
        End If
        ' The query returns the newest non-retest result of each accredited test the station runs
        ' for one product, with one row per linked asset. Single quotes in model and serial are
        ' doubled before they go into the literals. The correlated DateRevised subquery keeps only
        ' the newest measurement per spec of the product. ACCR.TestKey='Accredited' in the WHERE
        ' clause drops every row whose test has no Accredited attribute, even though ACCR is left
        ' joined. The station's enum name prefixes two column names, so a station named Pilot
        ' filters on PilotTest and sorts by PilotSequence.
        Dim query As String = "SELECT " & fields & _
            " FROM (((((Measurements LEFT JOIN (ModelSpecsJoin LEFT JOIN (Specifications LEFT JOIN (Tests LEFT JOIN TestGroup ON Tests.GroupID=TestGroup.GroupID)" & _
            "ON Specifications.TestID=Tests.TestID) ON ModelSpecsJoin.SpecsID=Specifications.SpecsID) ON Measurements.SpecsID=ModelSpecsJoin.SpecsID)" & _
            "LEFT JOIN (Products LEFT JOIN Models ON Products.ModelID=Models.ModelID) ON Measurements.ProductID=Products.ProductID) " & _
            " LEFT JOIN (SELECT TestID, TestKey FROM TestAttributes INNER JOIN Models ON Models.ModelID=TestAttributes.ModelID where TestKey='Accredited') as ACCR ON ACCR.TestID=Tests.TestID) " & _
            " LEFT JOIN (SELECT TestID, Equipment FROM TestSetup INNER JOIN TestSetupJoin on TestSetup.SetupID=TestSetupJoin.SetupID ) AS SETUP ON SETUP.TestID=Tests.TestID) " & _
            " LEFT JOIN MeasurementAssetJoin on Measurements.MeasurementID=MeasurementAssetJoin.MeasurementID) LEFT JOIN Assets on Assets.AssetID=MeasurementAssetJoin.AssetID WHERE ModelDescription='" & productModel.Replace("'", "''") & _
            "' AND SerialNumber='" & serialNumber.Replace("'", "''") & "' AND " & GetSQLProductStatus(status) & _
            " AND DateRevised=(SELECT MAX(DateRevised) FROM Measurements WHERE ModelSpecsJoin.SpecsID=Measurements.SpecsID AND" & _
            " Products.ProductID=Measurements.ProductID AND ModelSpecsJoin.ModelID = Products.ModelID) AND MoreTesting=" & _
            DBBool(False) & " AND ACCR.TestKey='Accredited' AND " & station.ToString & "Test=" & DBBool(True) & strTestFilter & " ORDER BY " & station.ToString & "Sequence"
        SendUpdate("Querying Measurements for latest test results...")
        ' The result of QueryDB is returned as this method's result.
        Return QueryDB(table, query)
    End Function

    ''' <summary>
    ''' Works like the accredited query above, but ServiceTestGroup replaces TestGroup, and the
    ''' ModelSpecsFilter join plus the extended serial-number criteria narrow which specs apply.
    ''' </summary>
    Public Function GetMeasurementResultLatestServiceAccreditedOnly(ByRef table As DataTable, ByVal serialNumber As String, ByVal productModel As String, _
                                                    ByVal station As Adapter.StationType, _
                                                    Optional ByVal fields As String = "Test,Measurement,Result,Passed", _
                                                    Optional ByVal testID As Long = 0, _
                                                    Optional ByVal status As ProductStatus = ProductStatus.Production) As Boolean

        ' The criteria are built from the raw serial number before it is checked, so this call
        ' runs even when the method then returns False.
        Dim filterCrit As String = GetExtSNFilterCriteria(serialNumber)

        Dim strTestFilter As String
        If serialNumber = Nothing Or productModel = Nothing Then Return False
        If String.IsNullOrEmpty(fields) Then
            fields = "Test,Measurement,Result,Passed"
        End If
        ' Contains is a substring test, so any field text holding ServiceOptionCode stops the
        ' append. For example, "Test,Result" becomes "Test,Result,ServiceOptionCode". Only the
        ' exact text "*" is left alone, so "Assets.*" still gets the extra column.
        If Not fields.Contains("ServiceOptionCode") And Not (fields = "*") Then
            fields &= ",ServiceOptionCode"
        End If
        If testID <> Nothing Then
            strTestFilter = " AND Tests.TestID=" & testID
        Else
            strTestFilter = ""
        End If
        ' The SETUP and asset joins can repeat a measurement: with two equipment rows and three
        ' assets it appears six times. DBExtSNFilterCriteria adds its clause between the status
        ' test and the revision test.
        Dim query As String = "SELECT " & fields & _
            " FROM ((((((Measurements LEFT JOIN (ModelSpecsJoin LEFT JOIN (Specifications LEFT JOIN (Tests LEFT JOIN ServiceTestGroup ON Tests.ServiceGroupID=ServiceTestGroup.ServiceGroupID)" & _
            " ON Specifications.TestID=Tests.TestID) ON ModelSpecsJoin.SpecsID=Specifications.SpecsID) ON Measurements.SpecsID=ModelSpecsJoin.SpecsID) " & _
            "LEFT JOIN		ModelSpecsFilter ON ModelSpecsFilter.FilterID = ModelSpecsJoin.FilterID) " & _
             "LEFT JOIN (Products LEFT JOIN Models ON Products.ModelID=Models.ModelID) ON Measurements.ProductID=Products.ProductID) " & _
            " LEFT JOIN (SELECT TestID, TestKey FROM TestAttributes INNER JOIN Models ON Models.ModelID=TestAttributes.ModelID where TestKey='Accredited') as ACCR ON ACCR.TestID=Tests.TestID) " & _
            " LEFT JOIN (SELECT TestID, Equipment FROM TestSetup INNER JOIN TestSetupJoin on TestSetup.SetupID=TestSetupJoin.SetupID ) AS SETUP ON SETUP.TestID=Tests.TestID) " & _
            " LEFT JOIN MeasurementAssetJoin on Measurements.MeasurementID=MeasurementAssetJoin.MeasurementID) LEFT JOIN Assets on Assets.AssetID=MeasurementAssetJoin.AssetID WHERE ModelDescription='" & productModel.Replace("'", "''") & _
            "' AND SerialNumber='" & serialNumber.Replace("'", "''") & "' AND " & GetSQLProductStatus(status) & " AND " & DBExtSNFilterCriteria(filterCrit) & _
            " AND DateRevised=(SELECT MAX(DateRevised) FROM Measurements WHERE ModelSpecsJoin.SpecsID=Measurements.SpecsID AND" & _
            " Products.ProductID=Measurements.ProductID AND ModelSpecsJoin.ModelID = Products.ModelID) AND MoreTesting=" & _
            DBBool(False) & " AND ACCR.TestKey='Accredited' AND " & station.ToString & "Test=" & DBBool(True) & strTestFilter & " ORDER BY " & station.ToString & "Sequence"
        SendUpdate("Querying Measurements for latest test results...")
        Return QueryDB(table, query)
    End Function

    ''' <summary>
    ''' Obtain Latest Test Result of specified product for given station
    ''' 	[warning] Allowed fields: Test, Measurement, Result, Passed
    ''' </summary>
    Public Function GetMeasurementResultLatestForProduct(ByRef table As DataTable, ByVal ProductID As Long, _
                                                    ByVal station As Adapter.StationType, _
                                                    Optional ByVal fields As String = "Test,Measurement,Result,Passed", _
                                                    Optional ByVal testID As Long = 0) As Boolean


        ' The fields default and the OptionCode append follow the same rules as in the service
        ' methods. Because "ServiceOptionCode" contains "OptionCode", a list that names it gets no
        ' OptionCode column.
        If String.IsNullOrEmpty(fields) Then
            fields = "Test,Measurement,Result,Passed"
        End If
        If Not fields.Contains("OptionCode") And Not (fields = "*") Then
            fields &= ",OptionCode"
        End If


        Dim strTestFilter As String
        ' testID 0, the Nothing value of Long, means no test filter.
        If testID <> Nothing Then
            strTestFilter = " AND Tests.TestID=" & testID
        Else
            strTestFilter = ""
        End If
        Dim query As String

        ' Access needs its joins nested in parentheses, so the two branches differ in form and in
        ' detail. The Access branch joins ModelSpecsJoin from Measurements by SpecsID only. The
        ' other branch also matches it on the model's ModelID and qualifies the station columns
        ' with ModelSpecsJoin.
        If trans.Type = Transaction.TransactionType.MSAccess Then
            query = "SELECT " & fields & " FROM (((Measurements LEFT JOIN (ModelSpecsJoin LEFT JOIN (Specifications LEFT JOIN (Tests LEFT JOIN TestGroup ON Tests.GroupID=TestGroup.GroupID)" & _
                    "ON Specifications.TestID=Tests.TestID) ON ModelSpecsJoin.SpecsID=Specifications.SpecsID) ON Measurements.SpecsID=ModelSpecsJoin.SpecsID)" & _
                     "LEFT JOIN (Products LEFT JOIN Models ON Products.ModelID=Models.ModelID) ON Measurements.ProductID=Products.ProductID) " & _
                    " LEFT JOIN ServiceTestGroup on tests.ServiceGroupID=ServiceTestGroup.ServiceGroupID)" & _
                     "LEFT JOIN (((((SessionDetail LEFT JOIN StationList ON SessionDetail.StationID=StationList.StationID)" & _
                      " LEFT JOIN LibraryDetail ON SessionDetail.LibraryID=LibraryDetail.LibraryID)" & _
                      " LEFT JOIN TesterList ON SessionDetail.TesterID=TesterList.TesterID)" & _
                      " LEFT JOIN ProgramDetail ON SessionDetail.ProgramID=ProgramDetail.ProgramID)" & _
                      " LEFT JOIN FirmwareDetail ON SessionDetail.FirmwareID=FirmwareDetail.FirmwareID)" & _
                      " ON Measurements.SessionID=SessionDetail.SessionID WHERE Products.ProductID=" & ProductID.ToString & _
                      " AND DateRevised=(SELECT MAX(DateRevised) FROM Measurements WHERE ModelSpecsJoin.SpecsID=Measurements.SpecsID AND" & _
                      " Products.ProductID=Measurements.ProductID AND ModelSpecsJoin.ModelID = Products.ModelID) AND MoreTesting=" & _
                       DBBool(False) & " AND " & station.ToString & "Test=" & DBBool(True) & strTestFilter & " ORDER BY " & station.ToString & "Sequence"
        Else
            ' The session tables are aliased SD, SL, LD, TL, PD and FD here, so a field written as
            ' SessionDetail.X or StationList.X resolves only in the Access branch. The subquery
            ' reads its own Measurements as M2, while ModelSpecsJoin and Products refer to the
            ' outer row.
            query = "SELECT " & fields & " FROM Measurements" & _
                    " LEFT JOIN Products on Measurements.ProductID = Products.ProductID" & _
                    " LEFT JOIN Specifications ON Measurements.SpecsID = Specifications.SpecsID" & _
                    " LEFT JOIN Tests ON Tests.TestID = Specifications.TestID" & _
                    " LEFT JOIN TestGroup ON Tests.GroupID = TestGroup.GroupID" & _
                    " LEFT JOIN Models ON Products.ModelID = Models.ModelID" & _
                    " LEFT JOIN ModelSpecsJoin ON Models.ModelID = ModelSpecsJoin.ModelID AND Specifications.SpecsID = ModelSpecsJoin.SpecsId" & _
                    " LEFT JOIN SessionDetail SD ON Measurements.SessionID = SD.SessionID" & _
                    " LEFT JOIN StationList SL ON SD.StationID = SL.StationID" & _
                    " LEFT JOIN LibraryDetail LD ON SD.LibraryID = LD.LibraryID" & _
                    " LEFT JOIN TesterList TL ON SD.TesterID = TL.TesterID" & _
                    " LEFT JOIN ProgramDetail PD ON SD.ProgramID = PD.ProgramID" & _
                    " LEFT JOIN FirmwareDetail FD ON SD.FirmwareID=FD.FirmwareID " & _
                    " LEFT JOIN ServiceTestGroup on tests.ServiceGroupID=ServiceTestGroup.ServiceGroupID" & _
                    " WHERE Products.ProductID=" & ProductID.ToString & _
                    " AND Measurements.MoreTesting = " & DBBool(False) & _
                    " AND ModelSpecsJoin." & station.ToString & "Test = " & DBBool(True) & strTestFilter & _
                    " AND DateRevised = (SELECT TOP 1 MAX(DateRevised)" & _
                    " FROM Measurements M2 " & _
                    " WHERE ModelSpecsJoin.SpecsID = M2.SpecsID" & _
                    " AND Products.ProductID = M2.ProductID" & _
                    " AND ModelSpecsJoin.ModelID = Products.ModelID)" & _
                    " ORDER BY ModelSpecsJoin." & station.ToString & "Sequence"
        End If
        SendUpdate("Querying Measurements for latest test results...")
        Return QueryDB(table, query)

    End Function

    ''' <summary>
    ''' Builds a frequency-by-revision grid for one test measurement of one product. Each kept
    ''' measurement adds a column named by its MeasurementID, captioned with its DateRevised and
    ''' filled from its file or test points, and each distinct frequency text gets one row. The
    ''' Aggregate, Upper Limit and Lower Limit columns are created, but nothing here fills them.
    ''' </summary>
    Public Function GetMeasurementResultHistoryForProduct(ByRef tblMeasurementHistory As DataTable, ByVal serialNumber As String, ByVal modelNumber As String, ByVal status As ProductStatus, ByVal station As StationType, ByVal assetUsed As String, ByVal group As String, ByVal test As String, ByVal measurement As String, ByVal measFileFreqColName As String, ByVal measFileDataColName As String, Optional ByVal passedOnly As Boolean = True) As Boolean

        Dim tblMeasurementResult As DataTable
        Dim productID As Long

        ' GetProductID's return value is not checked; a productID left at 0 is taken as not found.
        Me.GetProductID(productID, serialNumber, modelNumber, status)
        If productID = 0 Then
            Return False
        End If

        tblMeasurementResult = New DataTable
        ' latest is False, so every revision of every spec comes back, ordered by the station
        ' sequence and then DateRevised. The callee appends MeasurementID because this field list
        ' lacks it, and it is read below to name columns.
        If Me.GetMeasurementResultForProduct(tblMeasurementResult, productID, station, "Measurements.MeasurementFile, AssetUsed, DateRevised,Test,Measurement,GroupDescription,ResultTypeID,Passed", False) = False Then
            Return False
        End If

        tblMeasurementHistory = New DataTable
        tblMeasurementHistory.Columns.Add(New DataColumn("Frequency", GetType(System.String)))
        tblMeasurementHistory.Columns.Add(New DataColumn("Aggregate", GetType(System.String)))
        tblMeasurementHistory.Columns.Add(New DataColumn("Upper Limit", GetType(System.String)))
        tblMeasurementHistory.Columns.Add(New DataColumn("Lower Limit", GetType(System.String)))

        Dim assetArray() As String

        ' Nothing for DateTime is DateTime.MinValue, so the first kept row sets the newest
        ' revision.
        Dim dtRevisionLast As DateTime = Nothing
        Dim colNameToSet As String = String.Empty

        Dim rowMain As DataRow
        Dim colCaption As String
        Dim colNameFromRow As String
        Dim tblHistoryItemData As DataTable
        Dim isAllAssetUsedOK As Boolean
        Dim arrTmp() As String
        Dim i As Integer
        Dim j As Integer
        Dim rowHistoryItemData As DataRow
        Dim k As Integer
        Dim m As Integer
        Dim rowMainHistory As DataRow
        Dim rowDestination As DataRow
        Dim sFreqAsDouble As Double

        ' RemoveEmptyEntries turns "" or ",," into an empty list, which turns off the asset filter
        ' below.
        assetArray = assetUsed.Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)

        ' Test, group and measurement must equal the arguments exactly, case included.
        For Each rowMain In tblMeasurementResult.Rows
            If Not rowMain("Test").ToString.Equals(test) Then
                Continue For
            End If

            If Not rowMain("GroupDescription").ToString.Equals(group) Then
                Continue For
            End If

            If Not rowMain("Measurement").ToString.Equals(measurement) Then
                Continue For
            End If

            If (passedOnly = True) Then
                If CBool(rowMain("Passed")) = False Then
                    Continue For
                End If
            End If

            ' Every requested asset must occur in the row's AssetUsed list. Requested entries are
            ' trimmed, but row entries are compared as stored. For example, requesting "A,B" keeps
            ' a row with "A,B,C" and skips a row with "A".
            If (assetArray.Length > 0) Then
                arrTmp = rowMain("assetUsed").ToString.Split(",")

                isAllAssetUsedOK = False
                For i = 0 To assetArray.Length - 1
                    isAllAssetUsedOK = False
                    For j = 0 To arrTmp.Length - 1
                        If assetArray(i).Trim.Equals(arrTmp(j)) Then
                            isAllAssetUsedOK = True
                        End If
                    Next
                    If isAllAssetUsedOK = False Then
                        Exit For
                    End If
                Next

                If isAllAssetUsedOK = False Then
                    Continue For
                End If

            End If


            tblHistoryItemData = New DataTable

            ' A failure on any measurement returns False at once and leaves tblMeasurementHistory
            ' partly built.
            If Not Me.GetMeasurementResultForHistoryItem(tblHistoryItemData, rowMain, measFileFreqColName, measFileDataColName) Then
                Return False
            End If

            ' Each kept row needs a distinct MeasurementID, because adding a second column of the
            ' same name throws DuplicateNameException.
            colNameFromRow = rowMain("MeasurementID").ToString

            colCaption = rowMain("DateRevised").ToString

            tblMeasurementHistory.Columns.Add(New DataColumn(colNameFromRow, GetType(System.String)))
            tblMeasurementHistory.Columns.Item(colNameFromRow).Caption = colCaption

            ' Only a strictly later date replaces the newest column, so on equal dates the earlier
            ' row keeps it.
            If (rowMain("DateRevised") > dtRevisionLast) Then
                dtRevisionLast = rowMain("DateRevised")
                colNameToSet = colNameFromRow
            End If

            ' Frequencies are matched by exact text, so "1000" and "1000.0" become two rows. A
            ' measurement with no value at some frequency leaves that cell DBNull.
            For Each rowHistoryItemData In tblHistoryItemData.Rows
                k = -1
                For m = 0 To tblMeasurementHistory.Rows.Count - 1
                    If rowHistoryItemData("Frequency").Equals _
                        (tblMeasurementHistory.Rows.Item(m)("Frequency")) Then
                        k = m
                    End If
                Next

                ' No row exists yet for this frequency, so one is added.
                If k = -1 Then
                    rowMainHistory = tblMeasurementHistory.NewRow

                    rowMainHistory("Frequency") = rowHistoryItemData("Frequency")
                    rowMainHistory(colNameFromRow) = rowHistoryItemData("Value")

                    tblMeasurementHistory.Rows.Add(rowMainHistory)
                Else
                    tblMeasurementHistory.Rows.Item(k)(colNameFromRow) = rowHistoryItemData("Value")
                End If
            Next

        Next

        ' The newest revision's column is moved right after Frequency, ahead of Aggregate and the
        ' limits.
        If (Not colNameToSet.Equals(String.Empty)) Then
            tblMeasurementHistory.Columns(colNameToSet).SetOrdinal(1)
        End If


        ' Sorting the text column would put "10" before "9", so the sort uses a Double copy. A
        ' frequency text that cannot be parsed as a number in the current culture makes the whole
        ' method return False.
        tblMeasurementHistory.Columns.Add(New DataColumn("FrequencyDbl", GetType(System.Double)))
        For Each rowDestination In tblMeasurementHistory.Rows
            If Not IsDBNull(rowDestination("Frequency")) Then
                If (Double.TryParse(rowDestination("Frequency"), sFreqAsDouble)) Then
                    rowDestination("FrequencyDbl") = sFreqAsDouble
                Else
                    Return False
                End If
            End If
        Next

        tblMeasurementHistory.DefaultView.Sort = "FrequencyDbl ASC"
        ' ToTable returns a new table in sorted order, which replaces the caller's reference
        ' before the helper column is dropped.
        tblMeasurementHistory = tblMeasurementHistory.DefaultView.ToTable()
        tblMeasurementHistory.Columns.Remove("FrequencyDbl")

        Return True
    End Function

    ''' <summary>
    ''' Produces Frequency and Value text rows for one measurement, either from a CSV file stored in
    ''' the row or from its test point results. Any other result type yields an empty table and
    ''' True.
    ''' </summary>
    Private Function GetMeasurementResultForHistoryItem(ByRef tblHistoryItem As DataTable, ByVal measurementResultRow As DataRow, ByVal colNameFreq As String, ByVal colNameData As String) As Boolean

        tblHistoryItem = New DataTable
        tblHistoryItem.Columns.Add(New DataColumn("Frequency", GetType(System.String)))
        tblHistoryItem.Columns.Add(New DataColumn("Value", GetType(System.String)))

        ' The file must be stored as a Byte array; a DBNull value makes CType throw.
        If measurementResultRow("ResultTypeID") = TestResultType.MeasurementFileOther Then
            Dim csvFileData As Byte() = CType(measurementResultRow("MeasurementFile"), Byte())
            Dim msStream As MemoryStream = New MemoryStream(csvFileData, False)
            ' Disposing the reader at the end of the Using block also closes the memory stream.
            Dim sRead As StreamReader = New StreamReader(msStream)

            Dim firstRowRead As Boolean
            Dim idxFreq As Integer
            Dim idxData As Integer
            Dim idxCol As Integer
            Dim arrLine() As String
            Dim sLine As String = String.Empty
            Dim rowToAdd As DataRow

            Using sRead

                firstRowRead = True
                idxFreq = -1
                idxData = -1

                Do
                    sLine = String.Empty
                    sLine = sRead.ReadLine()
                    If IsNothing(sLine) Then
                        Exit Do
                    End If

                    ' Lines are split on every comma, with no quoting rules. A line with fewer
                    ' than two fields, such as a blank line, returns False.
                    arrLine = sLine.Split(",")
                    If arrLine.Length < 2 Then
                        Return False
                    End If

                    ' The first line is a header. Column names are compared after trimming both
                    ' sides, and if a name occurs twice its last position wins. Both the frequency
                    ' and data columns must be found, or False is returned.
                    If (firstRowRead) Then
                        For idxCol = 0 To arrLine.Length - 1
                            If arrLine(idxCol).Trim.Equals(colNameFreq.Trim) Then
                                idxFreq = idxCol
                            End If
                            If arrLine(idxCol).Trim.Equals(colNameData.Trim) Then
                                idxData = idxCol
                            End If
                        Next

                        If idxData < 0 Then
                            Return False
                        End If
                        If idxFreq < 0 Then
                            Return False
                        End If

                        firstRowRead = False

                    Else
                        ' Values are kept as untrimmed text. A data line too short to reach a
                        ' found position throws IndexOutOfRangeException to the caller.
                        rowToAdd = tblHistoryItem.NewRow
                        rowToAdd("Frequency") = arrLine(idxFreq)
                        rowToAdd("Value") = arrLine(idxData)
                        tblHistoryItem.Rows.Add(rowToAdd)

                    End If
                Loop
            End Using

        ElseIf measurementResultRow("ResultTypeID") = TestResultType.TestPoints Then
            Dim tblTestPointData As DataTable

            tblTestPointData = New DataTable
            ' The result of GetTestPointResults is not checked, so a failed lookup leaves the item
            ' empty and still returns True. Parameter1 serves as the frequency and Result as the
            ' value.
            Me.GetTestPointResults(tblTestPointData, measurementResultRow("MeasurementID"), "TestPoints.*, Specifications.*, TestPointResults.*")
            Dim tmpRow As DataRow
            Dim newRowToAdd As DataRow
            For Each tmpRow In tblTestPointData.Rows
                newRowToAdd = tblHistoryItem.NewRow
                newRowToAdd("Frequency") = tmpRow("Parameter1")
                newRowToAdd("Value") = tmpRow("Result")

                tblHistoryItem.Rows.Add(newRowToAdd)
            Next
        End If

        Return True
    End Function

    ''' <summary>
    ''' Returns measurements of one product, leaving out those marked for more testing. The MSJ
    ''' subquery groups the product model's ModelSpecsJoin rows by SpecsID and takes the MAX of each
    ''' column. Each measurement therefore meets at most one row of sequence and option data, whose
    ''' column names, such as ProductionSequence and ServiceSequence, the ORDER BY uses.
    ''' </summary>
    Public Function GetMeasurementResultForProduct(ByRef table As DataTable, ByVal ProductID As Long, _
                                                    ByVal station As Adapter.StationType, _
                                                    ByVal fields As String, _
                                                    ByVal latest As Boolean) As Boolean

        Dim queryOLD As String

        ' This is a substring test: "X.MeasurementID" or "MeasurementID" already present stops the
        ' append, and otherwise ",Measurements.MeasurementID" is added.
        If Not fields.Contains("MeasurementID") Then
            fields &= ",Measurements.MeasurementID"
        End If

        queryOLD = "SELECT " & fields & " from (((((((  Measurements " & _
             "LEFT JOIN  Products on Measurements.ProductID=Products.ProductID ) " & _
             "LEFT JOIN  Models on Products.ModelID=Models.ModelID ) " & _
             "LEFT JOIN  Specifications on Specifications.SpecsID=Measurements.SpecsID ) " & _
             "LEFT JOIN  Tests on Tests.TestID=Specifications.testID ) " & _
             "LEFT JOIN  TestGroup on TestGroup.GroupID=Tests.GroupID ) " & _
             "LEFT JOIN  ServiceTestGroup on ServiceTestGroup.ServiceGroupID=Tests.ServiceGroupID ) " & _
             "LEFT JOIN  (  select Rev as Revision, OC as OptionCode, SS as ServiceSequence, PS as ProductionSequence, PiS as PilotSequence, US as UtilitySequence, SpecsID" & _
             " FROM (  SELECT  MAX(Revision) as Rev, MAX(OptionCode) as OC, MAX(ServiceSequence) as SS, MAX(ProductionSequence) as PS," & _
             " MAX(PilotSequence) as PiS, MAX(UtilitySequence) as US, SpecsID  FROM ((ModelSpecsJoin" & _
             " INNER JOIN  Models on ModelSpecsJoin.ModelID=Models.ModelID) INNER JOIN  " & _
             " Products on Products.ModelID=Models.ModelID) "
        ' For service, only specs whose filter's MinSerialNumber to MaxSerialNumber range holds
        ' the product's serial number count toward MSJ.
        If station = StationType.Service Then queryOLD = queryOLD & " INNER JOIN ModelSpecsFilter ON ModelSpecsJoin.FilterID=ModelSpecsFilter.FilterID "
        queryOLD = queryOLD & " WHERE Products.ProductID=" & ProductID.ToString
        If station = StationType.Service Then queryOLD = queryOLD & " AND Products.SerialNumber BETWEEN MinSerialNumber AND MaxSerialNumber "
        queryOLD = queryOLD & " group by SpecsID  ) as m " & _
            " ) as MSJ ON MSJ.SpecsID=Specifications.SpecsID ) " & _
            " LEFT JOIN " & _
             " (((((SessionDetail LEFT JOIN StationList ON SessionDetail.StationID=StationList.StationID)" & _
            " LEFT JOIN LibraryDetail  ON SessionDetail.LibraryID=LibraryDetail.LibraryID)" & _
            " LEFT JOIN TesterList ON SessionDetail.TesterID=TesterList.TesterID) " & _
            " LEFT JOIN ProgramDetail ON SessionDetail.ProgramID=ProgramDetail.ProgramID)" & _
            " LEFT JOIN FirmwareDetail  ON SessionDetail.FirmwareID=FirmwareDetail.FirmwareID)" & _
            " ON Measurements.SessionID=SessionDetail.SessionID " & _
            " WHERE Products.ProductID = " & ProductID.ToString & " AND  MoreTesting = " & DBBool(False)

        ' When latest is True, only the newest DateRevised per spec of the product remains.
        If latest Then
            queryOLD = queryOLD & " AND DateRevised=(SELECT MAX(DateRevised) FROM Measurements WHERE Specifications.SpecsID=Measurements.SpecsID " & _
            " AND Products.ProductID=Measurements.ProductID AND Models.ModelID = Products.ModelID) "
        End If

        ' Rows sort by the station's sequence column, and within one spec by DateRevised, oldest
        ' first.
        queryOLD = queryOLD & " ORDER BY " & station.ToString & "Sequence,DateRevised"

        SendUpdate("Querying Measurements for latest test results...")
        If Not QueryDB(table, queryOLD) Then
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Obtain Latest Test Result of specified product for given station
    ''' 	[warning] Allowed fields: Test, Measurement, Result, Passed
    ''' </summary>
    Public Function GetMeasurementResultLatestService(ByRef table As DataTable, ByVal serialNumber As String, ByVal productModel As String, _
                                                    ByVal station As Adapter.StationType, _
                                                    Optional ByVal fields As String = "Test,Measurement,Result,Passed", _
                                                    Optional ByVal testID As Long = 0, _
                                                    Optional ByVal status As ProductStatus = ProductStatus.Production) As Boolean

        ' Applies the same filtering as the accredited service query but without the accredited
        ' test. It joins TestListModifiers and the session detail tables instead of test setup and
        ' assets.
        Dim filterCrit As String = GetExtSNFilterCriteria(serialNumber)

        Dim strTestFilter As String
        ' A null or empty serial or model returns False.
        If serialNumber = Nothing Or productModel = Nothing Then Return False
        If String.IsNullOrEmpty(fields) Then
            fields = "Test,Measurement,Result,Passed"
        End If
        ' The same ServiceOptionCode rule applies as in the accredited service query.
        If Not fields.Contains("ServiceOptionCode") And Not (fields = "*") Then
            fields &= ",ServiceOptionCode"
        End If
        If testID <> Nothing Then
            strTestFilter = " AND Tests.TestID=" & testID
        Else
            strTestFilter = ""
        End If
        Dim query As String = "SELECT " & fields & _
            " FROM (((Measurements LEFT JOIN (ModelSpecsJoin LEFT JOIN (Specifications LEFT JOIN ((Tests LEFT JOIN ServiceTestGroup ON Tests.ServiceGroupID=ServiceTestGroup.ServiceGroupID) LEFT JOIN TestListModifiers ON Tests.TestListModID = TestListModifiers.TestListModID) ON Specifications.TestID=Tests.TestID) ON ModelSpecsJoin.SpecsID=Specifications.SpecsID)" & _
                 " ON Measurements.SpecsID=ModelSpecsJoin.SpecsID) " & _
                                "LEFT JOIN		ModelSpecsFilter ON ModelSpecsFilter.FilterID = ModelSpecsJoin.FilterID)" & _
                " LEFT JOIN (Products LEFT JOIN Models ON Products.ModelID=Models.ModelID) ON Measurements.ProductID=Products.ProductID)" & _
                 " LEFT JOIN (((((SessionDetail LEFT JOIN StationList ON SessionDetail.StationID=StationList.StationID)" & _
                 " LEFT JOIN LibraryDetail ON SessionDetail.LibraryID=LibraryDetail.LibraryID)" & _
                 " LEFT JOIN TesterList ON SessionDetail.TesterID=TesterList.TesterID)" & _
                 " LEFT JOIN ProgramDetail ON SessionDetail.ProgramID=ProgramDetail.ProgramID)" & _
                 " LEFT JOIN FirmwareDetail ON SessionDetail.FirmwareID=FirmwareDetail.FirmwareID)" & _
                 " ON Measurements.SessionID=SessionDetail.SessionID" & _
                 " WHERE ModelDescription='" & productModel.Replace("'", "''") & _
                 "' AND SerialNumber='" & serialNumber.Replace("'", "''") & "' AND " & GetSQLProductStatus(status) & " AND " & DBExtSNFilterCriteria(filterCrit) & _
                 " AND DateRevised=(SELECT MAX(DateRevised) FROM Measurements WHERE ModelSpecsJoin.SpecsID=Measurements.SpecsID AND" & _
            " Products.ProductID=Measurements.ProductID AND ModelSpecsJoin.ModelID = Products.ModelID) AND MoreTesting=" & _
            DBBool(False) & " AND " & station.ToString & "Test=" & DBBool(True) & strTestFilter & " ORDER BY " & station.ToString & "Sequence"
        SendUpdate("Querying Measurements for latest test results...")
        Return QueryDB(table, query)

    End Function

    Public Function GetMeasurementResultBasedOffProductIDWithAllSpecs(ByRef mytable As DataTable, ByVal productID As Long, ByVal station As StationType, _
                                        Optional ByVal fields As String = "Test,Measurement,Result,Passed", _
                                        Optional ByVal testID As Long = 0, _
                                        Optional ByVal failedOnly As Boolean = False, _
                                        Optional ByVal sortOrderField As String = "") As Boolean
        ' Forwards to the overload that takes a ProductStatus, fixing it at MidCal and passing the
        ' other arguments unchanged.
        Return GetMeasurementResultBasedOffProductIDWithAllSpecs(mytable, productID, station, ProductStatus.MidCal, fields, testID, failedOnly, sortOrderField)
    End Function

#End Region

#Region "Insert Data"

#End Region

#End Region

End Class
