Option Strict Off
Option Explicit On

Imports System
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports System.IO
Imports System.Data.OleDb
Imports System.Data.Common


Imports ADODB

Partial Public Class Adapter

#Region "Private Constants"
    Private Const MAX_TRANSACTIONS_BEFORE_RETRY As Integer = 30
    Private Const MAX_DUT_SERIAL_NUMBER As String = "9999999"
    ''' <summary>
    ''' Used with a trailing "*" to exclude validation models in GetTestedProductModels.
    ''' </summary>
    Public Const VALIDATION_MODEL_PREFIX As String = "EQP_"
    Public Const STATION_ASSETS As String = "Station Assets"
    Public Const BATCH_MODEL As String = "BATCH"
    ''' <summary>
    ''' Shared by all adapters and indexed by the codes 0 to 2; reading any other key through the
    ''' indexer throws.
    ''' </summary>
    Public Shared CertificateName As New Dictionary(Of Integer, String) _
                                       From {{0, "Not Required"}, {1, "Required"}, {2, "Accredited"}}
#End Region

#Region "Class Variables"
    Protected trans As Transaction
    Protected transactionCount As Integer
    Private backupTrans As Transaction
    Private backupActive As Boolean
    'Holds the path to the Station Assets .mdb file
    Private _stationAssetsMDBPath As Object
#End Region

#Region "Class Properties"
    Public Property stationAssetsMDBPath() As String
        Get
            Return CStr(_stationAssetsMDBPath)
        End Get
        Set(ByVal value As String)
            _stationAssetsMDBPath = value
        End Set
    End Property

    ''' <summary>
    ''' Each set to True counts one backup-mode transaction. On the 30th the master is probed, and
    ''' DatabaseReconnected is raised if it answers. The setter never leaves backup mode by itself;
    ''' only setting False, as SwitchToMasterDatabase does, does that and clears the count.
    ''' </summary>
    Private Property BackupMode() As Boolean
        Get
            Return backupActive
        End Get
        Set(ByVal value As Boolean)
            If (value = True) Then
                transactionCount += 1

                If (transactionCount = MAX_TRANSACTIONS_BEFORE_RETRY) Then
                    If (TestMasterConnectivity() = True) Then
                        RaiseEvent DatabaseReconnected()
                    End If

                    ' The count restarts at 1, not 0. So after the first probe at the 30th set,
                    ' the next probe comes 29 sets later, when the count again reaches 30.
                    transactionCount = 1
                End If
            Else
                transactionCount = 0
            End If

            ' The flag is stored after the probe, so DatabaseReconnected handlers still see
            ' IsInBackupMode with its previous value.
            backupActive = value
        End Set
    End Property

    Public ReadOnly Property IsInBackupMode() As Boolean
        Get
            Return BackupMode
        End Get
    End Property

    ''' <summary>
    ''' This and the next two properties always read the main transaction, even while the adapter is
    ''' in backup mode.
    ''' </summary>
    Public ReadOnly Property TransactionType() As Transaction.TransactionType
        Get
            Return trans.Type
        End Get
    End Property

    Public ReadOnly Property DataSource() As String
        Get
            Return trans.DataSource
        End Get
    End Property

    Public ReadOnly Property DatabaseName() As String
        Get
            Return trans.DatabaseName
        End Get
    End Property

#End Region

#Region "Class Events"
    Public Event ActivityUpdate As ActivityUpdateEventHandler
    Public Event AdapterError As AdapterErrorEventHandler
    Public Event DatabaseDisconnected As DatabaseDisconnectedEventHandler
    Public Event DatabaseReconnected As DatabaseReconnectedEventHandler
#End Region

#Region "Class Constructors"
    ''' <summary>
    ''' Class constructor.  Initializes a new instance of the Adapter class with the specified Transaction.TransactionType.
    ''' </summary>
    ''' <param name="transType">Specifies the transaction type to use (i.e. SQL or MS Access).</param>
    ''' <param name="datasourceOrServer">When using SQL transactions, this must be a describe the database server. When 
    ''' using MS Access transactions, this should specify the .MDB file.</param>
    ''' <param name="databaseName">The SQL database name.</param>
    ''' <param name="username"></param>
    ''' <param name="password"></param>
    ''' <param name="backupDatasource"></param>
    ''' <param name="logUpdates">Optional</param>
    Public Sub New(ByVal transType As Transaction.TransactionType,
                   ByVal datasourceOrServer As String,
                   Optional ByVal databaseName As String = "",
                   Optional ByVal username As String = "",
                   Optional ByVal password As String = "",
                   Optional ByVal backupDatasource As String = "",
                   Optional ByVal logUpdates As Boolean = False)

        ' For MS Access the database name, user, password and logUpdates are not used; logging
        ' exists only for SQL transactions.
        If (transType = Transaction.TransactionType.MSAccess) Then
            trans = New Transaction(datasourceOrServer)
        ElseIf (transType = Transaction.TransactionType.SQL) Then
            If (logUpdates = True) Then
                trans = New TransactionWithLogging(datasourceOrServer, databaseName, username, password)
            Else
                trans = New Transaction(datasourceOrServer, databaseName, username, password)
            End If
        Else
            ' Any other type throws before the backup source is considered.
            Throw New ArgumentException("Invalid transaction type '" + transType.ToString + "' specified", "transType")
        End If

        ' If backup file is specified, check if exists
        If (String.IsNullOrEmpty(backupDatasource) = False) Then
            ' The backup source is taken only if the file exists when the adapter is built;
            ' otherwise no backup transaction is created. It is always opened the same way as an
            ' MS Access source.
            If (File.Exists(backupDatasource) = True) Then
                backupTrans = New Transaction(backupDatasource)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copy constructor. Initializes a new instance of the Adapter class based on the settings of the specified Adapter instance.
    ''' </summary>
    ''' <param name="adp">The adapter to copy.</param>
    Public Sub New(ByVal adp As Adapter)
        ' Only the main transaction is copied. The copy has no backup source, starts outside
        ' backup mode with a zero count, and has no Station Assets path.
        trans = New Transaction(adp.trans)
    End Sub

#End Region

#Region "Less Used Public Methods"

#End Region

#Region "General Public Methods"
    ''' <summary>
    ''' This returns True at once when not in backup mode. If the master cannot be reached it
    ''' returns False and backup mode stays on.
    ''' </summary>
    Public Function SwitchToMasterDatabase() As Boolean
        If (BackupMode = False) Then
            ' Not in backup mode, so just return
            Return True
        End If

        If (TestMasterConnectivity() = False) Then
            Return False
        End If

        BackupMode = False

        Return True
    End Function

    Public Function GetTableColumnSchema(ByRef table As DataTable,
                                         ByVal tableName As String) As Boolean
        Dim sql As String

        If (tableName = Nothing) Then
            Return False
        End If

        If (tableName = "Measurements") Then
            Return GetMeasurementsTableSchema(table, True)
        ElseIf (tableName = "Products") Then
            Return GetProductsTableSchema(table, True)
        End If

        ' NULL=NULL is never true in SQL, so this returns no rows but the full column list.
        ' KeyInfo adds key and primary-key metadata to the columns.
        sql = "SELECT * FROM " + tableName + " WHERE NULL=NULL"
        Return QueryDB(table, sql, True, CommandBehavior.KeyInfo)
    End Function

    ''' <summary>
    ''' Retrieves the ModelID of the specified ProductModel.
    ''' </summary>
    ''' <param name="modelID">The ModelID, if found.</param>
    ''' <param name="productModel">The name of the product model to lookup.</param>
    ''' <returns></returns>
    ''' <remarks>Returns True if the specified ProductModel is found; False otherwise.</remarks>
    Public Function GetModelID(ByRef modelID As Long,
                               ByVal productModel As String) As Boolean

        Dim sql As String
        Dim table As New DataTable

        ' Like Nothing, an empty model name returns False. In that case modelID is left as the
        ' caller passed it.
        If (productModel = Nothing) Then
            Return False
        End If

        modelID = 0

        sql = "SELECT ModelID FROM Models WHERE ModelDescription='" + EscapeSqlText(productModel) + "'"
        If (QueryDB(table, sql, True, CommandBehavior.Default) = False) Then
            ' Error occurred, so just return
            Return False
        End If

        ' Zero matches and more than one match both return False, with modelID left at 0.
        If (table.Rows.Count = 1) Then
            modelID = CLng(table.Rows.Item(0).Item(0))
            Return True
        End If

        ' No such model found
        Return False
    End Function

    ''' <summary>
    ''' (Equivalent to calling GetProductID(ByRef productID, serialNumber, productModel, "").
    ''' Retrieves the ProductID of the specified SerialNumber and ProductModel.
    ''' </summary>
    ''' <param name="productID">The ProductID, if found.</param>
    ''' <param name="serialNumber">The serial number to lookup.</param>
    ''' <param name="productModel">The name of the product model to lookup.</param>
    ''' <returns></returns>
    ''' <remarks>Returns True if the query succeeds. productID is the ProductID if exactly one product is found,
    ''' 0 if the serial number is not found, or a negative number with abs value equal to the number of products
    ''' with this serial number. </remarks>
    Public Function GetProductID(ByRef productID As Long,
                                 ByVal serialNumber As String,
                                 ByVal productModel As String,
                                 Optional ByVal status As ProductStatus = ProductStatus.Production) As Boolean
        ' Passing "" as options adds no Options condition to the query.
        Return GetProductID(productID, serialNumber, productModel, "", status)
    End Function

    ''' <summary>
    ''' Queries the database for the ProductID of the ProductID based on the specified SerialNumber and ProductModel.
    ''' </summary>
    ''' <param name="productID">The ProductID, if found.</param>
    ''' <param name="serialNumber">The serial number to lookup.</param>
    ''' <param name="productModel">The name of the product model to lookup.</param>
    ''' <param name="options">The product options</param>
    ''' <returns></returns>
    ''' <remarks>Returns True if the query succeeds; False otherwise.</remarks>
    Public Function GetProductID(ByRef productID As Long,
                                 ByVal serialNumber As String,
                                 ByVal productModel As String,
                                 ByVal options As String,
                                 Optional ByVal status As ProductStatus = ProductStatus.Production) As Boolean
        Dim sql As String
        Dim table As New DataTable

        ' In VB a string compared to Nothing is also equal when it is empty, so an empty serial
        ' number returns False as well.
        If (serialNumber = Nothing) Then
            Return False
        End If

        sql = "SELECT ProductID FROM Products WHERE SerialNumber = '" + EscapeSqlText(serialNumber) + "' AND " + GetSQLProductStatus(status)

        ' With no model name the serial is matched across all models.
        If String.IsNullOrEmpty(productModel) = False Then
            sql = sql + " AND ModelID IN (SELECT ModelID FROM Models WHERE ModelDescription='" + EscapeSqlText(productModel) + "')"
        End If
        If String.IsNullOrEmpty(options) = False Then
            sql = sql + " AND Options='" + EscapeSqlText(options) + "'"
        End If

        SendUpdate("Querying Products for product ID...")
        If (QueryDB(table, sql, True, CommandBehavior.Default) = False) Then
            ' Error occurred, so just return
            Return False
        End If

        ' Exactly one row is treated as found; zero gives productID 0, and any larger count goes
        ' to the negative branch below.
        If (table.Rows.Count = 1) Then
            ' Found one, unique serial number
            productID = CLng(table.Rows(0)("ProductID"))
            SendUpdate("Product ID " + productID.ToString() + " found")
        ElseIf (table.Rows.Count = 0) Then
            ' No such serial #
            productID = 0
            SendUpdate("Serial #" + serialNumber + " not found...")
        Else
            ' Duplicate serial numbers found
            productID = (0 - table.Rows.Count)
            SendUpdate("Duplicate serial numbers found...")
        End If

        Return True
    End Function

    ''' <summary>
    ''' Queries the database for the options of the ProductID based on the specified ProductId.
    ''' </summary>
    ''' <param name="options">The Options, if found.</param>
    ''' <param name="productId">The Product ID to query.</param>
    Public Function GetOptionsFromProdId(ByRef options As String, ByRef productStatus As ProductStatus, ByVal productId As String) As Boolean
        Dim sql As String
        Dim table As New DataTable
        Dim numericProductId As Long

        If (productId = Nothing) Then
            Return False
        End If

        ' Only a value that parses as a Long is written into the SQL, and then as its numeric
        ' text. Anything else returns False without querying.
        If (Long.TryParse(productId, numericProductId) = False) Then
            Return False
        End If

        sql = "SELECT Options, ProductStatus FROM Products WHERE ProductId = " + numericProductId.ToString()

        SendUpdate("Querying Products for options...")
        If (QueryDB(table, sql, True, CommandBehavior.Default) = False) Then
            ' Error occurred, so just return
            Return False
        End If

        If (table.Rows.Count = 1) Then
            ' Found one, unique serial number

            If Not System.DBNull.Value.Equals(table.Rows(0)("Options")) Then options = CStr(table.Rows(0)("Options"))

            If Not System.DBNull.Value.Equals(table.Rows(0)("ProductStatus")) Then productStatus = CInt(table.Rows(0)("ProductStatus"))

            SendUpdate("Options " + options + " found")

        Else
            ' No options for this serial number
            options = Nothing

            SendUpdate("Options not found for productid " + productId + " ...")
        End If

        Return True
    End Function
    Public Function GetProductID(ByRef productID As Long,
                                 ByVal serialNumber As String,
                                 ByVal modelID As Long,
                                 Optional ByVal status As ProductStatus = ProductStatus.Production) As Boolean

        Return GetProductID(productID, serialNumber, modelID, "", status)
    End Function
    Public Function GetProductID(ByRef productID As Long,
                                 ByVal serialNumber As String,
                                 ByVal modelID As Long,
                                 ByVal options As String,
                                 Optional ByVal status As ProductStatus = ProductStatus.Production) As Boolean

        Dim sql As String
        Dim table As New DataTable

        If (serialNumber = Nothing) Then
            Return False
        End If

        ' modelID is numeric, so it goes into the SQL unquoted.
        sql = "SELECT ProductID FROM Products WHERE SerialNumber = '" + EscapeSqlText(serialNumber) + "' AND ModelID=" + CStr(modelID) + _
        " AND " + GetSQLProductStatus(status)

        If String.IsNullOrEmpty(options) = False Then
            sql = sql + " AND Options='" + EscapeSqlText(options) + "'"
        End If

        SendUpdate("Querying Products for product ID...")
        If (QueryDB(table, sql, True, CommandBehavior.Default) = False) Then
            ' Error occurred, so just return
            Return False
        End If

        If (table.Rows.Count = 1) Then
            ' Found one, unique serial number
            productID = CLng(table.Rows(0)("ProductID"))
            SendUpdate("Product ID " + productID.ToString() + " found")
        ElseIf (table.Rows.Count = 0) Then
            ' No such serial #
            productID = 0
            SendUpdate("Serial #" + serialNumber + " not found...")
        Else
            ' Duplicate serial numbers found
            productID = (0 - table.Rows.Count)
            SendUpdate("Duplicate serial numbers found...")
        End If

        Return True
    End Function

    ''' <summary>
    ''' Retrieves the ordered list of SetupIDs corresponding to the specified TestID.
    ''' </summary>
    ''' <param name="setupIDs">On success, contains the ordered list of SetupIDs.</param>
    ''' <param name="testID">The TestID.</param>
    ''' <returns>Returns True on success, False otherwise.</returns>
    ''' <remarks></remarks>
    Public Function GetSetupIDs(ByRef setupIDs As IList(Of Long),
                                ByVal testID As Long) As Boolean

        Dim sql As String
        Dim table As New DataTable

        ' Rows come back in SetupSequence order. The IDs are appended to the caller's list, which
        ' is not cleared first. If parsing fails, the IDs added so far stay in the list.
        sql = "SELECT SetupID FROM TestSetupJoin WHERE TestID=" + CStr(testID) + " ORDER BY SetupSequence"
        If (QueryDB(table, sql, True, CommandBehavior.Default) = False) Then
            Return False
        End If

        Try
            For Each row As DataRow In table.Rows
                setupIDs.Add(Long.Parse(row("SetupID")))
            Next
        Catch ex As Exception
            SendError(ex.ToString())
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Retrieves the list of product models.
    ''' </summary>
    ''' <param name="table"></param>
    ''' <returns>Returns True on success, False otherwise.</returns>
    ''' <remarks></remarks>
    Public Function GetProductModels(ByRef table As DataTable) As Boolean
        Const sql As String = "SELECT ModelID,ModelDescription FROM Models ORDER BY ModelDescription"
        Return QueryDB(table, sql, True, CommandBehavior.Default)
    End Function

    ''' <summary>
    ''' Retrieves the list of product models for which there are test specifications.
    ''' </summary>
    ''' <param name="table"></param>
    ''' <returns>Returns True on success, False otherwise.</returns>
    ''' <remarks></remarks>
    Public Function GetTestedProductModels(ByRef table As DataTable, ByVal productFilter As Boolean, ByVal externalOnly As Boolean, Optional exclBatchAndAssets As Boolean = False) As Boolean
        ' DISTINCT is needed because each model appears once per joined spec row, and once per
        ' product when productFilter is set.
        Dim sql As String = "SELECT " + _
                            "DISTINCT Models.ModelID, ModelDescription " + _
                            "From (Models INNER JOIN ModelSpecsJoin on Models.ModelID=ModelSpecsJoin.ModelID) "

        If productFilter Then
            sql += " INNER JOIN Products on Products.ModelID=Models.ModelID "
        End If

        If externalOnly = True Then
            sql += " WHERE ExtProductDescription <> '' "
        End If

        If exclBatchAndAssets Then
            Dim EQPPattern = VALIDATION_MODEL_PREFIX + "*"
            ' externalOnly is the only earlier step that can add WHERE, so its text decides
            ' whether AND or WHERE comes next.
            If sql.Contains(" WHERE ") Then
                sql += " AND "
            Else
                sql += " WHERE "
            End If
            ' 'DESIGN' and 'BATCH' contain no wildcard, so they exclude only those exact names.
            ' The third pattern is built from VALIDATION_MODEL_PREFIX followed by "*".
            sql = sql + " NOT ModelDescription like 'DESIGN' AND NOT ModelDescription Like 'BATCH' AND NOT ModelDescription Like '" + DBLikePatternFromVB(EQPPattern, Nothing) + "'"
        End If

        sql += " ORDER BY ModelDescription"

        Return QueryDB(table, sql, True, CommandBehavior.Default)
    End Function

    ''' <summary>
    ''' Retrieves the list of external product models.
    ''' </summary>
    ''' <param name="table"></param>
    ''' <returns>Returns True on success, False otherwise.</returns>
    ''' <remarks></remarks>
    Public Function GetExternalProductModels(ByRef table As DataTable) As Boolean

        Const sql As String = "SELECT ModelID,ModelDescription FROM Models WHERE ExtProductDescription <> '' ORDER BY ModelDescription"
        Return QueryDB(table, sql, True, CommandBehavior.Default)
    End Function

    ''' <summary>
    ''' Retrieves list of all serial numbers that are "assigned to" the specified ProductModel.
    ''' </summary>
    ''' <param name="table">The list of serial numbers for the specified ProductModel, if found.</param>
    ''' <param name="productModel">The name of the product model to lookup.</param>
    ''' <returns></returns>
    ''' <remarks>Returns True if the specified ProductModel is found And has serial numbers assigned;
    ''' False otherwise.</remarks>
    Public Function GetSerialNumberFromModel(ByRef table As DataTable,
                                             ByVal productModel As String) As Boolean
        If (productModel = Nothing) Then
            Return False
        End If

        ' There is no status filter here. A model with no products still returns True with an
        ' empty table.
        Dim sql As String = "SELECT SerialNumber FROM Products" + _
                            " INNER JOIN Models ON Products.ModelID=Models.ModelID" + _
                            " WHERE ModelDescription='" + EscapeSqlText(productModel) + "'"
        SendUpdate("Querying Products for serial numbers of all '" + productModel + "'...")
        Return QueryDB(table, sql, True, CommandBehavior.Default)
    End Function

    ''' <summary>
    ''' Finds products matching (partial) serial numbers, filtered by (partial) model name.
    ''' </summary>
    ''' <param name="table">The list of serial numbers for matching products, if found.</param>
    ''' <param name="sn">(Partial) Serial Number let the user choose from. <example>1234,</example> </param>
    ''' <param name="modelFilter">(Partial) model name all results must begin with. <example>MT8821,</example></param>
    ''' <returns>Returns True on success, False otherwise.</returns>
    ''' <remarks></remarks>
    Public Function FindProductBySerialNumber(ByRef table As DataTable,
                                              ByVal sn As String,
                                              ByVal modelFilter As String,
                                              ByVal status As ProductStatus) As Boolean


        ' This constant closes the serial number literal and opens the model literal, so the
        ' quotes around it must stay paired. A Nothing sn or modelFilter becomes an empty literal.
        Const modelWhere As String = "' AND ModelDescription like '"
        Dim sql As String = "select * from products inner join models on products.ModelID=models.ModelID " & _
                            "where SerialNumber='" & EscapeSqlText(sn) & modelWhere + EscapeSqlText(modelFilter) + "' and " + _
                            GetSQLProductStatus(status)

        SendUpdate("Querying Products for serial number '" + sn + "'...")
        Return QueryDB(table, sql, True, CommandBehavior.Default)
    End Function

    ''' <summary>
    ''' Retrieves the list of serial numbers that are "assigned to" the specified ProductModel, and which are "available for manufacturing".
    ''' </summary>
    ''' <param name="table">The list of serial numbers for the specified ProductModel, if found.</param>
    ''' <param name="productModel">The name of the product model to lookup.</param>
    ''' <param name="status">Required ProductStatus</param>
    ''' <param name="accreditedOnly">default False</param>
    ''' <returns>Returns True on success, False otherwise.</returns>
    ''' <remarks></remarks>
    Public Function GetSerialNumberFromModel(ByRef table As DataTable,
                                             ByVal productModel As String,
                                             ByVal status As ProductStatus,
                                             Optional ByVal accreditedOnly As Boolean = False) As Boolean

        If (productModel = Nothing) Then
            Return False
        End If

        ' The inner join with Manufacturing lists only products that have a Manufacturing row.
        Dim sql As String = "SELECT SerialNumber FROM (Products" + _
                            " INNER JOIN Manufacturing ON Products.ProductID=Manufacturing.ProductID)" + _
                            " INNER JOIN Models ON Products.ModelID=Models.ModelID" + _
                            " WHERE ModelDescription='" + EscapeSqlText(productModel) + "'" + _
                            " AND " + _
                            GetSQLProductStatus(status)

        If accreditedOnly Then
            Dim ds_prodSchema As New DataTable
            ' The filter is added only where the Products table has a CalibrationType column.
            ' Without that column accreditedOnly has no effect.
            If GetTableColumnSchema(ds_prodSchema, "Products") = False Then
                Return False
            End If
            If ds_prodSchema.Columns.Contains("CalibrationType") Then
                sql += " AND CalibrationType = " + CInt(CalibrationType.Accredited).ToString()
            End If
        End If

        SendUpdate("Querying Products for serial numbers of '" + productModel + "' based on " + status.ToString() + " status...")
        Return QueryDB(table, sql, True, CommandBehavior.Default)
    End Function

    ''' <summary>
    ''' Retrieves the list of serial numbers that are "assigned to" the specified ProductModel, and which are "available for manufacturing".
    ''' </summary>
    ''' <param name="table">The list of serial numbers for the specified ProductModel, if found.</param>
    ''' <param name="productModel">The name of the product model to lookup.</param>
    ''' <param name="status">Required ProductStatus</param>
    ''' <param name="fwVersion">Required FW Version</param>
    ''' <param name="accreditedOnly">default False</param>
    ''' <returns>Returns True on success, False otherwise.</returns>
    ''' <remarks></remarks>
    Public Function GetSerialNumberFromModelStatusAndFW(ByRef table As DataTable,
                                                        ByVal productModel As String,
                                                        ByVal status As ProductStatus,
                                                        ByVal fwVersion As String,
                                                        Optional ByVal accreditedOnly As Boolean = False) As Boolean

        If (productModel = Nothing) Then
            Return False
        End If

        Dim sql As String = "SELECT SerialNumber, Options FROM (Products" + _
                            " INNER JOIN Manufacturing ON Products.ProductID=Manufacturing.ProductID)" + _
                            " INNER JOIN Models ON Products.ModelID=Models.ModelID" + _
                            " WHERE ModelDescription='" + EscapeSqlText(productModel) + "'" + _
                            " AND " + _
                            GetSQLProductStatus(status)

        ' A blank or whitespace-only firmware version means no firmware filter.
        If String.IsNullOrWhiteSpace(fwVersion) = False Then
            sql += " AND FWVersion='" + EscapeSqlText(fwVersion) + "'"
        End If

        If accreditedOnly Then
            Dim ds_prodSchema As New DataTable
            If GetTableColumnSchema(ds_prodSchema, "Products") = False Then
                Return False
            End If
            If ds_prodSchema.Columns.Contains("CalibrationType") Then
                sql += " AND CalibrationType = " + CInt(CalibrationType.Accredited).ToString()
            End If
        End If

        SendUpdate("Querying Products for serial numbers of '" + productModel + "' based on " + status.ToString() + " status and FW Version " + fwVersion + "...")
        Return QueryDB(table, sql, True, CommandBehavior.Default)
    End Function

    ''' <summary>
    ''' Reports a list of unique Firmware Versions for the given Model Number with a given Status.
    ''' </summary>
    ''' <param name="table">Contains the list after execution.</param>
    ''' <param name="productModel">Target Model Number.</param>
    ''' <param name="status">Target Product Status.</param>
    ''' <param name="serialNumber">An optional S/N.  If used, the list will only reflect products with that S/N.</param>
    ''' <returns></returns>
    Public Function GetUniqueFWVersionFromModelStatusAndSN(ByRef table As DataTable,
                                                        ByVal productModel As String,
                                                        ByVal status As ProductStatus,
                                                        ByVal serialNumber As String) As Boolean

        If (productModel = Nothing) Then
            Return False
        End If

        Dim sql As String = "SELECT DISTINCT FWVersion FROM Products" + _
                            " INNER JOIN Models ON Products.ModelID=Models.ModelID" + _
                            " WHERE ModelDescription='" + EscapeSqlText(productModel) + "'" + _
                            " AND " + _
                            GetSQLProductStatus(status)

        ' A blank or whitespace-only serial number means no serial filter, giving all firmware
        ' versions of the model.
        If String.IsNullOrWhiteSpace(serialNumber) Then
        Else
            sql += " AND SerialNumber='" & EscapeSqlText(serialNumber) & "'"
        End If

        SendUpdate("Querying unique FW Version for Model Number '" + productModel + "' and S/N: " + serialNumber + "...")
        Return QueryDB(table, sql, True, CommandBehavior.Default)
    End Function

    ' Add option 097 or 099 to the option string, according to the calibration type.
    Public Sub UpdateOptionStringWith99or97(ByRef optionString As String, ByVal calibrationType As String)
        ' The match is on the enum member name, which must agree exactly including case. Any other
        ' calibration type leaves optionString unchanged.
        If calibrationType = Adapter.CalibrationType.Accredited.ToString() Then
            AddOptionToOptionString(optionString, "097")
        ElseIf calibrationType = Adapter.CalibrationType.Premium.ToString() Then
            AddOptionToOptionString(optionString, "099")
        End If
    End Sub

    Private Sub AddOptionToOptionString(ByRef optionString As String, ByVal newOption As String)
        ' A Nothing option string becomes just the new option.
        If IsDBNull(optionString) Or optionString Is Nothing Then
            optionString = newOption
        Else
            Dim optionsArr() As String
            optionsArr = optionString.Split({","c, " "c, "/"c}, System.StringSplitOptions.RemoveEmptyEntries)

            ' "NONE", "0" or a string of separators only, such as ", /", counts as having no
            ' options, so the new option replaces it.
            If optionsArr.Length = 0 Or optionString.Trim.ToUpper.Equals("NONE") Or optionString.Trim.Equals("0") Then
                optionString = newOption
            ElseIf optionsArr.Length = 1 And (optionsArr(0).Trim.Equals("0") Or optionsArr(0).Trim.Equals(String.Empty) Or optionsArr(0).ToUpper.Trim.Equals("NONE")) Then
                optionString = newOption
            Else
                ' The first run of separators already in the string is reused. "018/019" plus
                ' "097" gives "018/019/097", and "018, 019" gives "018, 019, 097". A single option
                ' with no separator gets ", ".
                Dim regexMatch As Match = Regex.Match(optionString, "[ ,/]+")
                If regexMatch.Success Then
                    optionString = optionString + regexMatch.Value + newOption
                Else
                    optionString = optionString + ", " + newOption
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Retrieves a list of all test specifications for each ProductOption that match the specified ProductModel.
    ''' If productOptions is Nothing or an empty string, returns specifications for all ProductOptions.
    ''' </summary>
    ''' <param name="table">Data table containing the retrieved list of tests and specifications for the model.</param>
    ''' <param name="productModel">The requested ProductModel.</param>
    ''' <param name="station">Lists only those tests and specs that to be executed on the given station.</param>
    ''' <param name="productOptions">
    ''' Optional string to identify which workflow is required.
    ''' <example>'000,018,019'</example>
    ''' </param>
    ''' <param name="fields">Optional field list.  Defaults to  ModelDescription,Test,Measurement</param>
    ''' <param name="isTested">Optional test only, defaults to "True"</param>
    ''' <returns>Returns True on success, False otherwise.</returns>
    ''' <remarks></remarks>
    Public Function GetAllProductTestSpecifications(ByRef table As DataTable,
                                                    ByVal productModel As String,
                                                    ByVal station As StationType,
                                                    Optional ByVal productOptions As String = "",
                                                    Optional ByVal fields As String = "ModelDescription,Test,Measurement",
                                                    Optional ByVal isTested As Boolean = True) As Boolean
        Dim dt_preFilter As New DataTable

        If ((productModel = Nothing)) Then
            Return False
        End If

        If String.IsNullOrEmpty(fields) Then
            fields = "ModelDescription,Test,Measurement"
        End If

        'Make sure there's a SpecsID if fields are specified & there is no SpecsID
        If (fields.Trim.Equals("*") = False And fields.ToLower.Contains("specsid") = False) Then
            fields += ", Specifications.SpecsID as SpecsID"
        End If

        Dim uncertaintyExtReportID_str As String = "ExtReportID.TestValue"
        If (trans.Type = Transaction.TransactionType.MSAccess) Then
            uncertaintyExtReportID_str = "IIf(IsNumeric(ExtReportID.TestValue), CLng(ExtReportID.TestValue), NULL)"
        End If

        Dim LikeModelList As String = ""
        ' A comma in productModel means several models. "A, B" becomes
        ' "(Models.ModelDescription='A' OR Models.ModelDescription='B' )". Each name is trimmed,
        ' and an empty item between two commas adds a clause matching an empty description.
        If (InStr(productModel, ",") = 0) Then
            'Single Model
            LikeModelList = "Models.ModelDescription='" & EscapeSqlText(productModel.Trim) & "'"
        Else
            'Multiple Models
            Dim models() As String = Split(productModel, ",")
            LikeModelList = "("
            For Each model As String In models
                LikeModelList += "Models.ModelDescription='" & EscapeSqlText(model.Trim) & "' OR "
            Next

            'Delete the last OR (and the space)
            LikeModelList = LikeModelList.Remove(LikeModelList.LastIndexOf("OR "), 3)

            'Terminating parenthesis
            LikeModelList += ")"
        End If


        'Validate productOptions to be sure it has only 0-9, a-z, A-Z, ' ', ';', ',', '!', '/' characters
        'This is for AE DataBase, where productOptions is a string combined by substrings and seperators (Seperators: '; ', ';', ',', '!', ','. '/')
        'The productOptions string may has some substrings like: '000-000'  '(000,018,019)'  'NONE' '(*;*;*)'  etc...
        Dim validCharacters As Match = Regex.Match(productOptions, "[^0-9a-zA-Z ;,!/]")
        If validCharacters.Success() Then
            SendError("Product Options contains invalid character '" & validCharacters.Value & "'")
            Return False
        End If


        ' The joins are nested in parentheses in the style MS Access requires for several joins.
        ' The LEFT JOINs keep tests that have no PredecessorTestID, Uncertainty or UncertaintyUnit
        ' attribute. Each attribute subquery is limited to the same model list.
        Dim sql As String = "SELECT " + fields + _
                            " FROM ((TestResultType INNER JOIN (TestFlow INNER JOIN (TestListModifiers INNER JOIN" + _
                            " (TestGroup INNER JOIN (Models INNER JOIN (((Tests LEFT JOIN " + _
                            "(Select TestAttributes.* from TestAttributes " + _
                            " Inner join Models ON Models.ModelID = TestAttributes.ModelID" + _
                            " WHERE " + LikeModelList + " AND TestAttributes.TestKey = 'PredecessorTestID' )  " + _
                            "AS PredecessorTestID ON tests.testID = PredecessorTestID.testid)" + _
                            " INNER JOIN Specifications ON tests.TestID = Specifications.TestID) INNER" + _
                            " JOIN ModelSpecsJoin ON Specifications.SpecsID = ModelSpecsJoin.SpecsID)" + _
                            " ON Models.ModelID = ModelSpecsJoin.ModelID) ON TestGroup.GroupID =" + _
                            " tests.GroupID) ON TestListModifiers.TestListModID = tests.TestListModID) ON" + _
                            " TestFlow.TestFlowID = tests.TestFlowID) ON TestResultType.ResultTypeID =" + _
                            " tests.ResultTypeID)" + _
                            " Left join (Select TestAttributes.* " + _
                            " from TestAttributes Inner join Models ON Models.ModelID = TestAttributes.ModelID" + _
                            " WHERE " + LikeModelList + _
                            "AND TestAttributes.TestKey = 'Uncertainty')  AS Uncertainty ON tests.TestID = Uncertainty.TestID )" + _
                            "Left join (Select TestAttributes.* " + _
                            " from TestAttributes Inner join Models ON Models.ModelID = TestAttributes.ModelID" + _
                            " WHERE " + LikeModelList + _
                            "AND TestAttributes.TestKey = 'UncertaintyUnit')  AS UncertaintyUnit ON tests.TestID = UncertaintyUnit.TestID WHERE " + LikeModelList + _
                            " AND " & station.ToString & "Test=" + DBBool(isTested, Nothing) + _
                            " ORDER BY " & station.ToString() & "Sequence"


        SendUpdate("Querying tables for " & productModel & " tests and specifications...")

        If (QueryDB(dt_preFilter, sql, True, CommandBehavior.Default) = False) Then
            Return False
        End If

        'The current query gives duplicate rows for Uncertainty and UncertaintyUnit, therefore we need to remove the Tests that have two measurement IDs.
        'It would be better to fix this at the Query level, but Uncertainties are attached to Specs, not Measurements.
        RemoveUncertaintyDuplicate(dt_preFilter)

        'Filter based on product options
        '-------------------------------
        'If the productOptions is given as None change it to 0 for filtering
        If productOptions.ToUpper.Trim = "NONE" Then productOptions = "0" 'NONE or 0 is same 

        ' With no options, table refers to the same DataTable that was filled by the query; no
        ' filtering or copy takes place.
        If (productOptions = "") Then
            table = dt_preFilter
        Else

            FilterDataBasedOnOptionCode(dt_preFilter, table, productOptions, "OptionCode")
        End If

        Return True
    End Function

#End Region

#Region "Private Helpers"
    ''' <summary>
    ''' Doubles single quotes so the value can be placed inside a quoted SQL literal.
    ''' </summary>
    Private Shared Function EscapeSqlText(ByVal value As String) As String
        ' Nothing stays Nothing. Each single quote is doubled, so A'B becomes A''B.
        If value Is Nothing Then
            Return Nothing
        End If
        Return value.Replace("'", "''")
    End Function
#End Region

End Class
