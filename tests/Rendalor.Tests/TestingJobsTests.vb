Imports System.Threading
Imports Rendalor
Imports Rendalor.Services

''' <summary>
''' The service session (Start, Finish, Close), running a test of a test library on the DUT tab and
''' aborting it, and the executive's service the test libraries call, driven through the main
''' window's handlers against the SQL Server stand-in and a DUT on 127.0.0.1.
''' </summary>
Public Class TestingJobsTests

    Private Const Model As String = "MS46122B"
    Private Const Serial As String = "1234"
    ''' <summary>
    ''' The key joins model and serial, so it is "MS46122B_1234". The tests compare it with the
    ''' selected tab's name, index workerLookup with it, pass it to the service calls as the DUT
    ''' argument and give it to the calling thread as its name.
    ''' </summary>
    Private Const DutKey As String = Model & "_" & Serial
    ''' <summary>
    ''' The Tests rows use this name twice: with ".dll" appended as LibraryName, and as the
    ''' namespace prefix of ClassName.
    ''' </summary>
    Private Const CommonLibrary As String = "Rendalor.TestLibrary.BenchtopVNACommonTestLibrary"

    ''' <summary>
    ''' Answers the modal message boxes a handler shows on the UI thread (OK/Yes, or No when a
    ''' caption is given in <paramref name="noTo"/>) and keeps their captions and texts.
    ''' </summary>
    Private Shared Function Answering(action As Action, Optional noTo As String = Nothing) As List(Of String)
        ' Each answered dialog adds one entry of the form "caption: text", in the order the ticks
        ' find them.
        Dim shown As New List(Of String)
        ' A Windows.Forms.Timer raises Tick on the UI thread through its message queue. Ticks
        ' therefore run only while a modal loop or Application.DoEvents pumps messages during the
        ' action.
        Dim timer As New Windows.Forms.Timer With {.Interval = 50}
        AddHandler timer.Tick,
            Sub()
                ' The open forms are copied to an array first, so that answering a dialog cannot
                ' change the collection being enumerated.
                For Each f As Form In Application.OpenForms.Cast(Of Form)().ToArray()
                    ' Only modal forms other than the main window are answered. Every such form
                    ' found on a tick gets a result.
                    If Not f.Modal OrElse TypeOf f Is frmMain Then Continue For
                    Dim text As String = ""
                    ' The text is read by reflection from a "msgbox_text" field. A modal form
                    ' without that field is recorded with an empty text.
                    Dim textField As FieldInfo = f.GetType().GetField("msgbox_text", RunningProgram.Any)
                    If textField IsNot Nothing Then text = CStr(textField.GetValue(f))
                    shown.Add(f.Text & ": " & text)
                    Dim buttonsField As FieldInfo = f.GetType().GetField("msgbox_buttons", RunningProgram.Any)
                    ' A form without a "msgbox_buttons" field is handled as if it had only an OK
                    ' button.
                    Dim buttons As MessageBoxButtons = If(buttonsField Is Nothing, MessageBoxButtons.OK, CType(buttonsField.GetValue(f), MessageBoxButtons))
                    Dim yesNo As Boolean = buttons = MessageBoxButtons.YesNo OrElse buttons = MessageBoxButtons.YesNoCancel
                    ' With noTo "Start Session", a Yes/No form of that caption gets No and an
                    ' OK-only form of that caption gets Cancel. Forms with any other caption get
                    ' Yes or OK.
                    If noTo IsNot Nothing AndAlso f.Text = noTo Then
                        f.DialogResult = If(yesNo, DialogResult.No, DialogResult.Cancel)
                    Else
                        f.DialogResult = If(yesNo, DialogResult.Yes, DialogResult.OK)
                    End If
                Next
            End Sub
        ' The timer starts before the action, so dialogs opened synchronously by the handler are
        ' answered while its ShowDialog loop pumps messages.
        timer.Start()
        Try
            action()
        Finally
            timer.Stop()
            timer.Dispose()
        End Try
        Return shown
    End Function

    ''' <summary>Inserts one row through the Adapter's own transaction, as its Add methods do.</summary>
    Private Shared Sub Insert(program As RunningProgram, table As String, ParamArray values As Object())
        ' The values alternate column name and value and must come in pairs. For example,
        ' ("ModelDescription", "MS46122B", "Service", True) builds a String column and a Boolean
        ' column and one row holding both values.
        Dim dt As New DataTable
        Dim row As New List(Of Object)
        For i As Integer = 0 To values.Length - 1 Step 2
            ' Each column takes the runtime type of its value, so a Nothing value cannot be passed
            ' here.
            dt.Columns.Add(CStr(values(i)), values(i + 1).GetType())
            row.Add(values(i + 1))
        Next
        dt.Rows.Add(row.ToArray())
        ' The adapter's private "trans" field is read by reflection. The row goes through the same
        ' Transaction object the program itself uses.
        Dim trans = CType(RunningProgram.FieldOf(program.Form.GetAdapter(), "trans"), Transaction)
        ' Exactly one inserted row is expected back for the single row in the table.
        Assert.Equal(1, trans.InsertRecordToTable(dt, table))
    End Sub

    ''' <summary>
    ''' The model (ID 1) with one service test (ID 1) run by a method of the common test library,
    ''' its specification for every serial number and its group (the schema holds the other lookup rows).
    ''' </summary>
    Private Shared Sub AddServiceTest(program As RunningProgram, className As String, methodName As String, stimulas As String)
        ' Later rows refer to IDs hard-coded as 1. Those IDs match only when these inserts are the
        ' first rows of their tables.
        Insert(program, "Models", "ModelDescription", Model, "Service", True)
        Insert(program, "TestGroup", "GroupDescription", "Software")
        Insert(program, "ServiceTestGroup", "ServiceGroupDescription", "Software")
        ' The test library is located by the row: LibraryName is the assembly file, ClassName is
        ' the full type name and MethodName is the method within it. Stimulas carries the test's
        ' input text, for example "<package db path>,Pkg".
        Insert(program, "Tests", "Test", "Version", "Measurement", "Software", "TestDescription", "Version", "MeasurementDescription", "Software",
               "GroupID", 1, "ServiceGroupID", 1, "TestListModID", 1, "TestFlowID", 1, "ResultTypeID", 1, "TestType", 2,
               "LibraryName", CommonLibrary & ".dll", "ClassName", CommonLibrary & "." & className, "MethodName", methodName, "Stimulas", stimulas)
        ' The limits are 1.0 (upper) and 0.0 (lower), with no units.
        Insert(program, "Specifications", "TestID", 1, "TestSpecUpperLimit", 1.0, "TestSpecLowerLimit", 0.0, "SpecUnits", "", "SpecDescription", "Software version")
        ' The serial range runs from "0" to "9999999999", so the serial "1234" falls inside it.
        Insert(program, "ModelSpecsFilter", "MinSerialNumber", "0", "MaxSerialNumber", "9999999999")
        ' This row links model 1 to spec 1 under filter 1. It is enabled for both production and
        ' service, at sequence 1 in each.
        Insert(program, "ModelSpecsJoin", "ModelID", 1, "SpecsID", 1, "Revision", 1, "FilterID", 1,
               "ProductionTest", True, "ProductionSequence", 1, "ServiceTest", True, "ServiceSequence", 1)
    End Sub

    ''' <summary>
    ''' Switches the running program to a mode, as its start sets it from the install, with what
    ''' the start fixture leaves out: Load's table of assets allocated to each test thread and USB
    ''' status light, and the DUT tabs' window handle, which the shown window has (without it
    ''' Mono raises no tab change).
    ''' </summary>
    Private Shared Sub SetMode(mode As String)
        ' testExecutive is the program's global window and is used here as frmMain.
        Dim program = CType(testExecutive, frmMain)
        ' Only the side effect of this read is needed: reading Handle creates the tab control's
        ' window handle.
        Dim tabsHandle As IntPtr = program.tabDevices.Handle
        Dim assetsInUse = GetType(frmMain).GetField("assetsInUse", RunningProgram.Any)
        ' Both fields are filled only while they are Nothing. A second SetMode call, as in
        ' OpenSessionWithVersionCheck, therefore keeps the existing dictionary and light.
        If assetsInUse.GetValue(program) Is Nothing Then assetsInUse.SetValue(program, New Dictionary(Of String, Dictionary(Of Long, List(Of List(Of Object)))))
        Dim busylight = GetType(frmMain).GetField("busylight", RunningProgram.Any)
        If busylight.GetValue(program) Is Nothing Then busylight.SetValue(program, New Busylight.SDK())
        ' The mode string is parsed by enum name, so an unknown name throws ArgumentException.
        ' stnType is then derived from the new appMode so that the two agree.
        appMode = CType([Enum].Parse(GetType(ApplicationModeEnum), mode), ApplicationModeEnum)
        stnType = GetStationTypeFromAppMode(appMode)
    End Sub

    ''' <summary>Start Session on the DUT at the fake's port, answering its messages.</summary>
    Private Shared Function StartSession(program As RunningProgram, dut As FakeDut, Optional noTo As String = Nothing) As List(Of String)
        ' The connection fields are filled as an operator would type them. The port is the one the
        ' FakeDut listens on.
        CType(program.Field("cmbInterface"), ToolStripComboBox).Text = "TcpipSocket"
        CType(program.Field("txtAddress"), ToolStripTextBox).Text = "127.0.0.1"
        CType(program.Field("txtPort"), ToolStripTextBox).Text = CStr(dut.Port)
        ' The click handler is invoked with a Nothing sender. Any dialogs it opens are answered
        ' and returned.
        Return Answering(Sub() program.Invoke("btnStart_Click", Nothing, EventArgs.Empty), noTo)
    End Function

    ''' <summary>
    ''' This joins the activity logs of all tab pages, one per line, and the result serves as the
    ''' assertion messages. The log is read from the first control of each page.
    ''' </summary>
    Private Shared Function Activity(program As RunningProgram) As String
        Dim tabs = CType(program.Field("tabDevices"), TabControl)
        Return String.Join(vbLf, tabs.TabPages.Cast(Of TabPage)().Select(
            Function(p) CType(RunningProgram.FieldOf(p.Controls(0), "rtbActivityLog"), RichTextBox).Text))
    End Function

    ''' <summary>The DUT's identity, options (frequency option 010) and software version.</summary>
    Private Shared Function DutAnswers() As Dictionary(Of String, String)
        ' The reply to *IDN? is "...,MS46122B,1234,2.3.4", and *OPT? returns "MS46122B-010". HVER
        ' returns 2.3.4, the same version that PackageDb marks as current, so the version check
        ' can pass.
        Return New Dictionary(Of String, String) From {{"*IDN?", "Rendalor," & Model & "," & Serial & ",2.3.4"}, {"*OPT?", Model & "-010"}, {"HVER", "2.3.4"}}
    End Function

    <Fact>
    Public Sub ServiceSession_StartOpensTheDutTabOnANewCalibration_FinishEndsIt_CloseKeepsIt()
        Using dut As New FakeDut(DutAnswers())
            RunningProgram.Run(
                Sub(program)
                    SetMode("Service")
                    AddServiceTest(program, "VersionCheck", "SWVersionCheck", "")
                    Dim adapter = program.Form.GetAdapter()

                    Dim shown = StartSession(program, dut)

                    Dim tabs = CType(program.Field("tabDevices"), TabControl)
                    ' On failure, the message carries every dialog shown and every tab's log.
                    Assert.True(DutKey = tabs.SelectedTab.Name, String.Join(vbLf, shown) & vbLf & Activity(program))
                    Assert.Contains(shown, Function(s) s.Contains("Creating a new performance verification session"))
                    Dim tree = CType(RunningProgram.FieldOf(tabs.SelectedTab.Controls(0), "tvTestStatus"), TreeView)
                    Assert.True(tree.Nodes.Count > 0, Activity(program))
                    Dim calID As Long
                    Assert.True(adapter.GetActiveCalibrationID(calID, Serial, 1))
                    Assert.NotEqual(0L, calID)
                    Dim cal As New DataTable
                    Assert.True(adapter.GetCalibrationInformation(cal, calID))
                    ' After Start the calibration row has CalStatus 1 and a PreCalProductID.
                    Assert.Equal(1, CInt(cal.Rows(0)("CalStatus")))
                    Assert.False(IsDBNull(cal.Rows(0)("PreCalProductID")))

                    ' Finish: the operator is told the test has not run; the tab goes and the
                    ' calibration is complete.
                    shown = Answering(Sub() program.Invoke("btnFinish_Click", Nothing, EventArgs.Empty))
                    ' The count "1" comes from the single service test, which was never run.
                    Assert.Contains(shown, Function(m) m.Contains("1 tests have not been run"))
                    ' Finish removes the worker registered under the DUT key along with its tab.
                    Assert.False(workerLookup.ContainsKey(DutKey), String.Join(vbLf, shown) & Activity(program))
                    ' Once the DUT tab is gone, the program's default page "TabPage1" is the
                    ' selected tab.
                    Assert.Equal("TabPage1", tabs.SelectedTab.Name)
                    ' The table is cleared before it is refilled, so Rows(0) cannot be the row
                    ' read before Finish.
                    cal.Clear()
                    Assert.True(adapter.GetCalibrationInformation(cal, calID))
                    ' After Finish the same calibration has CalStatus 4.
                    Assert.Equal(4, CInt(cal.Rows(0)("CalStatus")))

                    ' A new session on the unit; Close takes the tab away and leaves the session open.
                    StartSession(program, dut)
                    Dim secondID As Long
                    Assert.True(adapter.GetActiveCalibrationID(secondID, Serial, 1))
                    ' A new active calibration ID shows that Start created a second session rather
                    ' than reusing the finished one.
                    Assert.NotEqual(calID, secondID)
                    Answering(Sub() program.Invoke("btnClose_Click", Nothing, EventArgs.Empty))
                    Assert.False(workerLookup.ContainsKey(DutKey))
                    Dim activeID As Long
                    Assert.True(adapter.GetActiveCalibrationID(activeID, Serial, 1))
                    ' After Close, the active calibration is still the second one, so Close left
                    ' the session open.
                    Assert.Equal(secondID, activeID)

                    ' Starting again on the open session without finishing it (No) reopens it.
                    shown = StartSession(program, dut, noTo:="Start Session")
                    Assert.Contains(shown, Function(m) m.Contains("A performance verification session exists"))
                    Assert.Equal(DutKey, tabs.SelectedTab.Name)
                    Assert.True(adapter.GetActiveCalibrationID(activeID, Serial, 1))
                    Assert.Equal(secondID, activeID)
                End Sub)
        End Using
    End Sub

    ''' <summary>The firmware package DB the version check reads: package 'Pkg' of the model released at 2.3.4.</summary>
    Private Shared Function PackageDb() As String
        ' The database is written into a temporary file path returned by GetTempFileName. Each
        ' test that uses it deletes the file after its Run.
        Dim file As String = Path.GetTempFileName()
        Using conn As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & file)
            conn.Open()
            ' Package 5 ("Pkg") is linked to product 1, whose Description is the model. Its single
            ' history row is version 2.3.4, with Current True and InTest False.
            For Each sql As String In {"CREATE TABLE Product (ProductID LONG, Description TEXT(50))",
                                       "CREATE TABLE [Application Package] (PackageID LONG, Description TEXT(50))",
                                       "CREATE TABLE [Product Application Package] (PackageID LONG, ProductID LONG)",
                                       "CREATE TABLE [Application Package History] (PackageID LONG, Version TEXT(50), [Current] YESNO, InTest YESNO)",
                                       "INSERT INTO Product VALUES (1, '" & Model & "')",
                                       "INSERT INTO [Application Package] VALUES (5, 'Pkg')",
                                       "INSERT INTO [Product Application Package] VALUES (5, 1)",
                                       "INSERT INTO [Application Package History] VALUES (5, '2.3.4', True, False)"}
                Using cmd As New OleDbCommand(sql, conn)
                    cmd.ExecuteNonQuery()
                End Using
            Next
        End Using
        Return file
    End Function

    ''' <summary>
    ''' A service session on the DUT with the software version check as its one test, then the
    ''' program in the given mode with that test ticked in the DUT tab's tree.
    ''' </summary>
    Private Shared Sub OpenSessionWithVersionCheck(program As RunningProgram, dut As FakeDut, packageDb As String, mode As String)
        SetMode("Service")
        ' Stimulas becomes "<db path>,Pkg". An empty path gives ",Pkg".
        AddServiceTest(program, "VersionCheck", "SWVersionCheck", packageDb & ",Pkg")
        ' The session is always started under Service mode. Only after the start does the program
        ' switch to the requested mode, for example "Simulation".
        StartSession(program, dut)
        SetMode(mode)
        Dim tabs = CType(program.Field("tabDevices"), TabControl)
        Dim tree = CType(RunningProgram.FieldOf(tabs.SelectedTab.Controls(0), "tvTestStatus"), TreeView)
        ' The tree has three levels: category, test, measurement. Only the measurement nodes are
        ' ticked, and each must be a Rendalor.Forms.TreeNode, or the For Each cast throws.
        For Each category As TreeNode In tree.Nodes
            For Each test As TreeNode In category.Nodes
                For Each measurement As Rendalor.Forms.TreeNode In test.Nodes
                    measurement.Checked = True
                Next
            Next
        Next
    End Sub

    ''' <summary>Pumps the UI thread while the DUT's test thread runs; <paramref name="during"/> runs until it returns True.</summary>
    Private Shared Sub WaitForTestThread(program As RunningProgram, Optional during As Func(Of Boolean) = Nothing)
        ' The run is waited for at most 60 seconds.
        Dim deadline As Date = Now.AddSeconds(60)
        ' The worker for the DUT key must exist, so a session has to be started first. Its thread
        ' is captured once, before the wait.
        Dim task As Thread = workerLookup(DutKey).Task
        While task IsNot Nothing AndAlso task.IsAlive AndAlso Now < deadline
            Application.DoEvents()
            ' The during check is polled on each pass until it returns True and is then dropped. A
            ' check that always returns False runs for the whole wait.
            If during IsNot Nothing AndAlso during() Then during = Nothing
            Thread.Sleep(5)
        End While
        Assert.False(task.IsAlive, "the test thread did not end: " & Activity(program))
        ' The thread's last calls to the window (buttons, tree) are posted to this thread.
        For i As Integer = 1 To 20
            Application.DoEvents()
            Thread.Sleep(5)
        Next
    End Sub

    <Fact>
    Public Sub RunTest_RunsTheLibraryMethodOfTheDbRowOnTheDutAndSavesItsResult()
        Dim db As String = PackageDb()
        Using dut As New FakeDut(DutAnswers())
            RunningProgram.Run(
                Sub(program)
                    OpenSessionWithVersionCheck(program, dut, db, "Service")
                    Dim devStatus = CType(program.Field("tabDevices"), TabControl).SelectedTab.Controls(0)

                    Dim progressBar = CType(RunningProgram.FieldOf(devStatus, "ProgressBar"), ProgressBar)
                    Dim progress As Integer = 0

                    program.Invoke("btnRunTest_Click", Nothing, EventArgs.Empty)
                    ' The progress bar is sampled on every pumping pass, and the highest value
                    ' seen is kept. Returning False keeps the sampling going until the thread
                    ' ends.
                    WaitForTestThread(program, Function()
                                                   progress = Math.Max(progress, progressBar.Value)
                                                   Return False
                                               End Function)

                    Dim log As String = Activity(program)
                    Assert.Contains(dut.Received, Function(c) c.StartsWith("HVER"))
                    Assert.Contains("Installed software version = 2.3.4", log)
                    Assert.Contains("Test PASSED", log)
                    ' A peak of at least 90 shows the run nearly completed its progress.
                    Assert.True(progress >= 90, progress & log)
                    ' The result row the library saved, read back through the Adapter.
                    Dim results As New DataTable
                    ' The latest PreCal service results for the serial and model are requested,
                    ' with the columns Test, Measurement and Passed.
                    Assert.True(program.Form.GetAdapter().GetMeasurementResultLatestService(results, Serial, Model, stnType, "Test,Measurement,Passed", 1, Rendalor.DatabaseLibrary.Adapter.ProductStatus.PreCal), log)
                    Assert.True(1 = results.Rows.Count, "rows " & results.Rows.Count & log)
                    Assert.True(CBool(results.Rows(0)("Passed")))
                    ' Dispose and the thread's end hand the buttons back.
                    Assert.True(CType(program.Field("btnRunTest"), ToolStripItem).Enabled, log)
                    Assert.False(CType(program.Field("btnAbortTest"), ToolStripItem).Enabled)
                End Sub)
        End Using
        ' The package database is deleted only after the Using block, once the run has ended.
        File.Delete(db)
    End Sub

    <Fact>
    Public Sub RunTest_ATestRowWithoutItsClassEndsTheRunAndHandsTheButtonsBack()
        Using dut As New FakeDut(DutAnswers())
            RunningProgram.Run(
                Sub(program)
                    ' The package path is left empty because a run without a class is not expected
                    ' to reach the library.
                    OpenSessionWithVersionCheck(program, dut, "", "Service")
                    Dim trans = CType(RunningProgram.FieldOf(program.Form.GetAdapter(), "trans"), Transaction)
                    ' Clearing ClassName on test 1 makes the library type impossible to resolve.
                    ' The run must still end with the buttons restored and no PASS.
                    Assert.True(trans.RunInTransaction(New List(Of String) From {"UPDATE Tests SET ClassName = NULL WHERE TestID = 1"}))

                    program.Invoke("btnRunTest_Click", Nothing, EventArgs.Empty)
                    WaitForTestThread(program)

                    Dim log As String = Activity(program)
                    Assert.DoesNotContain("Test PASSED", log)
                    Assert.True(CType(program.Field("btnRunTest"), ToolStripItem).Enabled, log)
                    Assert.False(CType(program.Field("btnAbortTest"), ToolStripItem).Enabled)
                End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub RunTest_ACategoryTickedWithNoMeasurementTickedHandsTheButtonsBack()
        Using dut As New FakeDut(DutAnswers())
            RunningProgram.Run(
                Sub(program)
                    SetMode("Service")
                    AddServiceTest(program, "VersionCheck", "SWVersionCheck", "")
                    StartSession(program, dut)
                    ' tree.Nodes(0) is the category and Nodes(0).Nodes(0) is its first test.
                    Dim tree = CType(RunningProgram.FieldOf(CType(program.Field("tabDevices"), TabControl).SelectedTab.Controls(0), "tvTestStatus"), TreeView)
                    ' The test ticked, its measurement not: the category shows ticked.
                    CType(tree.Nodes(0).Nodes(0), Rendalor.Forms.TreeNode).Checked = True
                    Assert.Equal("CheckedNormal", tree.Nodes(0).StateImageKey)

                    ' With no measurement ticked, the click must still re-enable Run Test and
                    ' disable Abort.
                    program.Invoke("btnRunTest_Click", Nothing, EventArgs.Empty)
                    WaitForTestThread(program)

                    Assert.True(CType(program.Field("btnRunTest"), ToolStripItem).Enabled, Activity(program))
                    Assert.False(CType(program.Field("btnAbortTest"), ToolStripItem).Enabled)
                End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub RunTest_ASetupLookupFailingAfterAPassedTestLightsRed()
        Dim db As String = PackageDb()
        Using dut As New FakeDut(DutAnswers())
            RunningProgram.Run(
                Sub(program)
                    OpenSessionWithVersionCheck(program, dut, db, "Service")
                    ' A second measurement, run after the passing one, joined to a setup that has no row.
                    Insert(program, "Tests", "Test", "Version", "Measurement", "Software2", "TestDescription", "Version", "MeasurementDescription", "Software2",
                           "GroupID", 1, "ServiceGroupID", 1, "TestListModID", 1, "TestFlowID", 1, "ResultTypeID", 1, "TestType", 2,
                           "LibraryName", CommonLibrary & ".dll", "ClassName", CommonLibrary & ".VersionCheck", "MethodName", "SWVersionCheck", "Stimulas", db & ",Pkg")
                    Insert(program, "Specifications", "TestID", 2, "TestSpecUpperLimit", 1.0, "TestSpecLowerLimit", 0.0, "SpecUnits", "", "SpecDescription", "Software version")
                    Insert(program, "ModelSpecsJoin", "ModelID", 1, "SpecsID", 2, "Revision", 1, "FilterID", 1,
                           "ProductionTest", True, "ProductionSequence", 2, "ServiceTest", True, "ServiceSequence", 2)
                    ' SetupID 99 has no setup row, so the setup lookup for the second measurement
                    ' fails.
                    Insert(program, "TestSetupJoin", "TestID", 2, "SetupID", 99, "SetupSequence", 1)
                    Dim devStatus = CType(CType(program.Field("tabDevices"), TabControl).SelectedTab.Controls(0), DeviceStatus)
                    ' Software2 exists in the tree only after this reload. It is then ticked
                    ' explicitly.
                    program.Form.ReloadTreeView(devStatus)
                    CType(devStatus.tvTestStatus.Nodes(0).Nodes(0).Nodes("Software2"), Rendalor.Forms.TreeNode).Checked = True

                    program.Invoke("btnRunTest_Click", Nothing, EventArgs.Empty)
                    WaitForTestThread(program)

                    Dim log As String = Activity(program)
                    Assert.Contains("Test PASSED", log)
                    Assert.Contains("Adapter failed to get setup IDs", log)
                    Dim light = CType(program.Field("busylight"), Busylight.SDK).CurrentColor
                    ' A red value of 100 with green 0 on the light shows the failure outcome, even
                    ' though the first measurement passed.
                    Assert.True(light.RedRgbValue = 100 And light.GreenRgbValue = 0, log)
                End Sub)
        End Using
        File.Delete(db)
    End Sub

    <Fact>
    Public Sub AbortTest_StopsATestWaitingOnTheDut()
        Dim db As String = PackageDb()
        Dim answers = DutAnswers()
        answers.Remove("HVER")   ' the DUT never answers the version query
        Using dut As New FakeDut(answers)
            RunningProgram.Run(
                Sub(program)
                    ' The abort is tried with the program in Simulation mode, after a session
                    ' started under Service.
                    OpenSessionWithVersionCheck(program, dut, db, "Simulation")
                    Dim started As Date = Now

                    program.Invoke("btnRunTest_Click", Nothing, EventArgs.Empty)
                    WaitForTestThread(program, Function()
                                                   ' Receipt of HVER by the DUT means the library is
                                                   ' now waiting for a reply. Abort is clicked then,
                                                   ' and returning True ensures it is clicked only
                                                   ' once.
                                                   If Not dut.Received.Any(Function(c) c.StartsWith("HVER")) Then Return False
                                                   program.Invoke("btnAbort_Click", Nothing, EventArgs.Empty)
                                                   Return True
                                               End Function)

                    Dim log As String = Activity(program)
                    Assert.Contains("*** Test Aborted ***", log)
                    Assert.DoesNotContain("Installed software version", log)
                    ' Fifteen seconds is far below WaitForTestThread's 60-second limit, so the
                    ' thread ended because of the abort.
                    Assert.True(Now - started < TimeSpan.FromSeconds(15), log)
                    Assert.True(CType(program.Field("btnRunTest"), ToolStripItem).Enabled, log)
                End Sub)
        End Using
        File.Delete(db)
    End Sub

    <Fact>
    Public Sub Service_EveryOperationKindOfTheTestLibrariesClientReachesTheWindowAndTheDutTab()
        Using dut As New FakeDut(DutAnswers())
            RunningProgram.Run(
                Sub(program)
                    SetMode("Service")
                    AddServiceTest(program, "VersionCheck", "SWVersionCheck", "")
                    StartSession(program, dut)
                    Dim devStatus = CType(program.Field("tabDevices"), TabControl).SelectedTab.Controls(0)
                    Dim chart = CType(RunningProgram.FieldOf(devStatus, "chartResult"), DataVisualization.Charting.Chart)
                    ' The window, the DUT tab, its list and chart have their handles, as when the window is shown.
                    Dim windows = {program.Form.Handle, devStatus.Handle, CType(RunningProgram.FieldOf(devStatus, "lvRawData"), Control).Handle, chart.Handle}

                    ' A test library's calls, from a thread named by the DUT's tab as the test thread is.
                    Dim got As New Dictionary(Of String, Object)
                    ' These variables are shared with the caller thread and read only after it
                    ' ends. calling keeps the name of the last call started, so a failure message
                    ' can name the call that threw.
                    Dim failure As Exception = Nothing
                    Dim calling As String = ""
                    Dim caller As New Thread(
                        Sub()
                            Try
                                ' The client connects over NetTcpBinding, without security, to the
                                ' address stored in the PIPE_NAME setting.
                                Dim client As New Rendalor.TestLibrary.Common.AppInteractionClient(New ServiceModel.NetTcpBinding(ServiceModel.SecurityMode.None),
                                                                                                  New ServiceModel.EndpointAddress(CStr(Global.Rendalor.My.MySettings.Default("PIPE_NAME"))))
                                calling = "GetDirectoryPath"
                                ' "TestLibrary" maps to the DirTestLibrary setting, while
                                ' "Reports" is expected to return an empty string.
                                got("dir") = client.GetDirectoryPath("TestLibrary")
                                calling = "GetDirectoryPath"
                                got("otherDir") = client.GetDirectoryPath("Reports")
                                calling = "GetATEDataFolder"
                                got("data") = client.GetATEDataFolder()
                                calling = "AppStartupPath"
                                got("startup") = client.AppStartupPath()
                                calling = "GetDUTInfo"
                                got("dut") = client.GetDUTInfo(DutKey)
                                calling = "GetTestingMode"
                                got("mode") = client.GetTestingMode(DutKey)
                                calling = "GetStringParameter"
                                got("parameter") = client.GetStringParameter(DutKey)
                                calling = "GetBatchSize"
                                got("batch") = client.GetBatchSize(DutKey)
                                calling = "UpdateLog"
                                client.UpdateLog("logged by a test", TraceEventType.Information)
                                calling = "UpdateChartXValueStringAndLabels"
                                client.UpdateChartXValueStringAndLabels(DutKey, "S11", New List(Of String) From {"1000000", "2000000"}, New List(Of Double) From {-20, -25}, New List(Of Double) From {-10, -10}, New List(Of Double) From {-30, -30}, "Frequency (Hz)", "S11 (dB)")
                                calling = "SetChartLogarithmic"
                                client.SetChartLogarithmic(DutKey, True)
                                calling = "SetInterfaceAddress"
                                client.SetInterfaceAddress(DutKey, "127.0.0.1::" & dut.Port + 1)
                                calling = "ReloadTestListAfterTest"
                                client.ReloadTestListAfterTest(DutKey)
                                calling = "SetCurrentTestID"
                                ' The value 7 is later read back as the window's CurrentTestID
                                ' field.
                                client.SetCurrentTestID(7)
                                calling = "DisplayMsgBox"
                                ' The same prompt is sent twice. The first is shown and answered
                                ' Yes; the second is expected to return Ignore without a dialog.
                                got("answer") = client.DisplayMsgBox(DutKey, "Connect the cal kit.", MsgBoxStyle.YesNo, 3)
                                calling = "DisplayMsgBox"
                                got("again") = client.DisplayMsgBox(DutKey, "Connect the cal kit.", MsgBoxStyle.YesNo, 3)
                                client.Close()
                            Catch ex As Exception
                                failure = ex
                            End Try
                        End Sub)
                    caller.Name = DutKey
                    ' As a background thread, a caller that never returns cannot keep the test
                    ' process alive.
                    caller.IsBackground = True
                    ' This (UI) thread serves the calls and answers the prompt; a control touched from
                    ' another thread throws meanwhile.
                    Dim checked = Control.CheckForIllegalCrossThreadCalls
                    ' With the check on, a control touched off the UI thread throws
                    ' InvalidOperationException. The previous setting is restored in Finally.
                    Control.CheckForIllegalCrossThreadCalls = True
                    Dim shown As List(Of String)
                    Try
                        ' The caller starts inside Answering, so the prompt's dialog is answered
                        ' while this loop pumps messages.
                        shown = Answering(Sub()
                                              caller.Start()
                                              Dim deadline As Date = Now.AddSeconds(60)
                                              While caller.IsAlive AndAlso Now < deadline
                                                  Application.DoEvents()
                                                  Thread.Sleep(5)
                                              End While
                                          End Sub)
                    Finally
                        Control.CheckForIllegalCrossThreadCalls = checked
                    End Try

                    ' The failure message reports the last call started and the exception text.
                    Assert.True(failure Is Nothing, calling & ": " & If(failure Is Nothing, "", failure.Message))
                    Assert.Equal(Global.Rendalor.My.MySettings.Default("DirTestLibrary"), got("dir"))
                    Assert.Equal("", got("otherDir"))
                    Assert.Equal(GetATEDataFolder(), got("data"))
                    Assert.Equal(Application.StartupPath, got("startup"))
                    Dim info = CType(got("dut"), Rendalor.TestLibrary.Common.Rendalor.Services.DeviceInfo)
                    ' The address is the one Start Session built from the typed host and port.
                    Assert.Equal({Model, Serial, "127.0.0.1::" & dut.Port}, {info.ModelNumber, info.SerialNumber, info.InterfaceAddress})
                    Assert.Equal("TestProduction", got("mode").ToString())
                    Assert.Equal("0;", got("parameter"))
                    Assert.Equal(1, got("batch"))
                    ' chart: the series (X values sent as text) with its limits and axis labels, logarithmic X axis
                    Assert.Equal(2000000.0, chart.Series("S11").Points(1).XValue)
                    Assert.Equal(-25.0, chart.Series("S11").Points(1).YValues(0))
                    Assert.Equal(-10.0, chart.Series("Upper Limit").Points(0).YValues(0))
                    Assert.Equal(-30.0, chart.Series("Lower Limit").Points(1).YValues(0))
                    Assert.Equal({"Frequency (Hz)", "S11 (dB)"}, {chart.ChartAreas(0).AxisX.Title, chart.ChartAreas(0).AxisY.Title})
                    Assert.True(chart.ChartAreas(0).AxisX.IsLogarithmic)
                    ' the DUT's address, the worker's reload flag, the window's current test
                    Assert.Equal("127.0.0.1::" & dut.Port + 1, workerLookup(DutKey).DUT.Address)
                    Assert.Equal("127.0.0.1::" & dut.Port + 1, CStr(RunningProgram.FieldOf(devStatus, "InterfaceAddress")))
                    Assert.True(workerLookup(DutKey).ReloadTestList)
                    Assert.Equal(7, CInt(RunningProgram.FieldOf(program.Form, "CurrentTestID")))
                    ' the prompt: shown once for its setup, titled by the DUT, answered Yes
                    Assert.Equal(CInt(MsgBoxResult.Yes), got("answer"))
                    Assert.Equal(CInt(MsgBoxResult.Ignore), got("again"))
                    ' There is exactly one dialog, "MS46122B (S/N: 1234): Connect the cal kit.",
                    ' so the repeated prompt did not show a second dialog.
                    Assert.Equal({Model & " (S/N: " & Serial & "): Connect the cal kit."}, shown.ToArray())
                End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub UpdateChart_AnUpperLimitOf999WithALowerLimitDrawsNoUpperLimitLine()
        Using dut As New FakeDut(DutAnswers())
            RunningProgram.Run(
                Sub(program)
                    SetMode("Service")
                    AddServiceTest(program, "VersionCheck", "SWVersionCheck", "")
                    StartSession(program, dut)
                    Dim devStatus = CType(program.Field("tabDevices"), TabControl).SelectedTab.Controls(0)
                    Dim chart = CType(RunningProgram.FieldOf(devStatus, "chartResult"), DataVisualization.Charting.Chart)

                    ' 999 is the "no upper limit" value; the lower limit is real.
                    Call New ExecutiveInteraction().UpdateChart(DutKey, "S21", {1000000.0, 2000000.0}, {-20.0, -25.0}, {999.0, 999.0}, {-30.0, -30.0})

                    ' FindByName returns Nothing when no series has that name.
                    Assert.Null(chart.Series.FindByName("Upper Limit"))
                    Assert.Equal(-30.0, chart.Series("Lower Limit").Points(1).YValues(0))
                End Sub)
        End Using
    End Sub

End Class
