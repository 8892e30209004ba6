Imports System.Text
Imports System.Text.RegularExpressions
Imports Rendalor.DatabaseLibrary
Imports Rendalor.Services

''' <summary>
''' StationManager class to hold all references to the Station Info database in memory
''' </summary>
''' <remarks></remarks>
Public Class StationManager
#Region "Global Declarations"
    Private Shared instance As StationManager
    Private trans As Transaction
    ''' <summary>
    ''' The order of this array sets operator precedence in Evaluate. ";" sits at index 0 and
    ''' "," at index 1, so "," binds tighter than ";".
    ''' </summary>
    Private _operators() As String = {";", ","}
    ''' <summary>
    ''' Holder of all station assets located in the local (access) station info database in memory.
    ''' </summary>
    ''' <remarks>All the assets in this dictionary has no Calibration Date Required, or the Cal is not expired.
    ''' </remarks>
    Private stationAssets As Dictionary(Of String, List(Of AssetInfo))
    ''' <summary>Holds all assets currently allocated per running test</summary>
    Private assetsInUse As Dictionary(Of String, List(Of String))
    ''' <summary>
    ''' Maps each asset group name to its tracking expression.
    ''' </summary>
    Private assetGroups As Dictionary(Of String, String)
    ''' <summary>
    ''' Asset numbers claimed during a single Evaluate call.
    ''' </summary>
    Private trackGrpAssets As List(Of String)
    Private filename As String
    Private Shared gpibEquipmentWithoutIDN As New List(Of String)

    ''' <summary>
    ''' InterfaceType holds a boxed enum value, so it is compared with Object.Equals.
    ''' </summary>
    Public Structure AssetInfo
        Dim AssetNumber As String
        Dim ModelNumber As String
        Dim Group As String
        Dim Manufacturer As String
        Dim Description As String
        Dim InterfaceType As System.Enum
        Dim Address As String

        Dim IsCharacterized As Boolean
        Dim CertificateType As String
    End Structure
#End Region

#Region "Public Methods"
    Public Shared Function GetInstance() As StationManager
        If instance Is Nothing Then
            instance = New StationManager
            Return instance
        Else
            Return instance
        End If
    End Function
    ''' <summary>
    ''' The database file must exist before the Transaction opens it, and the column must exist
    ''' before the backfill writes to it.
    ''' </summary>
    Private Sub New()
        ' app-level station data, the assets information are not frequently updated.
        ' it changes only when asset utility is being used to update assets, or automatically added during system.
        filename = GeStationDataMdbPath()
        If Not IO.File.Exists(filename) Then
            CreateStationDB(filename)
        End If

        trans = New Transaction(filename)
        Dim builder As New Builder
        ' The backfill runs only when this call reports True, so existing CertificateType
        ' values are not overwritten.
        If builder.AddColumnForAccessDBIfDoesNotExist(filename, "Assets", "CertificateType", "TEXT(20)") Then
            Try
                Dim dtAsset As New DataTable
                trans.QueryRecordFromTable(dtAsset, "SELECT * FROM Assets", CommandBehavior.Default)
                Dim certType As String
                For i As Integer = 0 To dtAsset.Rows.Count - 1
                    certType = CertNameNone()
                    ' The default is None when calibration is not required and Required when
                    ' it is. A record from METrack replaces that only when exactly one row
                    ' comes back.
                    If CBool(dtAsset.Rows(i)("IsCalRequired")) Then
                        certType = CertNameRequired()
                        If My.Settings.UseMETrack Then
                            Dim adapter As New MTrackAdapter
                            Dim dtTemp As New DataTable
                            If adapter.GetLatestAssetInformation(dtTemp, CStr(dtAsset.Rows(i)("AssetNumber"))) AndAlso dtTemp.Rows.Count = 1 Then
                                certType = modGlobal.GetCertificateType(dtTemp.Rows(0))
                            End If
                        End If
                    End If
                    ' Doubling single quotes keeps the values inside their SQL literals.
                    trans.UpdateRecordInTable("Assets", "CertificateType='" & Replace(certType, "'", "''") & "'", "AssetNumber='" & Replace(dtAsset.Rows(i)("AssetNumber").ToString, "'", "''") & "'")
                Next
            Catch ex As Transaction.TransactionException
                ' Rows updated before the failure keep their new value. The constructor
                ' carries on.
                MsgBox("FAILED to update Asset Accreditation information!  Please open Asset Utility and update Assets manually!")
            End Try
        End If

        ' LoadAssetGroups fills assetGroups, so the dictionaries must be created first.
        assetsInUse = New Dictionary(Of String, List(Of String))
        stationAssets = New Dictionary(Of String, List(Of AssetInfo))
        assetGroups = New Dictionary(Of String, String)
        trackGrpAssets = New List(Of String)
        LoadAssetGroups()
    End Sub

    ''' <summary>
    ''' Splits on "(", ")", ";" and "," and keeps each of them as its own token. Example:
    ''' "(a;b),c" gives "(", "a", ";", "b", ")", ",", "c". Names are not trimmed.
    ''' </summary>
    Public Function GetTokens(ByVal expression As String) As List(Of String)
        Dim operators As String = "();,"
        Dim tokens As New List(Of String)
        Dim sb As New StringBuilder

        For Each c As Char In expression
            If operators.IndexOf(c) >= 0 Then
                If sb.Length > 0 Then
                    tokens.Add(sb.ToString)
                    sb.Length = 0
                End If
                tokens.Add(c.ToString)
            Else
                sb.Append(c)
            End If
        Next

        If sb.Length > 0 Then
            tokens.Add(sb.ToString)
        End If

        Return tokens
    End Function


    ''' <summary>
    ''' On entry, index must point at a "(". On return it points one past the matching ")".
    ''' Nested parentheses are kept in the result. Example: ( a ; ( b ) ) returns "a;(b)". If
    ''' the list runs out first, this throws.
    ''' </summary>
    Public Function GetSubExpression(ByVal tokens As List(Of String), ByRef index As Integer) As String
        Dim subExpr As New StringBuilder
        Dim parenlevels As Integer = 1
        index += 1

        Do While index < tokens.Count And parenlevels > 0
            Dim token As String = tokens.Item(index)
            If tokens.Item(index) = "(" Then
                parenlevels += 1
            End If
            If tokens.Item(index) = ")" Then
                parenlevels -= 1
            End If

            If parenlevels > 0 Then
                subExpr.Append(token)
            End If

            index += 1
        Loop

        If (parenlevels > 0) Then
            Throw New System.ArgumentException("Mis-matched parentheses in expression")
        End If

        Return subExpr.ToString
    End Function

    ''' <summary>
    ''' Evaluates a group tracking expression against the assets of model. The expression must
    ''' hold at least one operand; if it holds none, the final Pop runs on an empty stack and
    ''' throws.
    ''' </summary>
    Public Function Evaluate(ByVal expression As String, ByVal model As String) As Integer
        Dim _tokens As List(Of String) = GetTokens(expression)
        Dim operandStack As New Stack(Of Integer)
        Dim operatorStack As New Stack(Of String)
        Dim i As Integer = 0

        Do While i < _tokens.Count
            Dim token As String = _tokens.Item(i)

            If token = "(" Then
                ' GetSubExpression moves i past the matching ")". That is why this branch does
                ' not add 1 to i.
                Dim subExpr As String = GetSubExpression(_tokens, i)
                operandStack.Push(Evaluate(subExpr, model))
            ElseIf token = ")" Then
                Throw New System.ArgumentException("Mis-matched parentheses in expression")
            Else
                If Array.IndexOf(_operators, token) >= 0 Then

                    ' A waiting "," is popped only when a ";" arrives, so "," binds tighter.
                    ' Example: "a;b,c" evaluates as a And (b Or c). Operators of the same kind
                    ' are not popped here; they are applied right to left, which gives the
                    ' same result for And and Or.
                    While operatorStack.Count > 0 AndAlso Array.IndexOf(_operators, token) < Array.IndexOf(_operators, operatorStack.Peek())
                        Dim op As String = operatorStack.Pop()
                        Dim arg2 As Integer = operandStack.Pop()
                        Dim arg1 As Integer = operandStack.Pop()
                        operandStack.Push(PerformOperation(arg1, arg2, op))
                    End While
                    operatorStack.Push(token)
                Else
                    ' Every operand name becomes 0 or 1 from IsAssetAvailable. Each operand
                    ' claims one more asset of the group, so an expression with three operands
                    ' needs three distinct assets to score 1.
                    operandStack.Push(IsAssetAvailable(token, model))
                End If

                i += 1
            End If
        Loop

        Do While operatorStack.Count > 0
            Dim op As String = operatorStack.Pop()
            Dim arg2 As Integer = operandStack.Pop()
            Dim arg1 As Integer = operandStack.Pop()
            operandStack.Push(PerformOperation(arg1, arg2, op))
        Loop

        Return operandStack.Pop()
    End Function

    Public Function PerformOperation(ByVal arg1 As Integer, ByVal arg2 As Integer, ByVal op As String) As Integer
        ' Operands are only ever 0 or 1, so the bitwise And and Or here act as logical AND and
        ' OR.
        If op = ";" Then Return (arg1 And arg2)
        Return (arg1 Or arg2)
    End Function

    Public Function IsAssetAvailable(ByVal asset As String, ByVal model As String) As Integer
        ' The asset argument is not consulted. Each call takes the next asset in this model's
        ' list that trackGrpAssets has not yet claimed. The model key must already be in
        ' stationAssets, or Item throws.
        For Each item As AssetInfo In stationAssets.Item(model)
            If Not trackGrpAssets.Contains(item.AssetNumber) Then
                trackGrpAssets.Add(item.AssetNumber)
                Return 1
            End If
        Next
        ' Full(Entire) group of assets of the same type not available
        Return 0
    End Function


    ''' <summary>
    ''' Find equipment of the types specified in setupIDs 
    ''' If one or more asset missing/in-use/not available in the station, return false.  
    ''' If all assets are found, allocate the assets and output asset descriptions to assets parameter.
    ''' </summary>
    ''' <param name="setupIDs"></param>
    ''' <param name="assets"></param>
    ''' <param name="failureReason"></param>
    ''' <returns></returns>
    ''' <remarks>1. Group assets where each test component can be found either as a model or as an asset group.
    ''' 2. When a test component matches an asset group name, allocate all of the assets in the group.
    ''' 3. When a test component matches a model name from Assets table, allocate an asset and remove it from the current available-to-use list</remarks>
    Public Function AllocateAssets(ByVal setupIDs As Dictionary(Of Long, String), _
                                   ByRef assets As Dictionary(Of Long, List(Of List(Of Object))), _
                                   ByRef failureReason As String) As Boolean
        ' Attribute - setuptIDs: A Dictionary of setting IDs and dictionary of test components.  Usually a setup has 1 setting ID and has n number of tokens, or connector aliases.
        ' Attribute - assets: output value storing valid asset pattern models and its assets
        Dim equipPatterns As New Dictionary(Of String, Integer)
        Dim inUseEquipment As New Dictionary(Of String, List(Of List(Of Object)))
        Dim assetsFromPattern As List(Of StationManager.AssetInfo) 'List of available assets for the test component/token
        Dim gotAssets As Boolean     ' 'assetsFromPattern' is a group asset... need not request selecting which asset until all tokens from a setup is checked.
        Dim AssetsAllocated As List(Of Object)

        ' A setup with bad characters or adjacent separators fails before any asset is
        ' checked.
        If Not ProcessEquipmentPatterns(setupIDs, equipPatterns, failureReason) Then
            Return False
        End If

        Dim requiredEquipment As New List(Of frmSelectEquipment.SelectEquipmentInfo)

        Try
            ' Equipment are found in the station asset manager.  Assign/allocate any required equipment.
            For Each equipment As KeyValuePair(Of String, Integer) In equipPatterns
                assetsFromPattern = New List(Of StationManager.AssetInfo)
                gotAssets = False
                ' gotAssets comes back True only for a group, and it is reset before each
                ' pattern.
                If Not IsEquipmentAvailable(equipment.Key, assetsFromPattern, gotAssets, failureReason) Then
                    Return False
                End If

                If inUseEquipment.ContainsKey(equipment.Key) Then
                    failureReason = "Key " & equipment.Key & " was already in 'inUseEquipment' dictionary"
                    Return False
                Else
                    inUseEquipment.Add(equipment.Key, New List(Of List(Of Object)))
                End If

                ' A group needs every one of its assets free. If it fails partway, the assets
                ' already marked stay recorded for this thread until ReleaseAssets runs.
                If gotAssets Then
                    For Each asset As StationManager.AssetInfo In assetsFromPattern
                        If Not IsAssetInUse(asset.AssetNumber) Then
                            AssetsAllocated = Nothing
                            MarkAssetAsUsed(asset, AssetsAllocated)
                            inUseEquipment.Item(equipment.Key).Add(AssetsAllocated)
                        Else
                            failureReason = "Required asset in asset group is being used: " & asset.AssetNumber
                            Return False
                        End If
                    Next
                Else
                    ' Find available equipment in the list of model numbers.  
                    ' The list is in priority order.
                    Dim firstAssetList As New List(Of StationManager.AssetInfo)

                    ' Test if any equipment is available and connected.
                    For Each asset As StationManager.AssetInfo In assetsFromPattern
                        If Not IsAssetInUse(asset.AssetNumber) Then
                            Dim info As Object = Nothing
                            If Object.Equals(GetInterfaceType("None"), asset.InterfaceType) Or _
                                Object.Equals(GetInterfaceType("Other"), asset.InterfaceType) Then
                                ' equipment without remote interface type can't be checked for connection; assume it's available.
                                firstAssetList.Add(asset)
                            ElseIf IsUSBPowerSensor(asset.ModelNumber) Then
                                If testExecutive.ReadUSBPowerSensorInfo(asset.InterfaceType, asset.Address, info) Then
                                    firstAssetList.Add(asset)
                                Else
                                    failureReason = failureReason & asset.AssetNumber & " (Disconnected)" & vbCrLf
                                End If
                            Else
                                If testExecutive.ReadDUTInfo(asset.InterfaceType, asset.Address, info) Then
                                    firstAssetList.Add(asset)
                                Else
                                    failureReason = failureReason & asset.AssetNumber & " (Disconnected)" & vbCrLf
                                End If
                            End If
                        Else
                            failureReason = failureReason & asset.AssetNumber & " (In-use)" & vbCrLf
                        End If
                    Next

                    If equipment.Value > firstAssetList.Count Then
                        failureReason = failureReason & "There are not enough Assets of Pattern: " & equipment.Key & " available to run this test."
                        Return False
                    Else
                        ' When enough assets are free, the per-asset "(Disconnected)" and
                        ' "(In-use)" notes are thrown away.
                        failureReason = ""
                    End If

                    If equipment.Value = firstAssetList.Count Then
                        For Each asset As StationManager.AssetInfo In firstAssetList
                            AssetsAllocated = Nothing
                            MarkAssetAsUsed(asset, AssetsAllocated)
                            inUseEquipment.Item(equipment.Key).Add(AssetsAllocated)
                        Next
                    Else
                        ' More equipment is available than required; let the user select which to use.
                        Dim equipmentInfo As New frmSelectEquipment.SelectEquipmentInfo
                        equipmentInfo.AssetInfoList = firstAssetList
                        equipmentInfo.Count = equipment.Value
                        ' Here Count is greater than equipment.Value, and that value is at
                        ' least 1, so item 0 always exists.
                        equipmentInfo.Description = firstAssetList(0).Description
                        equipmentInfo.ModelNumber = equipment.Key
                        requiredEquipment.Add(equipmentInfo)
                    End If
                End If
            Next

            ' If all equip are found, prompt user to select any special test equipment that will be used for this test
            If requiredEquipment.Count > 0 Then
                Dim requestedEquipment As New List(Of List(Of AssetInfo))
                Dim frmSelect As New frmSelectEquipment(requiredEquipment, requestedEquipment)
                ' The yellow light stays on only while the dialog waits for the operator.
                testExecutive.SetTrafficLightOn(frmMain.TrafficLightColor.Yellow)
                Dim result As MsgBoxResult = frmSelect.ShowDialog()
                testExecutive.SetTrafficLightOff()


                If result = MsgBoxResult.Cancel Then
                    failureReason = "User cancelled selecting equipment"
                    Return False
                End If

                Dim i As Integer = 0
                For Each newAssets As List(Of StationManager.AssetInfo) In requestedEquipment
                    ' The form fills requestedEquipment in the same order as
                    ' requiredEquipment. The index i relies on that order to pair each
                    ' selection with its key.
                    Dim requestedEquip As frmSelectEquipment.SelectEquipmentInfo = requiredEquipment.Item(i)
                    Dim setupID As String = requestedEquip.ModelNumber
                    For Each asset As StationManager.AssetInfo In newAssets
                        AssetsAllocated = Nothing
                        MarkAssetAsUsed(asset, AssetsAllocated)
                        inUseEquipment.Item(setupID).Add(AssetsAllocated)
                    Next
                    i += 1
                Next
            End If
        Catch ex As Exception
            ' Any exception during allocation becomes the failure reason. Assets marked before
            ' it stay recorded for this thread.
            failureReason = ex.Message
            Return False
        End Try

        ' Now we got all the assets we need, now, map the assets from inUseEquipment dictionary into a SetupID vs List of List(Of Obj) dictionary!
        assets = New Dictionary(Of Long, List(Of List(Of Object)))
        For Each setupID As Long In setupIDs.Keys
            ' A setup with no equipment pattern maps to Nothing, not to an empty list.
            If String.IsNullOrEmpty(setupIDs.Item(setupID)) Then
                assets.Add(setupID, Nothing)
            Else
                assets.Add(setupID, New List(Of List(Of Object)))
                Dim tokenList As New Dictionary(Of String, Integer)
                ' Tokens are split on ";" only, so a "," alternative such as "X,Y" stays as
                ' one key. They are trimmed the same way as in ProcessEquipmentPatterns, so
                ' they match the inUseEquipment keys.
                For Each token As String In Strings.Split(setupIDs.Item(setupID), ";")
                    token = token.Trim
                    ' Assign count of # of tokens with same name (unlikely but available!)
                    If Not tokenList.ContainsKey(token) Then
                        tokenList.Add(token, 0)
                    End If

                    If assetGroups.ContainsKey(token) Then ' Equip is an asset group; add all of its assets
                        For Each asset As List(Of Object) In inUseEquipment(token)
                            assets(setupID).Add(asset)
                        Next
                    Else
                        ' The nth use of a model token in a setup takes the nth asset
                        ' allocated for it. Example: "A;A;B" maps to A(0), A(1), B(0). The
                        ' index stays in range because inUseEquipment holds the largest count
                        ' over all setups.
                        assets(setupID).Add(inUseEquipment(token).Item(tokenList(token)))
                    End If
                    tokenList(token) += 1
                Next
            End If
        Next

        Return True
    End Function


    Private Function ProcessEquipmentPatterns(ByVal setupIDs As Dictionary(Of Long, String), _
                                              ByRef requiredEquipmentClassCount As Dictionary(Of String, Integer), _
                                              ByRef failureReason As String) As Boolean
        ' Iterate thru all setup info required tokens.
        ' Attribute 
        '     - setupIDs: List of setup IDs and list of tokens
        ' Output Attribute
        '     - requiredEquipmentClassCount: Maximum # of "token" keyword in a setup where a step uses the keywords.
        '     - failureReason: 
        For Each setupID As Long In setupIDs.Keys
            If Not String.IsNullOrEmpty(setupIDs.Item(setupID)) Then
                If Not IsEquipmentValid(setupIDs.Item(setupID)) Then
                    failureReason = "Unrecognized characters or format in Equipment pattern:" & vbCrLf & _
                        setupIDs.Item(setupID)

                    Return False
                Else
                    Dim equipPatterns As New Dictionary(Of String, Integer)
                    For Each equip As String In Strings.Split(setupIDs.Item(setupID), ";")
                        equip = equip.Trim
                        If equipPatterns.ContainsKey(equip) Then
                            equipPatterns.Item(equip) += 1
                        Else
                            equipPatterns.Add(equip, 1)
                        End If
                    Next

                    For Each item As KeyValuePair(Of String, Integer) In equipPatterns
                        ' Each key keeps the largest count found in any single setup, not the
                        ' sum over all setups. Every setup then draws from the same allocated
                        ' assets. Example: "A;A;B" and "A" give A=2 and B=1.
                        If requiredEquipmentClassCount.ContainsKey(item.Key) Then ' GLobal -all setups' max equip count to make sure all of them can be fulfilled.
                            If item.Value > requiredEquipmentClassCount.Item(item.Key) Then
                                requiredEquipmentClassCount.Item(item.Key) = item.Value
                            End If
                        Else
                            requiredEquipmentClassCount.Add(item.Key, item.Value)
                        End If
                    Next
                End If
            End If
        Next

        Return True
    End Function

    Private Sub MarkAssetAsUsed(ByVal asset As AssetInfo, ByRef infoToList As List(Of Object))
        ' assets known to be available.  OK to mark as in-use
        infoToList = New List(Of Object)
        ' Consumers read this list by position: model, interface type, address, asset number,
        ' characterized flag, manufacturer.
        infoToList.Add(asset.ModelNumber)
        infoToList.Add(asset.InterfaceType)
        infoToList.Add(asset.Address)
        infoToList.Add(asset.AssetNumber)
        infoToList.Add(asset.IsCharacterized)
        infoToList.Add(asset.Manufacturer)

        ' In-use assets are tracked per thread name. The calling thread must have a name,
        ' because a Nothing key throws in Dictionary.
        If Not assetsInUse.ContainsKey(Threading.Thread.CurrentThread.Name) Then
            assetsInUse.Add(System.Threading.Thread.CurrentThread.Name, Nothing)
        End If
        ' ReleaseAssets leaves the entry as Nothing, so the list is created again here.
        If assetsInUse.Item(System.Threading.Thread.CurrentThread.Name) Is Nothing Then
            assetsInUse.Item(System.Threading.Thread.CurrentThread.Name) = New List(Of String)
        End If
        assetsInUse.Item(System.Threading.Thread.CurrentThread.Name).Add(asset.AssetNumber)
    End Sub

    ''' <summary>
    ''' Find equipment in the station setup.  The equipment name may be an asset group, 
    ''' in which case the function sets the isAssetGroup flag.
    ''' </summary>
    ''' <param name="equipmentPattern"></param>
    ''' <param name="availAssets"></param>
    ''' <param name="isAssetGroup"></param>
    ''' <param name="failureReason"></param>
    ''' <returns></returns>
    ''' <remarks>This function finds all the assets available in the station and return thru availAssets parameter.  
    ''' - If equipmentPattern is equal to a group name in the station assets, then this function Evaluates the tracking
    ''' expression tied to the group name defined in the assetGroups local variable.  If Evaluate returns 0, 
    ''' the group is cached as not available.
    ''' - If equipmentPattern is a model name, function will return the matching assets from the Assets table. The "isAssetGroup"
    ''' parameter - expected value using this combination of return values and meaning - 
    ''' A) Return True, isAssetGroup=True    'equipment is an asset group
    ''' B) Return True, isAssetGroup=False   'equipment is a model
    ''' C) Return False                      'equipment wasn't found in this station</remarks>
    Public Function IsEquipmentAvailable(ByVal equipmentPattern As String, _
                                         Optional ByRef availAssets As List(Of AssetInfo) = Nothing, _
                                         Optional ByRef isAssetGroup As Boolean = False, _
                                         Optional ByRef failureReason As String = "") As Boolean
        Dim asset As String
        Dim assetByPattern As List(Of AssetInfo)
        availAssets = New List(Of AssetInfo)

        For Each asset In Strings.Split(equipmentPattern, ",")
            ' If more than 1 equipment type is available to accomplish a test, it's known as an AssetGroup.  
            ' Each assetGroup has a tracking expression.

            If stationAssets.ContainsKey(asset) Then
                ' A cached Nothing means not found or not available. In that case isAssetGroup
                ' keeps the value it came in with.
                If stationAssets(asset) IsNot Nothing Then
                    availAssets.AddRange(stationAssets.Item(asset).ToArray)
                    If assetGroups.ContainsKey(asset) Then
                        isAssetGroup = True
                    Else
                        isAssetGroup = False
                    End If
                End If
            Else
                assetByPattern = New List(Of StationManager.AssetInfo)
                If Not FindAsset(asset, assetByPattern, isAssetGroup) Then
                    ' A pattern that was not found is cached as Nothing. It is not queried
                    ' again until ClearStationAssets runs.
                    stationAssets.Add(asset, Nothing)
                    Continue For
                Else
                    stationAssets.Add(asset, assetByPattern)
                    availAssets.AddRange(stationAssets.Item(asset).ToArray)
                    If isAssetGroup Then
                        ' Every group found through the AssetGroup column needs a tracking
                        ' expression in assetGroups. If it has none, Item throws.
                        If Me.Evaluate(assetGroups.Item(asset), asset) = 0 Then
                            availAssets.RemoveRange(availAssets.Count - assetByPattern.Count, assetByPattern.Count)
                            stationAssets.Remove(asset)
                            stationAssets.Add(asset, Nothing)
                        End If
                        ' Claims are kept only for one evaluation. Clearing them lets the next
                        ' group start from its full list.
                        trackGrpAssets.Clear()
                    End If
                End If
            End If

            ' The "," alternatives after a group are not examined.
            If isAssetGroup Then
                Exit For    ' Stop once assetGroup is fulfilled
            End If
        Next 'equipment

        ' This fails only when none of the "," alternatives gave any asset.
        If availAssets.Count = 0 Then
            failureReason = "Couldn't find '" & equipmentPattern & "' in Station Asset database!  Please use 'Asset Utility' tool (under 'Utilities' menu) to add the required equipment/component to the Station Asset database."
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' The entry is set to Nothing, not removed. IsAssetInUse skips it and MarkAssetAsUsed
    ''' creates it again.
    ''' </summary>
    Public Sub ReleaseAssets()
        ' assets in local variables no longer required but should be freed to other sequence threads
        assetsInUse.Item(Threading.Thread.CurrentThread.Name) = Nothing
    End Sub
    ''' <summary>
    ''' After clearing, the next lookup queries the database again, applies the calibration
    ''' filter again and re-evaluates groups.
    ''' </summary>
    Public Sub ClearStationAssets()
        ' Clean up the stationAssets database located in memory.  This is required when sequence is done.
        stationAssets.Clear()
    End Sub

    Public Function GetRemoteStationEquipment(ByRef remoteEquip As List(Of AssetInfo)) As Boolean
        Dim dtAssets As New DataTable
        Dim strSQL As String = "SELECT * FROM Assets WHERE (RemoteInterfaceType <> 'None' AND RemoteInterfaceType <> 'Other')"
        Try
            trans.QueryRecordFromTable(dtAssets, strSQL, CommandBehavior.Default)
        Catch ex As Transaction.TransactionException
            MsgBox(ex.TransactionString & vbCrLf & ex.ToString, MsgBoxStyle.Exclamation, "Unable to Get Remote Equipment")
            Return False
        End Try

        remoteEquip = New List(Of AssetInfo)
        ' remoteEquip is left unchanged when the query fails. It is an empty list when the
        ' query returns no rows.
        If dtAssets.Rows.Count = 0 Then
            Return True     ' query success but no rows!
        Else
            Return ConvertTableToAssetInfoList(dtAssets, remoteEquip)
        End If
    End Function

    Public Function IsAssetInUse(ByVal assetNumber As String) As Boolean
        ' Scan the assetsInUse dictionary to see if an available asset is being used!
        For Each pair As KeyValuePair(Of String, List(Of String)) In assetsInUse
            If pair.Value Is Nothing Then
                Continue For
            End If
            ' Scan list of assets used by a Thread
            For Each item As String In pair.Value
                ' Numbers are compared trimmed, so padding stored in the database does not
                ' hide a match.
                If item.Trim = assetNumber.Trim Then
                    Return True
                End If
            Next
        Next

        Return False
    End Function
#End Region

#Region "Private methods"
    Private Sub CreateStationDB(ByVal filename As String)
        ' Creates an empty Access Database in the CurrentPath + DB name

        Dim ds As New DataSet

        ' Make the Assets table
        ds.Tables.Add(New DataTable("Assets"))

        ' Make the CharData table
        ds.Tables.Add(New DataTable("CharData"))

        ' Make the CharDataInfo table
        ds.Tables.Add(New DataTable("CharDataInfo"))

        ' Make the Assets table columns
        ds.Tables("Assets").Columns.Add(MakeDBColumn("AssetID", GetType(Integer), False, True, True))
        ds.Tables("Assets").Columns.Add(MakeDBColumn("AssetNumber", GetType(String), False, False, False, 16))
        ds.Tables("Assets").Columns.Add(MakeDBColumn("ModelNumber", GetType(String), False, False, False, 20))
        ds.Tables("Assets").Columns.Add(MakeDBColumn("AssetGroup", GetType(String), True, False, False, 20))
        ds.Tables("Assets").Columns.Add(MakeDBColumn("Manufacturer", GetType(String), True, False, False, 50))
        ds.Tables("Assets").Columns.Add(MakeDBColumn("Description", GetType(String), True, False, False, 255))
        ds.Tables("Assets").Columns.Add(MakeDBColumn("SerialNumber", GetType(String), True, False, False, 20))
        ds.Tables("Assets").Columns.Add(MakeDBColumn("IsCalRequired", GetType(Boolean), False))
        ds.Tables("Assets").Columns.Add(MakeDBColumn("IsCharacterized", GetType(Boolean), False))
        ds.Tables("Assets").Columns.Add(MakeDBColumn("CalDueDate", GetType(DateTime), True))
        ds.Tables("Assets").Columns.Add(MakeDBColumn("RemoteInterfaceType", GetType(String), False, False, False, 20))
        ds.Tables("Assets").Columns.Add(MakeDBColumn("InterfaceAddress", GetType(String), True, False, False, 50))
        ' The 20-character length matches the TEXT(20) column that the constructor adds to
        ' older databases.
        ds.Tables("Assets").Columns.Add(MakeDBColumn("CertificateType", GetType(String), False, False, False, 20))

        ' Make the CharData table columns
        ds.Tables("CharData").Columns.Add(MakeDBColumn("CharID", GetType(Integer), False, True, True))
        ds.Tables("CharData").Columns.Add(MakeDBColumn("Frequency", GetType(Double), False))
        ds.Tables("CharData").Columns.Add(MakeDBColumn("Magnitude", GetType(Double), False))
        ds.Tables("CharData").Columns.Add(MakeDBColumn("InfoID", GetType(Integer), False))
        ds.Tables("CharData").Columns.Add(MakeDBColumn("EffectiveEfficiency", GetType(Double), True))
        ds.Tables("CharData").Columns.Add(MakeDBColumn("CalibrationFactor", GetType(Double), True))
        ds.Tables("CharData").Columns.Add(MakeDBColumn("Phase", GetType(Double), True))
        ds.Tables("CharData").Columns.Add(MakeDBColumn("S11Mag", GetType(Double), True))
        ds.Tables("CharData").Columns.Add(MakeDBColumn("S11Phase", GetType(Double), True))
        ds.Tables("CharData").Columns.Add(MakeDBColumn("S12Mag", GetType(Double), True))
        ds.Tables("CharData").Columns.Add(MakeDBColumn("S12Phase", GetType(Double), True))
        ds.Tables("CharData").Columns.Add(MakeDBColumn("S21Mag", GetType(Double), True))
        ds.Tables("CharData").Columns.Add(MakeDBColumn("S21Phase", GetType(Double), True))
        ds.Tables("CharData").Columns.Add(MakeDBColumn("S22Mag", GetType(Double), True))
        ds.Tables("CharData").Columns.Add(MakeDBColumn("S22Phase", GetType(Double), True))
        ds.Tables("CharData").Columns.Add(MakeDBColumn("Parameter1", GetType(String), True, False, False, 50))
        ds.Tables("CharData").Columns.Add(MakeDBColumn("Parameter2", GetType(String), True, False, False, 50))
        ds.Tables("CharData").Columns.Add(MakeDBColumn("Parameter3", GetType(String), True, False, False, 50))
        ds.Tables("CharData").Columns.Add(MakeDBColumn("Parameter4", GetType(String), True, False, False, 50))
        ds.Tables("CharData").Columns.Add(MakeDBColumn("Parameter5", GetType(String), True, False, False, 50))

        ' Make the CharDataInfo columns
        ds.Tables("CharDataInfo").Columns.Add(MakeDBColumn("InfoID", GetType(Integer), False, True, True))
        ds.Tables("CharDataInfo").Columns.Add(MakeDBColumn("AssetID", GetType(Integer), False))
        ds.Tables("CharDataInfo").Columns.Add(MakeDBColumn("DateCharacterized", GetType(DateTime), False))

        ' Create the database with all of the required columns
        Dim builder As New Builder
        If Not builder.CreateAccessDBFromDataset(ds, filename) Then
            ' On failure only a message is shown. The constructor still goes on to open the
            ' file.
            MsgBox("Could not create local StationInfo database", MsgBoxStyle.Critical, "StationInfo Database")
        End If
    End Sub


    Private Function MakeDBColumn(ByVal name As String, ByVal type As Type, Optional ByVal _
            isNullable As Boolean = True, Optional ByVal isPrimaryKey As Boolean = False, Optional ByVal _
            isAutoIncrement As Boolean = False, Optional ByVal stringLength As Integer = 255) As DataColumn

        Dim dc As DataColumn
        ' Make sure a type was specified
        If (type IsNot Nothing) Then
            dc = New DataColumn(name, type)
        Else
            MsgBox("Type not specified for column", MsgBoxStyle.Critical, "Failed to Make Column")
            Return Nothing
        End If

        ' Set attributes
        dc.AllowDBNull = isNullable
        dc.AutoIncrement = isAutoIncrement
        ' Primary key is expressed only as a Unique constraint on the column.
        dc.Unique = isPrimaryKey

        ' If the type is a string, then define the string length
        If (type Is GetType(System.String)) Then
            ' The length limit applies only to string columns. It defaults to 255.
            dc.MaxLength = stringLength
        End If

        Return dc
    End Function

    Private Function FindAsset(ByVal model As String, _
                               ByRef asset As List(Of AssetInfo), _
                               ByRef isAssetGroup As Boolean) As Boolean
        Dim dtAssets As New DataTable
        Dim aggStr As String = ""
        ' Assets that need calibration are hidden unless their due date is after today. This
        ' filter applies only when asset tracking is on and the mode is Normal.
        If My.Settings.AssetTracking And appMode = ApplicationModeEnum.Normal Then
            aggStr = " AND (IsCalRequired=False OR CalDueDate > #" & ConvertDateToStringAccess(Today) & "#)"
        End If
        ' LIKE lets the "%" and "_" accepted by IsEquipmentValid act as wildcards. Doubling
        ' each quote keeps the model name inside the SQL literal.
        Dim strSQL As String = "SELECT * FROM Assets WHERE ModelNumber LIKE '" & Replace(model, "'", "''") & "'" & aggStr
        Try
            trans.QueryRecordFromTable(dtAssets, strSQL, CommandBehavior.Default)
        Catch ex As Transaction.TransactionException
            ' A query failure is reported the same way as "not found".
            Return False
        End Try
        If dtAssets.Rows.Count = 0 Then
            ' The group is looked up only when no model matched. Ordering by AssetID fixes the
            ' order in which group assets are claimed by Evaluate.
            strSQL = "SELECT * FROM Assets WHERE AssetGroup='" & Replace(model, "'", "''") & "'" & aggStr & " ORDER BY AssetID"
            Try
                trans.QueryRecordFromTable(dtAssets, strSQL, CommandBehavior.Default)
            Catch ex As Transaction.TransactionException
                Return False
            End Try
            If dtAssets.Rows.Count = 0 Then
                Return False    ' Query success but no rows! asset not found
            End If
            isAssetGroup = True     ' Is a group name!
        End If
        ConvertTableToAssetInfoList(dtAssets, asset)
        Return True
    End Function

#End Region

#Region "Public Shared Methods"
    Public Function IsEquipmentValid(ByVal requiredEquipment As String) As Boolean
        ' Allowed characters are letters, digits, ".", ";", ",", "%", "_", "-" and "/". Spaces
        ' and parentheses are rejected.
        Dim m As Match = Regex.Match(requiredEquipment, "[^0-9a-zA-Z.;,%_\-/]")
        If m.Success Then
            Return False
        End If

        ' Rejects empty entries between separators. Example: "A;;B" and "A,;B" both fail.
        Dim m2 As Match = Regex.Match(requiredEquipment, "[;,]\s*[;,]")
        If m2.Success Then
            Return False
        End If

        Return True
    End Function

    Public Shared Function DoesEquipmentReturnIDN(ByVal address As String) As Boolean
        If gpibEquipmentWithoutIDN Is Nothing Then
            Return True
        End If
        ' Matching is exact on the address string.
        For Each addy As String In gpibEquipmentWithoutIDN
            If addy = address Then
                Return False
            End If
        Next
        Return True
    End Function
    Public Shared Sub AddNonIDNEquipment(ByVal address As String)
        ' The list is Shared, so entries apply to every StationManager and stay until
        ' ClearNonIDNEquipment.
        gpibEquipmentWithoutIDN.Add(address)
    End Sub
    Public Shared Sub ClearNonIDNEquipment()
        gpibEquipmentWithoutIDN.Clear()
    End Sub
#End Region

#Region "Private Methods"
    Private Function ConvertTableToAssetInfoList(ByVal table As DataTable, ByRef assetList As List(Of AssetInfo)) As Boolean
        If assetList Is Nothing Then
            assetList = New List(Of AssetInfo)
        Else
            assetList.Clear()
        End If

        Dim descParts() As String, description As String
        Dim asset As AssetInfo
        Try
            For Each row As DataRow In table.Rows
                asset = New AssetInfo

                asset.AssetNumber = CStr(row.Item("AssetNumber"))
                asset.ModelNumber = CStr(row.Item("ModelNumber"))
                If Not row.IsNull("AssetGroup") Then
                    asset.Group = CStr(row.Item("AssetGroup"))
                End If
                If Not row.IsNull("Manufacturer") Then
                    asset.Manufacturer = CStr(row.Item("Manufacturer"))
                End If

                If Not TypeOf row.Item("Description") Is DBNull Then
                    description = CStr(row.Item("Description"))
                    If description.Contains(",") Then
                        descParts = description.Split(","c)
                        If descParts.Length = 2 Then
                            ' A description with exactly one comma is swapped. Example:
                            ' "Meter, Power" becomes "Power Meter". With two or more commas it
                            ' is kept as it is.
                            description = Strings.Trim(descParts(1)) & " " & Strings.Trim(descParts(0))
                        End If
                    End If
                    asset.Description = description
                End If

                asset.InterfaceType = GetInterfaceType(CStr(row.Item("RemoteInterfaceType")))
                ' An address, when one is stored, is read for every interface type except None.
                If Not Object.Equals(GetInterfaceType("None"), asset.InterfaceType) AndAlso Not row.IsNull("InterfaceAddress") Then
                    asset.Address = CStr(row.Item("InterfaceAddress"))
                End If
                If Not row.IsNull("IsCharacterized") Then
                    asset.IsCharacterized = CBool(row.Item("IsCharacterized"))
                End If
                ' The column check lets tables without CertificateType be converted.
                If table.Columns.Contains("CertificateType") AndAlso Not row.IsNull("CertificateType") Then
                    asset.CertificateType = CStr(row.Item("CertificateType"))
                End If

                assetList.Add(asset)
            Next
        Catch ex As ArgumentException
            ' The first ArgumentException stops the conversion. Rows already converted remain
            ' in assetList.
            MsgBox("Error occurred when parsing '" & table.Rows(0).Item("RemoteInterfaceType") & vbCrLf & ex.ToString, MsgBoxStyle.Information, "Invalid Interface Type in Assets Database")
            Return False
        End Try

        Return True
    End Function

    Private Function LoadAssetGroups() As Boolean
        Try
            Dim dtAssetGroup As New DataTable
            ' Groups load only when the main form exists. Otherwise assetGroups stays empty.
            If My.Forms.m_frmMain IsNot Nothing Then
                If Not frmMain.GetAdapter.GetAssetGroupsDetail(dtAssetGroup) Then
                    Exit Try
                End If
                For Each dr As DataRow In dtAssetGroup.Rows
                    ' Column 0 is the group name and column 1 is its tracking expression. A
                    ' duplicate name throws, which ends loading with the groups added so far.
                    assetGroups.Add(CStr(dr.Item(0)), CStr(dr.Item(1)))
                Next
            Else
                WriteLog("Database library object is not created during LoadAssetGroups.", TraceEventType.Information)
            End If
        Catch ex As Exception
            MsgBox("Error occured during AssetGroups initialization", MsgBoxStyle.Exclamation, "Unable to initialize AssetGroups")
            Return False
        End Try
        Return True
    End Function

#End Region

End Class
