' Builds a three-level tree of a device's test plan (group, test, measurement) from a specs table,
' then marks measurement nodes Pass or Fail from result rows, and disables measurements whose
' equipment is unavailable. Nodes are found by their Name keys (group description, Test,
' Measurement), so BuildTestTreeView must run before ProcessPassFailTests and
' DisableNonRunnableTests, which skip rows whose keys are not in the tree. Each loop advances
' devStatus's progress bar and calls Application.DoEvents so the form keeps responding. A separate
' function opens a session to a USB power sensor, checks a START handshake, reads its identity and
' hands back the instrument object.
Imports System.Threading.Thread
Imports System.Threading
Imports System.Collections.Generic
Imports System.ComponentModel
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports Rendalor.Reports
Imports Rendalor.Security
Imports Rendalor.SignalGenerator
Imports Rendalor.Instruments
Imports Rendalor.DeviceWrapper
Imports System.Text.RegularExpressions
Imports System.Deployment.Application
Imports System.ServiceModel
Imports Rendalor.Document
Imports Rendalor.DUTCommand
Imports Rendalor.APRDTGlobal
Imports Rendalor.Georgia
Imports Rendalor.Forms
Imports Rendalor.DatabaseLibrary
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared


Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Variables / Properties / Constants"

#End Region

#Region "Test Plan / Test List"

    Private Function BuildTestTreeView(ByRef tableSpecs As DataTable, ByRef devStatus As DeviceStatus) As Boolean

        ' Column prefix for the TestID and TestListModID columns: "Tests." unless the SQL adapter
        ' setting is on, in which case the columns are read unqualified.
        Dim col As String = "Tests."

        If My.Settings.IsSQLAdapter = True Then
            col = ""
        End If

        Dim tv = devStatus.tvTestStatus
        ' Called with False before the rebuild and with True in the Finally block, so the second
        ' call runs even when an exception makes the function return False.
        PaintTreeView(tv, False)

        With tv
            Try
                .Nodes.Clear()

                ' Per-row progress step, rounded to two places. For example, 49 rows give a step
                ' of 2, so the bar ends at 98. With 14000 rows the step 0.007 rounds up to 0.01,
                ' so the total passes 100, which the cap below handles.
                Dim u As Single = CSng(Math.Round(98 / tableSpecs.Rows.Count, 2))
                Dim total As Single = 0
                devStatus.UpdateProgressBar(1)


                ' These lists defer the Checked, Enabled and GroupDependent changes until every
                ' row has been added to the tree.
                Dim requiredNodes As IList(Of TreeNode) = New List(Of TreeNode)
                Dim disabledNodes As IList(Of TreeNode) = New List(Of TreeNode)
                Dim groupDependentNodes As IList(Of TreeNode) = New List(Of TreeNode)
                For Each row As DataRow In tableSpecs.Rows
                    ' Increment the progress bar.
                    total += u
                    ' A total above 100 drops back to 80 rather than stopping, so the bar keeps
                    ' moving when rounding makes the steps add up to more than 100.
                    If total > 100 Then total = 80
                    devStatus.UpdateProgressBar(CInt(total))
                    Application.DoEvents()

                    'handles both normal(tests) and service mode(repairtests)
                    Dim groupDescription As String
                    ' Service mode groups tests by ServiceGroupDescription; every other mode uses
                    ' GroupDescription.
                    If appMode = Services.ApplicationModeEnum.Service Then
                        groupDescription = "ServiceGroupDescription"
                    Else
                        groupDescription = "GroupDescription"
                    End If

                    Dim groupNode As TreeNode
                    ' Build the top group parent node.
                    If .Nodes.ContainsKey(CStr(row(groupDescription))) = False Then
                        ' A group node is created once per distinct description. Its Name is set
                        ' to that description so later rows find it with ContainsKey and reuse it.
                        groupNode = New TreeNode
                        .Nodes.Add(groupNode)
                        groupNode.Name = CStr(row(groupDescription))
                        groupNode.NodeFont = New Font("Arial", 9.0!, FontStyle.Bold)
                        groupNode.Text = CStr(row(groupDescription))
                    Else
                        groupNode = CType(.Nodes(row(groupDescription)), TreeNode)
                    End If

                    Dim testNode As TreeNode
                    ' Build the test child node.
                    If groupNode.Nodes.ContainsKey(CStr(row("Test"))) = False Then
                        ' The test node is keyed by the Test column but shows TestDescription. Its
                        ' Tag takes the TestID from the first row seen for that test.
                        testNode = New TreeNode(CStr(row("TestDescription")))
                        groupNode.Nodes.Add(testNode)
                        testNode.Name = CStr(row("Test"))
                        testNode.Tag = row(col & "TestID")
                    Else
                        testNode = CType(groupNode.Nodes(row("Test")), TreeNode)
                    End If

                    ' Add the measurement child node.
                    ' Appplying the modifiers to the parent and child nodes.
                    Dim mod_type = CType(row(col & "TestListModID"), Adapter.TestListModifiers)
                    ' Modifiers apply only in Normal mode; in any other mode, nodes keep their
                    ' default status and tooltips.
                    If appMode = Services.ApplicationModeEnum.Normal Then
                        If mod_type = Adapter.TestListModifiers.Required And testNode.Enabled Then
                            testNode.Status = TreeNode.StatusType.Required
                        End If
                        ' A test node can be added more than once, once for each group-dependent
                        ' row under it.
                        If mod_type = Adapter.TestListModifiers.GroupDependent Then
                            groupDependentNodes.Add(testNode)
                        End If
                    End If

                    ' A repeated group/test/measurement key is logged in red and the row is
                    ' skipped. Any Required status already given to the test node above is kept.
                    If testNode.Nodes.ContainsKey(CStr(row("Measurement"))) = True Then
                        devStatus.UpdateActivityLog("Cannot have same group, test and measurement in database" & vbCrLf & row(groupDescription) & " - " & row("TestDescription") & " - " & row("MeasurementDescription"), True, Color.Red, False)
                    Else
                        Dim measurementNode As New TreeNode(CStr(row("MeasurementDescription")))
                        testNode.Nodes.Add(measurementNode)
                        measurementNode.Name = CStr(row("Measurement"))
                        measurementNode.Tag = row(col & "TestID")

                        ' Appplying the modifiers to the child node.
                        'handles both normal(tests) and service mode(repairtests)
                        If appMode = Services.ApplicationModeEnum.Normal Then
                            ' Required measurements go into both the required and disabled lists,
                            ' so after the loop they end up checked and disabled.
                            If mod_type = Adapter.TestListModifiers.Required Then
                                requiredNodes.Add(measurementNode)
                                disabledNodes.Add(measurementNode)
                                measurementNode.Status = TreeNode.StatusType.Required
                                measurementNode.ToolTipText = "Required Test"
                                ' The test tooltip is set only while it is empty, so the first
                                ' Required or Group Dependent row decides it. The Optional branch
                                ' overwrites it unconditionally.
                                If String.IsNullOrEmpty(testNode.ToolTipText) = True Then testNode.ToolTipText = "Required Test"
                            End If
                            If mod_type = Adapter.TestListModifiers.GroupDependent Then
                                groupDependentNodes.Add(measurementNode)
                                measurementNode.ToolTipText = "Group Dependent Test"
                                If String.IsNullOrEmpty(testNode.ToolTipText) = True Then testNode.ToolTipText = "Group Dependent Test"
                            End If
                            If mod_type = Adapter.TestListModifiers.Optional_ Then
                                ' Each text is rebuilt from the row value plus "*", so several
                                ' optional rows under the same group or test still show a single
                                ' asterisk.
                                groupNode.Text = row(groupDescription) + "*"
                                testNode.Text = row("TestDescription") + "*"
                                testNode.ToolTipText = "Optional Test"
                                measurementNode.Text = row("MeasurementDescription") + "*"
                                measurementNode.ToolTipText = "Optional Test"

                            End If
                        End If

                    End If

                Next

                ' Applied after the loop, when every node is already in the tree.
                For Each node As TreeNode In requiredNodes
                    node.Checked = True
                Next
                For Each node As TreeNode In disabledNodes
                    node.Enabled = False
                Next
                For Each node In groupDependentNodes
                    node.GroupDependent = True
                Next

                ' The progress bar is reset to 0 only on success; on an exception the Catch block
                ' returns before this line.
                devStatus.UpdateProgressBar(0)
                Application.DoEvents()
            Catch ex As Exception
                ' Reports the error with the assembly and method name, then returns False. The
                ' Finally block still runs.
                ShowExecutiveError(Reflection.Assembly.GetExecutingAssembly.FullName, Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
                Return False
            Finally
                PaintTreeView(tv, True)
            End Try
        End With

        Return True
    End Function

    Private Sub ProcessPassFailTests(ByRef measResults As DataTable, ByRef devStatus As DeviceStatus)
        With devStatus
            Dim tv = .tvTestStatus
            PaintTreeView(tv, False)
            Try
                ' Step is 99 / row count, stepped and capped the same way as in BuildTestTreeView.
                Dim u As Single = CSng(Math.Round(99 / measResults.Rows.Count, 2))
                Dim total As Single = 0

                Dim groupDescription As String
                If appMode = Services.ApplicationModeEnum.Service Then
                    groupDescription = "ServiceGroupDescription"
                Else
                    groupDescription = "GroupDescription"
                End If

                For Each row As DataRow In measResults.Rows
                    ' Increment the progress bar.
                    total += u
                    If total > 100 Then total = 80
                    .UpdateProgressBar(CInt(total))
                    Application.DoEvents()

                    ' Rows whose group, test or measurement key is not in the tree are ignored
                    ' without logging.
                    If tv.Nodes.ContainsKey(CStr(row(groupDescription))) = True Then
                        'Get the target group
                        Dim gn As TreeNode = CType(tv.Nodes(CStr(row(groupDescription))), TreeNode)

                        Dim tn As TreeNode
                        If gn.Nodes.ContainsKey(CStr(row("Test"))) = True Then
                            'Get the target test
                            tn = CType(gn.Nodes(CStr(row("Test"))), TreeNode)

                            Dim mn As TreeNode
                            If tn.Nodes.ContainsKey(CStr(row("Measurement"))) = True Then
                                'Get the target measurement
                                mn = CType(tn.Nodes(CStr(row("Measurement"))), TreeNode)

                                ' Update the current test status, because the measurement is now done.
                                If CBool(row("Passed")) = True Then
                                    ' CBool converts the Passed column. A value it cannot convert
                                    ' throws, which leaves the loop through the Catch block, so
                                    ' later rows are not updated.
                                    mn.Status = TreeNode.StatusType.Pass
                                Else
                                    mn.Status = TreeNode.StatusType.Fail
                                End If
                            End If
                        End If
                    End If
                Next

            Catch ex As Exception
                ShowExecutiveError(Reflection.Assembly.GetExecutingAssembly.FullName, Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
            Finally
                PaintTreeView(tv, True)
                ' The bar is set to 100 whether or not the loop completed.
                .UpdateProgressBar(100)
            End Try
        End With
    End Sub

    ''' <summary>
    ''' This method handles disabling or enabling the tests based on whether the instruments are connected.
    ''' </summary>
    Private Sub DisableNonRunnableTests(ByRef devStatus As DeviceStatus, productOptions As String)

        ' Check connectivity of instruments.
        Dim disconnectedEquipment As IList(Of StationManager.AssetInfo) = Nothing
        devStatus.AppendActivityLog("Searching for disconnected equipment...", True, Color.Black)
        ' Fills disconnectedEquipment, and each entry is then logged with its model number,
        ' interface type and address.
        GetDisconnectedEquipment(disconnectedEquipment)
        devStatus.AppendActivityLog("Done" & vbCrLf, False, Color.Black)

        For Each row As StationManager.AssetInfo In disconnectedEquipment
            Dim msg = vbTab & row.ModelNumber & " disconnected (" & row.InterfaceType.ToString & ": " & row.Address & ")" & vbCrLf
            devStatus.AppendActivityLog(msg, False, Color.Black)
        Next

        Dim testsTable As New DataTable
        ' If the query fails, an error is reported and no node is disabled.
        If dbAdapter.GetTestsUsingEquipment(testsTable, devStatus.ModelNumber, stnType, productOptions) = False Then
            ReportError("Failed to get the tests that use equipment/components")
            Return
        End If

        ' Both caches are keyed by the whole Equipment string, so each distinct string is
        ' evaluated once. missingDict keeps the tooltip text listing the entries that failed.
        Dim avalaibilityDict As Dictionary(Of String, Boolean) = New Dictionary(Of String, Boolean)
        Dim missingDict As Dictionary(Of String, String) = New Dictionary(Of String, String)
        With devStatus.tvTestStatus
            ' Progress step is 95 / row count; the bar is set to 100 at the end.
            Dim u As Single = CSng(Math.Round(95 / testsTable.Rows.Count, 2))
            Dim total As Single = 0

            For Each row As DataRow In testsTable.Rows

                ' Increment the progress bar.
                total += u
                If total > 100 Then total = 80
                devStatus.UpdateProgressBar(CInt(total))
                Application.DoEvents()

                Dim node1 As TreeNode = Nothing
                Dim node2 As TreeNode = Nothing
                Dim node3 As TreeNode = Nothing
                ' This lookup always uses the GroupDescription column, whatever the application
                ' mode.
                If .Nodes.ContainsKey(CStr(row("GroupDescription"))) = True Then
                    node1 = DirectCast(.Nodes(CStr(row("GroupDescription"))), TreeNode)
                    If node1.Nodes.ContainsKey(CStr(row("Test"))) = True Then
                        node2 = DirectCast(node1.Nodes(CStr(row("Test"))), TreeNode)
                        If node2.Nodes.ContainsKey(CStr(row("Measurement"))) = True Then
                            node3 = DirectCast(node2.Nodes(CStr(row("Measurement"))), TreeNode)
                        End If
                    End If
                End If

                ' Rows whose measurement is not in the tree are skipped before any equipment
                ' check, so they never enter the caches.
                If node1 Is Nothing Or node2 Is Nothing Or node3 Is Nothing Then
                    Continue For
                End If
                Dim equipment As String = CStr(row("Equipment"))
                Dim missing = "" ' for tracking which equipments are not available when needed

                If avalaibilityDict.ContainsKey(equipment) = False Then
                    'Assume Available to start with
                    Dim available = True
                    Dim compAvailable = True

                    ' An Equipment string holds ';'-separated entries, each a ','-separated list
                    ' of components. Every entry is checked, and compAvailable stays False once
                    ' any entry fails. So a single unavailable entry disables the measurement, and
                    ' missing names every entry that failed.
                    If stationMgr.IsEquipmentValid(equipment) = True Then
                        'Get Equipment
                        Dim itemList As String() = Split(equipment, ";")

                        'Get Components
                        For Each itemList_item In itemList

                            Dim equipmentList = itemList_item
                            Dim compList As List(Of StationManager.AssetInfo) = New List(Of StationManager.AssetInfo)

                            ' stationMgrLock serialises this availability query with other code
                            ' taking the same lock. compList is handed to the call, and its Count
                            ' is compared below with the number of disconnected matches.
                            SyncLock stationMgrLock
                                WriteLog("'stationMgrLock' for Is Equipment Available", TraceEventType.Information)

                                available = stationMgr.IsEquipmentAvailable(equipmentList, compList, False, "")
                            End SyncLock

                            If available = True Then
                                ' The disconnected-asset check runs only when the station reports
                                ' the entry available and at least one asset is disconnected.
                                If disconnectedEquipment IsNot Nothing AndAlso disconnectedEquipment.Count <> 0 Then
                                    Dim component As String() = Split(equipmentList, ",")
                                    Dim totComponentCounter As Integer = 0

                                    For Each comp In component
                                        'Separate the regular expression into a string that can be checked for
                                        ' matches.
                                        ' Character Mask is the ModelNumber entry with - for any letter or number
                                        ' There can be one or more letters or numbers, then there can be one or
                                        ' more _ which represent one letter or number.
                                        Dim charMask As String = String.Concat("\b", comp.Replace("_", "[0-9a-zA-Z\-]").Replace("%", "\w*"), "\b")
                                        '\w = any word character
                                        ' Regex.Match returns success if both string and character mask match
                                        For Each asset In disconnectedEquipment
                                            ' The mask turns '_' into one letter, digit or hyphen
                                            ' and '%' into any run of word characters, bounded by
                                            ' word boundaries, and it can match anywhere in the
                                            ' model number. For example, a component "AB_%"
                                            ' becomes \bAB[0-9a-zA-Z\-]\w*\b. Each disconnected
                                            ' asset is counted once per component it matches.
                                            If Regex.Match(asset.ModelNumber, charMask).Success Then
                                                totComponentCounter += 1
                                            End If
                                        Next

                                    Next
                                    'If all components are disconnected then disable test
                                    If compList.Count = totComponentCounter Then
                                        ' The test is equality. If compList holds 2 assets, the
                                        ' entry counts as missing only when exactly 2 matches were
                                        ' counted across its components.
                                        available = False
                                        compAvailable = False
                                        missing &= equipmentList & ";"
                                    End If
                                End If
                            Else
                                'All componets not available, disable test
                                compAvailable = False
                                ' The station reported this entry unavailable, so the entry is
                                ' recorded as missing.
                                missing &= equipmentList & ";"
                            End If
                        Next
                    Else
                        ' No Equipment/Components selected. So do not allow test to run.
                        available = False
                        ' An invalid equipment string disables the measurement, and the missing
                        ' text stays empty, so the tooltip reads '': Equipment not available.
                        compAvailable = False
                    End If

                    ' Trailing separators are trimmed. For example, "A,B;C;" becomes "A,B;C" for
                    ' the tooltip.
                    avalaibilityDict.Add(equipment, compAvailable)
                    missing = missing.TrimEnd(";"c)
                    missingDict.Add(equipment, missing)
                End If

                ' Only the measurement node is disabled; group and test nodes stay enabled. The
                ' test tooltip is set only while empty, so a tooltip from BuildTestTreeView is
                ' kept.
                If avalaibilityDict(equipment) = False Then
                    node3.Enabled = False
                    node3.ToolTipText = "'" & missingDict.Item(equipment) & "': Equipment not available"
                    If String.IsNullOrEmpty(node2.ToolTipText) Then
                        node2.ToolTipText = "'" & missingDict.Item(equipment) & "': Equipment not available"
                    End If
                End If
            Next
        End With

        ' Not reached when the test query at the start fails, because that path returns early.
        devStatus.UpdateProgressBar(100)
    End Sub

    ''' <summary>
    ''' Read the USB power sensor identification information and completes the 
    ''' </summary>
    ''' <param name="interfaceType"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function ReadUSBPowerSensorInfo(interfaceType As [Enum], address As String, ByRef device As Object) As Boolean
        ' Declared outside the Try block so the Finally block can close whatever session was
        ' opened.
        Dim pwrMeter As Object = Nothing
        Try
            ' The instrument is held as Object, so the session, query and parse calls below are
            ' late-bound.
            pwrMeter = InstrumentAdapter.GetInstrumentObjectFromEnumString(interfaceType, address)
            ' The application mode decides which optional OpenSession argument is passed: the
            ' second (True) in Simulation mode, the third (False) otherwise.
            If appMode = Services.ApplicationModeEnum.Simulation Then
                pwrMeter.OpenSession(, True)
            Else
                pwrMeter.OpenSession(, , False)
            End If

            Dim response As String = String.Empty

            ' START is written, then after a 200 ms pause sent again as a query whose response
            ' must contain "OK". Visual Basic strings process no escapes, so "\n" is sent as a
            ' backslash and an n.
            pwrMeter.SendWriteCommand("START\n")
            Thread.Sleep(200)
            pwrMeter.SendQueryCommand("START\n", response)

            ' The thrown message contains neither of the substrings the Catch block looks for, so
            ' this path is logged as a generic exception and returns False.
            If (Not response.Contains("OK")) Then
                ' Connection or Query Failure - Establish Error
                Dim msg2 As String = " - Check " + interfaceType.ToString() + " connection at address " + address

                ' Connection Failure - Pass Exception Back
                Throw New Exception("Sensor failed START command response check. " + msg2)
            End If

            ' Reuses the response variable for the identity query.
            pwrMeter.SendQueryCommand("IDN?\n", response)

            WriteLog("Reading USB Power Sensor Info: " + response, TraceEventType.Information)

            ' An empty identity response returns False without setting device; the Finally block
            ' still closes the session.
            If String.IsNullOrEmpty(response) Then
                Return False
            End If

            ' Fills the sensor object's Manufacturer, ModelNumber, SerialNumber and Version from
            ' the identity string.
            pwrMeter.ParseIDNResponse(response, pwrMeter.Manufacturer, pwrMeter.ModelNumber, pwrMeter.SerialNumber, pwrMeter.Version)

            ' device is set only here. The Finally block then closes the session, so the caller
            ' receives the object with its session closed.
            device = pwrMeter
            Return True
        Catch ex As Exception

            ' Exceptions are classified by message text. A "No listeners" message is logged as
            ' instrument not found and returns False.
            If ex.Message.Contains("No listeners condition is detected") Then
                WriteLog("Instrument not found (Type: " + interfaceType.ToString + ", Address: " + address + ")", TraceEventType.Error)
            ElseIf (ex.Message.Contains("*IDN?")) Then
                WriteLog("Unable to communicate with instrument (Type: " + interfaceType.ToString + ", Address: " + address + ")", TraceEventType.Information)
                'Need to allow the sensor to be added with no ID string 
                'the requirement should be that the adapter used is ATI SC adapter. 
                'The exists already exists in StationManager and should check the adapter against the list that contains "ATI"
                StationManager.AddNonIDNEquipment(address)
                ' An "*IDN?" failure registers the address through AddNonIDNEquipment and returns
                ' True without setting device, so the caller's original value stays.
                Return True
            Else
                WriteLog("An exception occurred: " + ex.Message, TraceEventType.Error)
            End If
            Return False
        Finally
            ' Runs on every exit, including the Returns inside Try and Catch, closing any session
            ' left open.
            If pwrMeter IsNot Nothing AndAlso pwrMeter.IsSessionOpen Then
                pwrMeter.CloseSession()
            End If
        End Try
    End Function


#End Region

End Class
