Imports Rendalor

''' <summary>
''' Jobs 8 and 9: the station asset utility (list, add, remove, edit, MetTeam refresh, verification-kit
''' import), equipment selection, and the characterization utility, driven from the main window's
''' menu handlers and the dialogs' own handlers. Modal windows are answered by <see cref="Script"/>.
''' </summary>
Public Class AssetJobsTests

    ''' <summary>
    ''' Steps run one after another from a timer on the job's UI thread, so they also run inside
    ''' the modal loops the handlers open. A step returns True when it has done its work.
    ''' </summary>
    Private NotInheritable Class Script
        Implements IDisposable
        ''' <summary>
        ''' Steps run strictly in order. The step at the head is retried on every tick until it
        ''' returns True.
        ''' </summary>
        Private ReadOnly steps As New Queue(Of Func(Of Boolean))
        ''' <summary>
        ''' A WinForms timer, so Tick runs on the thread that created the Script and is dispatched
        ''' by any message loop on that thread, including a modal one.
        ''' </summary>
        Private WithEvents timer As New Timer With {.Interval = 50}
        ''' <summary>
        ''' Holds the first exception a step throws. Dispose rethrows it on the test's thread.
        ''' </summary>
        Public Failure As Exception

        Public Sub New(ParamArray work As Func(Of Boolean)())
            For Each s In work
                steps.Enqueue(s)
            Next
            ' The timer starts at once. The caller then runs the code that opens the window the
            ' steps wait for.
            timer.Start()
        End Sub

        ''' <summary>
        ''' Also becomes True after a failure has cleared the queue, so a failed run is reported
        ''' only by Dispose.
        ''' </summary>
        Public ReadOnly Property Done As Boolean
            Get
                Return steps.Count = 0
            End Get
        End Property

        ''' <summary>
        ''' The timer is stopped while a step runs. A step can pump messages itself (DoEvents,
        ''' ShowDialog), and a re-entrant tick would otherwise start the same step again. The timer
        ''' restarts only while steps remain.
        ''' </summary>
        Private Sub Tick(sender As Object, e As EventArgs) Handles timer.Tick
            If steps.Count = 0 Then timer.Stop() : Return
            timer.Stop()
            Try
                ' A step that returns False stays at the head and is tried again 50 ms later.
                If steps.Peek()() Then steps.Dequeue()
            Catch ex As Exception
                Failure = ex
                ' The remaining steps are dropped so that none of them acts on a window left in
                ' whatever state the failed step produced.
                steps.Clear()
            End Try
            If steps.Count > 0 Then timer.Start()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            timer.Dispose()
            ' The timer is disposed first, then the failure is rethrown with the original as its
            ' inner exception.
            If Failure IsNot Nothing Then Throw New Exception(Failure.Message, Failure)
        End Sub
    End Class

    ''' <summary>
    ''' Answers every message box that opens (on any thread) with <see cref="Reply"/> and keeps
    ''' its texts, so a job that reports something unlooked-for ends instead of waiting.
    ''' </summary>
    Private NotInheritable Class MessageBoxes
        Implements IDisposable
        ''' <summary>
        ''' One entry per answered box: its caption followed by its string fields joined with " | ".
        ''' </summary>
        Public ReadOnly Texts As New List(Of String)
        ''' <summary>
        ''' May be changed between steps; every poll reads the current value.
        ''' </summary>
        Public Reply As DialogResult = DialogResult.OK
        ''' <summary>
        ''' A thread-pool timer firing every 200 ms after a first 200 ms delay. It does not depend
        ''' on any message loop, so it can answer boxes while the test thread is blocked in a modal
        ''' call.
        ''' </summary>
        Private ReadOnly poll As Threading.Timer
        Private disposed As Boolean

        Public Sub New()
            ' A tick still queued when the test ends must not answer the next test's boxes.
            poll = New Threading.Timer(Sub()
                                           ' The lock on the type object is shared with Answer and
                                           ' Dispose, so a tick cannot answer once Dispose has set
                                           ' the flag. Monitor locks are re-entrant, so Answer
                                           ' taking the same lock again on this thread does not
                                           ' block.
                                           SyncLock GetType(MessageBoxes)
                                               If Not disposed Then Answer(Reply, Texts)
                                           End SyncLock
                                       End Sub, Nothing, 200, 200)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            SyncLock GetType(MessageBoxes)
                disposed = True
            End SyncLock
            ' The flag is set before the timer is disposed, so a callback that is already queued
            ' still runs but does nothing.
            poll.Dispose()
        End Sub
    End Class

    ''' <summary>The open window of type T (on any thread), or Nothing.</summary>
    Private Shared Function Open(Of T As Form)() As T
        ' OpenForms lists windows in the order they opened, so FirstOrDefault returns the oldest
        ' open window of the type.
        Return Application.OpenForms.OfType(Of T)().FirstOrDefault()
    End Function

    ''' <summary>
    ''' A step that runs work on the window of type T once its modal loop runs (the window was seen
    ''' shown on an earlier tick: under Mono a window closed while ShowDialog still sets it up is
    ''' disposed before its loop starts).
    ''' </summary>
    Private Shared Function OnWindow(Of T As Form)(work As Action(Of T)) As Func(Of Boolean)
        ' The closure keeps seen between ticks, which is how the step remembers which window
        ' instance it saw last time.
        Dim seen As T = Nothing
        Return Function()
                   Dim f = Open(Of T)()
                   If f Is Nothing OrElse Not f.Visible Then Return False
                   ' The first tick that sees a visible window only records it, and the work runs
                   ' on a later tick if the same instance is still there. A different instance,
                   ' such as a reopened window, starts the wait over.
                   If seen IsNot f Then seen = f : Return False
                   ' Invoke runs the work on the window's own thread and blocks until it finishes,
                   ' so exceptions come back to Script.Tick.
                   f.Invoke(Sub()
                                Try
                                    work(f)
                                Catch
                                    ' Closing the window ends its modal loop, so the code that
                                    ' opened it returns instead of hanging. The exception then
                                    ' reaches Tick and is recorded as the failure.
                                    f.Close()
                                    Throw
                                End Try
                            End Sub)
                   Return True
               End Function
    End Function

    ''' <summary>Answers the message box that is open, if any, and adds its texts to <paramref name="texts"/>.</summary>
    Private Shared Function Answer(result As DialogResult, Optional texts As List(Of String) = Nothing) As Boolean
        Dim box As Form
        SyncLock GetType(MessageBoxes)
            ' Boxes are recognised by a type name containing "MessageBox" and must be visible and
            ' not disposed. The lock is held through the whole answer, so two callers cannot
            ' answer the same box.
            box = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.GetType().Name.Contains("MessageBox") AndAlso f.Visible AndAlso Not f.IsDisposed)
            If box Is Nothing Then Return False
            ' Invoke blocks the calling thread until the box's own thread has recorded and
            ' answered it.
            box.Invoke(Sub()
                           If texts IsNot Nothing Then
                               SyncLock texts
                                   ' The caption is followed by every string field of the box's
                                   ' type, read by reflection. The message text is among them,
                                   ' which is what the tests' Contains checks rely on.
                                   texts.Add(box.Text & ": " & String.Join(" | ", box.GetType().GetFields(RunningProgram.Any).Where(Function(fi) fi.FieldType Is GetType(String)).Select(Function(fi) CStr(fi.GetValue(box)))))
                               End SyncLock
                           End If
                           ' The box's own button, as the operator clicks it.
                           Dim button = box.Controls.OfType(Of Button)().FirstOrDefault(Function(b) b.Text.Replace("&", "") = result.ToString())
                           If button IsNot Nothing Then button.PerformClick() Else box.DialogResult = result
                       End Sub)
        End SyncLock
        ' True means a box was found and answered.
        Return True
    End Function

    ''' <summary>Calls a handler or other member of a form by name.</summary>
    Private Shared Function Handle(target As Object, name As String, ParamArray args As Object()) As Object
        Dim m = target.GetType().GetMethod(name, RunningProgram.Any)
        ' A two-parameter method called with no arguments is treated as an event handler and given
        ' a Nothing sender and EventArgs.Empty. Any other call passes its arguments unchanged.
        If m.GetParameters().Length = 2 AndAlso args.Length = 0 Then args = {Nothing, EventArgs.Empty}
        Return m.Invoke(target, args)
    End Function

    Private Shared Function Ctl(Of T)(form As Object, name As String) As T
        ' CType throws InvalidCastException if the named field holds a different control type.
        Return CType(RunningProgram.FieldOf(form, name), T)
    End Function

    ''' <summary>
    ''' The MetTeam file the connection string names (|DataDirectory|\Assets\METrack.accdb), made as
    ''' the program makes its Access files (Builder) and filled through a Transaction on it.
    ''' </summary>
    Private Shared Function MakeMETrack(rows As IEnumerable(Of Object())) As String
        ' The file sits under the test's base directory in Assets. Any earlier copy is deleted so
        ' each test starts with exactly the rows it passes.
        Dim file = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Assets", "METrack.accdb")
        Directory.CreateDirectory(Path.GetDirectoryName(file))
        If IO.File.Exists(file) Then IO.File.Delete(file)
        Dim ds As New DataSet
        Dim view = ds.Tables.Add("vw_AssetsWithServices")
        view.Columns.Add("nAssetUID", GetType(Integer))
        ' Each text column carries a MaxLength of 50 into the schema handed to the Builder.
        For Each name In {"cID", "cManufacturer", "cModelNumber", "cDescription", "cSerialNumber", "cServiceType"}
            view.Columns.Add(name, GetType(String)).MaxLength = 50
        Next
        view.Columns.Add("tNextMaintDate", GetType(DateTime))
        Dim ex = ds.Tables.Add("AssetEx")
        ex.Columns.Add("nAssetUID", GetType(Integer))
        ex.Columns.Add("cField16", GetType(String)).MaxLength = 50
        ' Clone copies the schema without rows, so the file is created with empty tables. The rows
        ' are inserted afterwards through a Transaction.
        Assert.True(New Builder().CreateAccessDBFromDataset(ds.Clone(), file))
        ' Row numbers start at 1 and link each view row to its AssetEx row.
        Dim uid = 0
        For Each r In rows
            uid += 1
            ' Row layout: r(0) asset ID, r(1) manufacturer, r(2) model, r(3) description, r(4)
            ' serial, r(5) the AssetEx cField16 value, r(6) next maintenance date; the service
            ' type is always "Calibration". For example, {tracked, "Maker", "MG3692C",
            ' "Synthesizer", "SN77", "1: REQUIRED", due} gives view row (1, tracked, Maker,
            ' MG3692C, Synthesizer, SN77, Calibration, due) and AssetEx row (1, "1: REQUIRED").
            view.Rows.Add(uid, r(0), r(1), r(2), r(3), r(4), "Calibration", r(6))
            ex.Rows.Add(uid, r(5))
        Next
        Dim trans As New Transaction(file)
        ' InsertRecordToTable returns the number of rows inserted, and every row must have gone
        ' in.
        Assert.Equal(view.Rows.Count, trans.InsertRecordToTable(view, "vw_AssetsWithServices"))
        Assert.Equal(ex.Rows.Count, trans.InsertRecordToTable(ex, "AssetEx"))
        Return file
    End Function

    ''' <summary>Runs the job with the asset settings given, and puts the settings back after it.</summary>
    Private Shared Sub WithAssetSettings(useMETrack As Boolean, job As Action, Optional assetTracking As Boolean = False)
        Dim settings = Global.Rendalor.My.MySettings.Default
        ' Both old values are kept as objects, and the Finally restores them even when the job
        ' throws.
        Dim before = {settings("UseMETrack"), settings("AssetTracking")}
        settings("UseMETrack") = useMETrack
        settings("AssetTracking") = assetTracking
        Try
            job()
        Finally
            settings("UseMETrack") = before(0)
            settings("AssetTracking") = before(1)
        End Try
    End Sub

    ''' <summary>The station's Assets rows with this asset number, or all of them (StationData.mdb).</summary>
    Private Shared Function StationAsset(Optional assetNumber As String = Nothing) As DataRow()
        Dim table As New DataTable
        ' The whole table is read and then filtered in memory. An empty filter returns every row.
        ' The number is quoted straight into the filter, which works for the hex numbers
        ' NewAssetNumber makes.
        Call New Transaction(GeStationDataMdbPath()).QueryRecordFromTable(table, "SELECT * FROM Assets")
        Return table.Select(If(assetNumber Is Nothing, "", "AssetNumber = '" & assetNumber & "'"))
    End Function

    ''' <summary>Deletes the test's assets from the station file with the asset utility's own delete.</summary>
    Private Shared Sub DeleteLocalAssets(ParamArray assets As String())
        ' Uses the utility's private nested transaction class, opened on the station file, and
        ' calls its DeleteLocalAsset once for each number.
        Dim local = GetType(frmAssetUtility).GetNestedType("AssetUtilityTransaction", RunningProgram.Any)
        Dim trans = Activator.CreateInstance(local, GeStationDataMdbPath())
        For Each a In assets
            local.GetMethod("DeleteLocalAsset").Invoke(trans, {a})
        Next
    End Sub

    Private Shared Function NewAssetNumber() As String
        ' "J" followed by the first eight hex digits of a new GUID, upper-cased: nine characters,
        ' distinct from run to run so tests do not meet each other's assets.
        Return "J" & Guid.NewGuid().ToString("N").Substring(0, 8).ToUpperInvariant()
    End Function

    ''' <summary>Opens the asset utility from the Tools menu and runs the steps on it while it is open.</summary>
    Private Shared Sub AssetUtility(program As RunningProgram, ParamArray work As Action(Of frmAssetUtility)())
        ' Each action becomes its own OnWindow step on frmAssetUtility, so several actions run in
        ' turn on the same open window.
        Dim steps As New List(Of Func(Of Boolean))
        For Each w In work
            steps.Add(OnWindow(w))
        Next
        Using s As New Script(steps.ToArray())
            ' The menu handler shows the utility modally, so this call returns only after the
            ' window closes. The script's timer runs the steps inside that modal loop.
            program.Invoke("AssetUtilityToolStripMenuItem_Click", Nothing, EventArgs.Empty)
            Assert.True(s.Done, "the asset utility closed before its steps ran")
        End Using
    End Sub

    <Fact>
    Public Sub AssetUtility_AddsEditsRefreshesFromMetTeamAndRemoves()
        ' Four fresh numbers: one entered by hand, one found in the tracking file, and two to be
        ' selected and removed from the grid.
        Dim typed = NewAssetNumber(), tracked = NewAssetNumber(), picked = {NewAssetNumber(), NewAssetNumber()}
        Dim due = Date.Today.AddDays(90)
        ' The typed asset's row in the tracking file has a different description and serial from
        ' the ones typed by hand, so the refresh later is seen to overwrite them.
        MakeMETrack({New Object() {tracked, "Maker", "MG3692C", "Synthesizer", "SN77", "1: REQUIRED", due},
                     New Object() {typed, "Maker", "ML2438A", "Power meter (MetTeam)", "PM5", "1: REQUIRED", due.AddDays(30)},
                     New Object() {picked(0), "Maker", "MS2036C", "Analyzer", "SN81", "1: REQUIRED", due},
                     New Object() {picked(1), "Maker", "MA2411B", "Pulse sensor", "SN82", "1: REQUIRED", due}})
        ' Every box is answered OK by default, and each box's text is kept for the checks.
        Using boxes As New MessageBoxes()
        Try
            RunningProgram.Run(
                Sub(program)
                    ' Without MetTeam: the asset typed in, its details entered in the information dialog.
                    WithAssetSettings(False, Sub()
                    ' This script starts before the utility opens. Its step waits for the
                    ' information dialog that btnAdd opens from inside the utility's step, so two
                    ' scripts run side by side and this one fires inside the nested modal loop.
                    Using entry As New Script(OnWindow(Of frmAssetInformation)(
                        Sub(d)
                            d.txtModelNum.Text = "ML2438A"
                            d.txtManufacturer.Text = "Maker"
                            d.txtDescription.Text = "Power meter"
                            Handle(d, "btnOK_Click")
                        End Sub))
                        AssetUtility(program, Sub(f)
                                                  Ctl(Of TextBox)(f, "txtAsset").Text = typed
                                                  Handle(f, "btnAdd_Click")
                                                  ' Accept saves the grid to the station file and
                                                  ' closes the utility, which lets the menu call
                                                  ' return.
                                                  Handle(f, "btnAccept_Click")
                                              End Sub)
                    End Using
                                             End Sub)
                    ' Single requires exactly one row. An asset entered by hand takes its own
                    ' number as its serial.
                    Dim saved = StationAsset(typed).Single()
                    Assert.Equal({"ML2438A", "Maker", "Power meter", typed}, {saved("ModelNumber"), saved("Manufacturer"), saved("Description"), saved("SerialNumber")})
                    ' An asset added without the tracking file is not marked as needing
                    ' calibration.
                    Assert.False(CBool(saved("IsCalRequired")))

                    ' Edit: without MetTeam the listed columns are editable in the grid.
                    WithAssetSettings(False, Sub() AssetUtility(program, Sub(f)
                                              Dim grid = Ctl(Of DataGridView)(f, "dgvAssets")
                                              Dim row = grid.Rows.Cast(Of DataGridViewRow).Single(Function(r) CStr(r.Cells("AssetNumber").Value) = typed)
                                              Assert.False(row.Cells("Description").ReadOnly)
                                              row.Cells("Description").Value = "Power meter, bench 2"
                                              ' The row edit is committed as when Save & Exit takes the focus from the grid.
                                              grid.EndEdit()
                                              CType(grid.DataSource, BindingSource).EndEdit()
                                              Handle(f, "btnAccept_Click")
                                          End Sub))
                    Assert.Equal("Power meter, bench 2", StationAsset(typed).Single()("Description"))

                    ' With MetTeam: assets looked up by their numbers, and Refresh All for the rest.
                    WithAssetSettings(True, Sub() AssetUtility(program, Sub(f)
                                                                            ' The tracked and picked numbers are new, so they
                                                                            ' are looked up in the file. The typed asset is
                                                                            ' already listed and is changed only by the refresh.
                                                                            For Each a In {tracked}.Concat(picked)
                                                                                Ctl(Of TextBox)(f, "txtAsset").Text = a
                                                                                Handle(f, "btnAdd_Click")
                                                                            Next
                                                                            ' Refresh All reads every listed asset back from the
                                                                            ' file, so the typed asset picks up the file's
                                                                            ' description, serial, calibration flag and due
                                                                            ' date.
                                                                            Handle(f, "btnRefresh_Click")
                                                                            Handle(f, "btnAccept_Click")
                                                                        End Sub))
                    saved = StationAsset(tracked).Single()
                    Assert.Equal({"Maker", "MG3692C", "Synthesizer", "SN77"}, {saved("Manufacturer"), saved("ModelNumber"), saved("Description"), saved("SerialNumber")})
                    Assert.True(CBool(saved("IsCalRequired")))
                    Assert.Equal(due, CDate(saved("CalDueDate")))
                    saved = StationAsset(typed).Single()
                    Assert.Equal({"Power meter (MetTeam)", "PM5"}, {saved("Description"), saved("SerialNumber")})
                    Assert.True(CBool(saved("IsCalRequired")))
                    Assert.Equal(due.AddDays(30), CDate(saved("CalDueDate")))
                    ' No box opened while these assets were added and refreshed.
                    Assert.Empty(boxes.Texts)

                    ' Remove: the typed number, then two rows selected in the grid. Answered No, every
                    ' asset stays; confirmed, exactly those three leave the grid and, saved, the file.
                    Dim before = StationAsset().Select(Function(r) CStr(r("AssetNumber"))).ToArray()
                    ' First pass answers No, second answers Yes. Each pass opens a fresh utility.
                    For Each reply In {DialogResult.No, DialogResult.Yes}
                        boxes.Reply = reply
                        Dim shown As String() = Nothing
                        WithAssetSettings(True, Sub() AssetUtility(program, Sub(f)
                                                  Dim grid = Ctl(Of DataGridView)(f, "dgvAssets")
                                                  Ctl(Of TextBox)(f, "txtAsset").Text = tracked
                                                  Handle(f, "btnRemove_Click")
                                                  grid.ClearSelection() ' as a click on the first picked row
                                                  For Each r In grid.Rows.Cast(Of DataGridViewRow)().Where(Function(x) picked.Contains(CStr(x.Cells("AssetNumber").Value)))
                                                      r.Selected = True
                                                  Next
                                                  Handle(f, "btnRemove_Click")
                                                  ' The grid is read before Accept so that what it
                                                  ' showed can be compared with what was saved.
                                                  shown = grid.Rows.Cast(Of DataGridViewRow)().Select(Function(x) CStr(x.Cells("AssetNumber").Value)).ToArray()
                                                  Handle(f, "btnAccept_Click")
                                              End Sub))
                        ' For No, every asset is expected to remain. For Yes, the three removed
                        ' numbers are expected to be gone. Both sides are sorted because order is
                        ' not part of the check.
                        Dim kept = If(reply = DialogResult.No, before, before.Except({tracked}.Concat(picked))).OrderBy(Function(a) a)
                        Assert.Equal(kept, shown.OrderBy(Function(a) a))
                        Assert.Equal(kept, StationAsset().Select(Function(r) CStr(r("AssetNumber"))).OrderBy(Function(a) a))
                    Next
                    ' Each pass asks twice: once for the typed number and once for both selected
                    ' rows together. So texts 0 and 2 name the tracked asset, and texts 1 and 3
                    ' name both picked assets.
                    Assert.Equal(4, boxes.Texts.Count)
                    For i = 0 To 2 Step 2
                        Assert.Contains("Asset Number: " & tracked, boxes.Texts(i))
                        Assert.All(picked, Sub(a) Assert.Contains("Asset Number: " & a, boxes.Texts(i + 1)))
                    Next
                End Sub)
        Finally
            ' The program's own delete clears the test's assets from the station file.
            Dim all = {typed, tracked}.Concat(picked).ToArray()
            ' Runs whether or not the job failed, then checks that none of the four numbers
            ' remains in the station file.
            DeleteLocalAssets(all)
            Assert.All(all, Sub(a) Assert.Empty(StationAsset(a)))
        End Try
        End Using
    End Sub

    ''' <summary>A step that fills the open or save file dialog (any thread) with the file and presses Open or Save.</summary>
    Friend Shared Function ChooseFile(file As String) As Func(Of Boolean)
        Return Function()
                   ' The file dialog is found by its form type name, DialogForm, and must be
                   ' visible.
                   Dim d = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.GetType().Name = "DialogForm" AndAlso f.Visible)
                   If d Is Nothing Then Return False
                   d.Invoke(Sub()
                                Dim all As New List(Of Control)
                                Dim walk As Action(Of Control) = Sub(c)
                                                                     all.Add(c)
                                                                     For Each k As Control In c.Controls
                                                                         walk(k)
                                                                     Next
                                                                 End Sub
                                walk(d)
                                ' The file name box is the plain ComboBox, not a subclass, placed
                                ' directly on the dialog with empty text. These three conditions
                                ' leave out the dialog's other combo boxes.
                                Dim name = all.OfType(Of ComboBox)().First(Function(c) c.Parent Is d AndAlso c.GetType() Is GetType(ComboBox) AndAlso c.Text = "")
                                name.Text = file
                                ' Clicks the first button labelled Open or Save once the mnemonic
                                ' ampersand is removed.
                                all.OfType(Of Button)().First(Function(b) {"Open", "Save"}.Contains(b.Text.Replace("&", ""))).PerformClick()
                            End Sub)
                   ' A dialog of another thread (a test library's) is let close before this thread paints
                   ' again: Mono's X11 driver has crashed with both threads drawing at once.
                   If d.InvokeRequired Then Threading.SpinWait.SpinUntil(Function() Not d.IsHandleCreated, 5000)
                   Return True
               End Function
    End Function

    <Fact>
    Public Sub CharacterizationUtility_CharacterizesThroughTheTestLibraryShowsDataAndSynchronizes()
        ' The model is built from the asset number, so the test's model cannot match any other
        ' model.
        Dim asset = NewAssetNumber(), model = "PS-" & asset
        Using boxes As New MessageBoxes()
            RunningProgram.Run(
                Sub(program)
                    ' The station's characterized asset, and the network characterization file.
                    Dim station As New Transaction(GeStationDataMdbPath())
                    ' A second sensor of the model, for a cal-factor file laid out as the import documents.
                    Dim documented = NewAssetNumber()
                    ' Both assets share the model, are marked characterized and need no
                    ' calibration. AddRow's return values, the new AssetIDs, are kept for the
                    ' cleanup at the end.
                    Dim assetIDs = {asset, documented}.Select(Function(a) AddRow(station, "Assets", "AssetID", "AssetNumber", a, "ModelNumber", model, "Manufacturer", "Maker",
                                         "Description", "Power sensor", "SerialNumber", "S1", "IsCalRequired", False, "IsCharacterized", True,
                                         "RemoteInterfaceType", "None", "CertificateType", CertNameNone())).ToArray()
                    Dim network As New DataSet
                    Dim info = network.Tables.Add("CharDataInfo")
                    ' The characterization file's info table: an auto-incremented, unique InfoID
                    ' plus the asset, model and date.
                    info.Columns.Add("InfoID", GetType(Integer)).AutoIncrement = True
                    info.Columns("InfoID").Unique = True
                    info.Columns.Add("AssetNumber", GetType(String)).MaxLength = 16
                    info.Columns.Add("ModelNumber", GetType(String)).MaxLength = 20
                    info.Columns.Add("DateCharacterized", GetType(DateTime))
                    ' CharData has the station file's columns.
                    Dim data As New DataTable
                    ' NULL=NULL is never true in SQL, so no rows come back. With KeyInfo the table
                    ' still receives the station CharData columns and key, giving an empty copy of
                    ' the schema.
                    station.QueryRecordFromTable(data, "SELECT * FROM CharData WHERE NULL=NULL", CommandBehavior.KeyInfo)
                    data.TableName = "CharData"
                    network.Tables.Add(data)
                    Dim networkFile = Path.Combine(GetDirAllAssetsFromSettings(), "Characterization.mdb")
                    Directory.CreateDirectory(GetDirAllAssetsFromSettings())
                    Assert.True(New Builder().CreateAccessDBFromDataset(network, networkFile))

                    ' The DESIGN test named after the model: the common test library's Characterization, importing a
                    ' sensor cal-factor file.
                    Dim db = CType(RunningProgram.FieldOf(program.Form.GetAdapter(), "trans"), Transaction)
                    ' These rows link the DESIGN model through Specifications and ModelSpecsJoin
                    ' to a test whose library, class and method name the code to run, plus one
                    ' setup for that test.
                    Dim modelID = AddRow(db, "Models", "ModelID", "ModelDescription", "DESIGN")
                    Dim groupID = AddRow(db, "TestGroup", "GroupID", "GroupDescription", "Characterization")
                    Dim testID = AddRow(db, "Tests", "TestID", "Test", model, "Measurement", "Cal factor", "GroupID", CInt(groupID),
                                        "TestListModID", 1, "TestFlowID", 1, "ResultTypeID", 1,
                                        "LibraryName", "Rendalor.TestLibrary.BenchtopVNACommonTestLibrary.dll",
                                        "ClassName", "Rendalor.TestLibrary.BenchtopVNACommonTestLibrary.Characterization",
                                        "MethodName", "ImportSensorCharacterizationFile_HP")
                    Dim specsID = AddRow(db, "Specifications", "SpecsID", "TestID", CInt(testID))
                    AddRow(db, "ModelSpecsJoin", Nothing, "ModelID", CInt(modelID), "SpecsID", CInt(specsID), "ProductionTest", True, "ProductionSequence", 1)
                    Dim setupID = AddRow(db, "TestSetup", "SetupID", "SetupDescription", "Sensor on the bench", "Equipment", "")
                    AddRow(db, "TestSetupJoin", Nothing, "TestID", CInt(testID), "SetupID", CInt(setupID), "SetupSequence", 1)

                    ' Characterize the asset with its file (named by its number), then View Data: the rows shown.
                    Dim characterize As Func(Of String, String, DataTable) =
                        Function(a, content)
                            ' The file is named after the asset number and placed in the assets
                            ' directory. ChooseFile later hands this path to the file dialog.
                            Dim csv = Path.Combine(GetDirAllAssetsFromSettings(), a & ".csv")
                            IO.File.WriteAllText(csv, content)
                            Dim viewed As DataTable = Nothing
                            Using s As New Script(
                                OnWindow(Of frmCharacterizationUtility)(
                                    Sub(f)
                                        Dim list = Ctl(Of ListBox)(f, "lstAssets")
                                        list.SelectedItem = a
                                        ' An undated label shows the asset has no characterization
                                        ' yet.
                                        Assert.Equal("Date Characterized:  --/--/----", Ctl(Of Label)(f, "Label3").Text)
                                        ' Characterize opens a file dialog, which the next step,
                                        ' ChooseFile, answers.
                                        Handle(f, "btnCharacterize_Click")
                                    End Sub),
                                ChooseFile(csv),
                                OnWindow(Of frmCharacterizationUtility)(
                                    Sub(f)
                                        ' The run ends when Characterize shows again; then View Data.
                                        Dim wait = Stopwatch.StartNew()
                                        ' DoEvents keeps the utility responsive while this step
                                        ' holds the tick. After 60 s the loop gives up silently
                                        ' and View Data is tried anyway.
                                        While Not Ctl(Of Button)(f, "btnCharacterize").Visible AndAlso wait.Elapsed.TotalSeconds < 60
                                            Application.DoEvents()
                                            Threading.Thread.Sleep(20)
                                        End While
                                        ' A nested script whose step waits for the viewer titled
                                        ' "Characterization: " plus the asset number, takes its
                                        ' grid's DataTable and closes the viewer.
                                        Using viewer As New Script(Function()
                                                                       Dim v = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(x) x.Text = "Characterization: " & a)
                                                                       If v Is Nothing OrElse Not v.Visible Then Return False
                                                                       viewed = CType(v.Controls.OfType(Of DataGridView)().Single().DataSource, DataTable)
                                                                       v.Close()
                                                                       Return True
                                                                   End Function)
                                            Handle(f, "btnViewData_Click")
                                        End Using
                                        ' Closing the utility ends its modal loop, so the menu
                                        ' call below returns.
                                        f.Close()
                                    End Sub))
                                ' Returns only after the utility has closed. All three steps run
                                ' inside its modal loop.
                                program.Invoke("CharUtilityToolStripMenuItem_Click", Nothing, EventArgs.Empty)
                            End Using
                            Return viewed
                        End Function

                    ' Frequencies are given in GHz under a header and are expected back in Hz, so
                    ' 1 becomes 1e9.
                    Dim shown = characterize(asset, "GHz,CF" & vbLf & "1,98.5" & vbLf & "2,97.25" & vbLf & "3,96.0" & vbLf)
                    Assert.Contains("Completed characterizing '" & asset & "'", String.Join(vbLf, boxes.Texts))

                    ' The local data the test library wrote, as View Data showed it.
                    Assert.Equal({1000000000.0, 2000000000.0, 3000000000.0}, shown.Rows.Cast(Of DataRow).Select(Function(r) CDbl(r("Frequency"))).OrderBy(Function(x) x).ToArray())
                    ' Synchronized after the dialog: the network file now holds the asset's info and data.
                    Dim remote As New Transaction(networkFile)
                    Dim remoteInfo As New DataTable, remoteData As New DataTable
                    remote.QueryRecordFromTable(remoteInfo, "SELECT * FROM CharDataInfo")
                    remote.QueryRecordFromTable(remoteData, "SELECT * FROM CharData")
                    ' Single requires exactly one uploaded info row for the asset. Its InfoID then
                    ' links the three data rows, one per CSV data line.
                    Dim uploaded = remoteInfo.Select("AssetNumber = '" & asset & "'").Single()
                    Assert.Equal(model, uploaded("ModelNumber"))
                    Assert.Equal(3, remoteData.Select("InfoID = " & uploaded("InfoID").ToString()).Length)

                    ' The documented layout: no header, row 0 the 1 GHz reference factor, the table after it.
                    ' The table is 2 and 3 GHz, and the reference factor is kept on its first row.
                    shown = characterize(documented, "1,100" & vbLf & "2,98.5" & vbLf & "3,97.25" & vbLf)
                    Assert.Contains("Completed characterizing '" & documented & "'", String.Join(vbLf, boxes.Texts))
                    Dim rows = shown.Rows.Cast(Of DataRow).OrderBy(Function(r) CDbl(r("Frequency"))).ToArray()
                    Assert.Equal({2000000000.0, 3000000000.0}, rows.Select(Function(r) CDbl(r("Frequency"))).ToArray())
                    Assert.Equal({98.5, 97.25}, rows.Select(Function(r) CDbl(r("Magnitude"))).ToArray())
                    ' The 1 GHz reference value, 100, is stored in CalibrationFactor on the first
                    ' table row (2 GHz), and the next row holds DBNull there.
                    Assert.Equal(100.0, CDbl(rows(0)("CalibrationFactor")))
                    Assert.True(IsDBNull(rows(1)("CalibrationFactor")))

                    ' The station file as it was: the program's own deletes.
                    Dim localInfo As New DataTable
                    station.QueryRecordFromTable(localInfo, "SELECT * FROM CharDataInfo")
                    Dim charTrans = GetType(frmCharacterizationUtility).GetNestedType("CharacterizationTransaction", RunningProgram.Any)
                    Dim charLocal = Activator.CreateInstance(charTrans, GeStationDataMdbPath())
                    ' Finds the info rows of both test assets by the AssetIDs returned earlier and
                    ' deletes their data through the utility's own class. The assets themselves
                    ' are deleted afterwards.
                    For Each r In localInfo.Select("AssetID IN (" & String.Join(",", assetIDs) & ")")
                        charTrans.GetMethod("DeleteDataAndInfo").Invoke(charLocal, {CLng(r("InfoID"))})
                    Next
                    DeleteLocalAssets(asset, documented)
                End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub SelectEquipment_AsksWhichAssetWhenMoreAreFreeThanTheSetupNeeds()
        Dim first = NewAssetNumber(), second = NewAssetNumber(), model = "SG-" & first
        Using boxes As New MessageBoxes()
            RunningProgram.Run(
                Sub(program)
                    ' Load's last step after the user interface: the USB busy light (its stand-in).
                    program.SetField("busylight", Activator.CreateInstance(GetType(frmMain).GetField("busylight", RunningProgram.Any).FieldType))
                    Dim station As New Transaction(GeStationDataMdbPath())
                    ' Two free assets of one model, while the request below asks for that model
                    ' once, so the program must ask which asset to use.
                    For Each a In {first, second}
                        AddRow(station, "Assets", Nothing, "AssetNumber", a, "ModelNumber", model, "Manufacturer", "Maker", "Description", "Signal generator",
                               "SerialNumber", a, "IsCalRequired", False, "IsCharacterized", False, "RemoteInterfaceType", "None", "CertificateType", CertNameNone())
                    Next
                    Try
                        Dim manager = CType(program.Field("stationMgr"), StationManager)
                        Dim allocated As Dictionary(Of Long, List(Of List(Of Object))) = Nothing
                        Dim reason As String = ""
                        Dim listed As String() = Nothing
                        Using s As New Script(OnWindow(Of frmSelectEquipment)(
                            Sub(d)
                                ' The model's checked list is found by the model name inside the
                                ' extra-assets group box.
                                Dim choices = CType(Ctl(Of GroupBox)(d, "grpExtraAssets").Controls(model), CheckedListBox)
                                listed = choices.Items.Cast(Of String).ToArray()
                                ' None ticked: the count rule keeps the dialog open.
                                Handle(d, "btnAccept_Click")
                                Assert.True(d.Visible)
                                choices.SetItemChecked(Array.IndexOf(listed, second), True)
                                Handle(d, "btnAccept_Click")
                            End Sub))
                            ' AllocateAssets runs on this thread and opens frmSelectEquipment
                            ' modally. The script answers it. On failure the reason is shown as
                            ' the assertion message.
                            Assert.True(manager.AllocateAssets(New Dictionary(Of Long, String) From {{7, model}}, allocated, reason), reason)
                        End Using
                        ' OrderBy on a Boolean key puts False first, so first sorts ahead of
                        ' second whatever order the dialog listed them in.
                        Assert.Equal({first, second}, listed.OrderBy(Function(a) a <> first).ToArray())
                        ' Exactly one box opened: the one telling how many assets to select.
                        Assert.Contains("Select 1 asset numbers from equipment model '" & model & "'", boxes.Texts.Single())
                        ' The single allocated entry for the request holds the asset number at
                        ' index 3.
                        Assert.Equal(second, allocated(7).Single()(3))
                        Assert.True(manager.IsAssetInUse(second))
                        Assert.False(manager.IsAssetInUse(first))
                        ' Releasing returns both assets to the free pool for later tests.
                        manager.ReleaseAssets()
                    Finally
                        DeleteLocalAssets(first, second)
                    End Try
                End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub AllocateAssets_RefusesAGroupWhoseTrackingExpressionNeedsMoreAssetsThanItHas()
        Dim asset = NewAssetNumber(), group = "GRP-" & asset
        RunningProgram.Run(
            Sub(program)
                AddRow(New Transaction(GeStationDataMdbPath()), "Assets", Nothing, "AssetNumber", asset, "ModelNumber", "SG-" & asset, "AssetGroup", group, "Manufacturer", "Maker",
                       "Description", "Signal generator", "SerialNumber", asset, "IsCalRequired", False, "IsCharacterized", False, "RemoteInterfaceType", "None", "CertificateType", CertNameNone())
                Dim manager = CType(program.Field("stationMgr"), StationManager)
                ' The group's tracking expression (from the AssetGroups table) needs two of its assets; the station has one.
                CType(RunningProgram.FieldOf(manager, "assetGroups"), Dictionary(Of String, String))(group) = "SG1;SG2"
                Try
                    Dim allocated As Dictionary(Of Long, List(Of List(Of Object))) = Nothing
                    Dim reason As String = ""
                    ' The allocation is refused, and the one asset the group has is left free.
                    Assert.False(manager.AllocateAssets(New Dictionary(Of Long, String) From {{7, group}}, allocated, reason))
                    Assert.False(manager.IsAssetInUse(asset))
                Finally
                    manager.ReleaseAssets()
                    DeleteLocalAssets(asset)
                End Try
            End Sub)
    End Sub

    <Fact>
    Public Sub AllocateAssets_AllocatesAnAssetOfInterfaceOtherThatHasNoAddress()
        Dim asset = NewAssetNumber(), model = "FX-" & asset
        RunningProgram.Run(
            Sub(program)
                AddRow(New Transaction(GeStationDataMdbPath()), "Assets", Nothing, "AssetNumber", asset, "ModelNumber", model, "Manufacturer", "Maker",
                       "Description", "Fixture", "SerialNumber", asset, "IsCalRequired", False, "IsCharacterized", False, "RemoteInterfaceType", "Other", "CertificateType", CertNameNone())
                Dim manager = CType(program.Field("stationMgr"), StationManager)
                Try
                    Dim allocated As Dictionary(Of Long, List(Of List(Of Object))) = Nothing
                    Dim reason As String = ""
                    Assert.True(manager.AllocateAssets(New Dictionary(Of Long, String) From {{7, model}}, allocated, reason), reason)
                    ' An "Other" interface with no address does not stop allocation. The asset
                    ' number is again at index 3.
                    Assert.Equal(asset, allocated(7).Single()(3))
                Finally
                    manager.ReleaseAssets()
                    DeleteLocalAssets(asset)
                End Try
            End Sub)
    End Sub

    <Fact>
    Public Sub AllocateAssets_WithAssetTrackingUnderAHijriDateFormatRefusesAnAssetPastItsCalibration()
        Dim asset = NewAssetNumber(), model = "SG-" & asset
        RunningProgram.Run(
            Sub(program)
                AddRow(New Transaction(GeStationDataMdbPath()), "Assets", Nothing, "AssetNumber", asset, "ModelNumber", model, "Manufacturer", "Maker", "Description", "Signal generator",
                       "SerialNumber", asset, "IsCalRequired", True, "IsCharacterized", False, "CalDueDate", Date.Today.AddDays(-1), "RemoteInterfaceType", "None", "CertificateType", CertNameNone())
                Dim manager = CType(program.Field("stationMgr"), StationManager)
                ' The application mode and the thread culture are saved so the Finally can restore
                ' both.
                Dim mode = appMode, culture = Threading.Thread.CurrentThread.CurrentCulture
                ' A station in normal mode whose regional format writes today in the Hijri calendar, year first.
                Dim regional = New Globalization.CultureInfo("ar-SA")
                regional.DateTimeFormat.ShortDatePattern = "yyyy/MM/dd"
                appMode = Services.ApplicationModeEnum.Normal
                Threading.Thread.CurrentThread.CurrentCulture = regional
                Try
                    Dim allocated As Dictionary(Of Long, List(Of List(Of Object))) = Nothing
                    Dim reason As String = ""
                    ' Asset tracking is on, so calibration due dates are checked. The due date was
                    ' yesterday, so allocation must fail.
                    WithAssetSettings(False, Sub() Assert.False(manager.AllocateAssets(New Dictionary(Of Long, String) From {{7, model}}, allocated, reason)), assetTracking:=True)
                    Assert.False(manager.IsAssetInUse(asset))
                Finally
                    Threading.Thread.CurrentThread.CurrentCulture = culture
                    appMode = mode
                    manager.ReleaseAssets()
                    DeleteLocalAssets(asset)
                End Try
            End Sub)
    End Sub

    <Fact>
    Public Sub AssetUtility_ImportsVerificationKitDataOnce()
        Dim sn = NewAssetNumber()
        ' The kit file goes in a temporary folder named after the number, so runs do not collide.
        Dim ini = Path.Combine(Path.GetTempPath(), "VerKit-" & sn, "VerKitInfo.ini")
        Directory.CreateDirectory(Path.GetDirectoryName(ini))
        ' The kit's serial is sn, the offset's is sn plus A and the airline's is sn plus B. These
        ' become the asset numbers read back below.
        IO.File.WriteAllLines(ini, {"[Kit]", "KitSerNO=" & sn, "connectorType=N", "kitModel=3663",
                                    "20dBOffsetModel=42N50-20", "20dBOffsetSerNo=" & sn & "A",
                                    "AirlineModelNumber=SC7", "AirlineSerNO=" & sn & "B"})
        Using boxes As New MessageBoxes()
            RunningProgram.Run(
                Sub(program)
                    Dim import As Action(Of frmAssetUtility) =
                        Sub(f)
                            ' The kit dialog's script starts inside the utility's step, before
                            ' btnImportKit opens the dialog. Its own step then starts a third
                            ' script for the file dialog.
                            Using kitDialog As New Script(OnWindow(Of frmVNAKitData)(
                                Sub(d)
                                    Using browse As New Script(ChooseFile(ini))
                                        Handle(d, "btnBrowse_Click")
                                    End Using
                                    d.btnOK.PerformClick()
                                End Sub))
                                Handle(f, "btnImportKit_Click")
                            End Using
                        End Sub
                    ' Imported twice: the second time every kit item is already listed.
                    WithAssetSettings(False, Sub() AssetUtility(program, Sub(f)
                                                                             import(f)
                                                                             ' A second import of the same file must not add
                                                                             ' duplicates. Single on each number below checks
                                                                             ' this.
                                                                             import(f)
                                                                             Handle(f, "btnAccept_Click")
                                                                         End Sub))
                    Dim kit = StationAsset(sn).Single(), offset = StationAsset(sn & "A").Single(), airline = StationAsset(sn & "B").Single()
                    Assert.Equal({"3663", "N Verification Kit", "Rendalor"}, {kit("ModelNumber"), kit("Description"), kit("Manufacturer")})
                    Assert.Equal({"42N50-20", "20 dB Offset"}, {offset("ModelNumber"), offset("Description")})
                    Assert.Equal({"SC7", "Airline", sn & "B"}, {airline("ModelNumber"), airline("Description"), airline("SerialNumber")})
                    ' Each box text is searched from "Verification kit", and the 43 characters
                    ' taken there are compared. There are two boxes, one per import. If the phrase
                    ' is missing, IndexOf gives -1 and Substring throws.
                    Assert.Equal({"Verification kit assets import is complete.", "Verification kit assets import is complete."}, boxes.Texts.Select(Function(t) t.Substring(t.IndexOf("Verification kit"), 43)))

                    DeleteLocalAssets(sn, sn & "A", sn & "B")
                    Directory.Delete(Path.GetDirectoryName(ini), True)
                End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub StartChecks_ReportExpiredAndExpiringCalibrationsAndCharacterizations()
        Dim tag = NewAssetNumber()
        ' Seven assets made from one tag. Their suffixes mark the case each one covers in the
        ' lists below.
        Dim names = {"E", "W", "F", "N", "C0", "C175", "C10"}.Select(Function(n) tag & n).ToArray()
        RunningProgram.Run(
            Sub(program)
                Dim station As New Transaction(GeStationDataMdbPath())
                Dim ids As New Dictionary(Of String, Long)
                ' Calibration: expired yesterday, due in 3 days, due in 10 days, past but not required.
                For Each a In {New Object() {names(0), True, -1}, New Object() {names(1), True, 3}, New Object() {names(2), True, 10}, New Object() {names(3), False, -30},
                               New Object() {names(4), False, 30}, New Object() {names(5), False, 30}, New Object() {names(6), False, 30}}
                    ids(CStr(a(0))) = AddRow(station, "Assets", "AssetID", "AssetNumber", a(0), "ModelNumber", "M" & a(0), "Manufacturer", "Maker", "SerialNumber", "1",
                                             "IsCalRequired", a(1), "IsCharacterized", CStr(a(0)).Contains(tag & "C"), "CalDueDate", Date.Today.AddDays(CInt(a(2))),
                                             "RemoteInterfaceType", "None", "CertificateType", CertNameNone())
                Next
                ' Characterization: never, 175 days ago, 10 days ago.
                AddRow(station, "CharDataInfo", Nothing, "AssetID", CInt(ids(names(5))), "DateCharacterized", Date.Now.AddDays(-175))
                AddRow(station, "CharDataInfo", Nothing, "AssetID", CInt(ids(names(6))), "DateCharacterized", Date.Now.AddDays(-10))
                Try
                    ' VerifyAssetInformation writes its findings into the activity log of the
                    ' DeviceStatus1 control.
                    program.Invoke("VerifyAssetInformation")
                    Dim log = CType(RunningProgram.FieldOf(program.Field("DeviceStatus1"), "rtbActivityLog"), RichTextBox).Text
                    ' Each listed asset under the heading that last precedes it.
                    Dim found As New Dictionary(Of String, String), heading = ""
                    For Each line In log.Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries)
                        ' A line without a leading tab is a heading. Tab-indented lines list
                        ' assets.
                        If Not line.StartsWith(vbTab) Then heading = line : Continue For
                        ' Matching the name followed by a colon counts only a whole asset name,
                        ' not a longer name that starts the same.
                        For Each n In names.Where(Function(x) line.Contains(x & ":"))
                            found(n) = heading
                        Next
                    Next
                    ' Only E, W, C0 and C175 are listed. F is due in 10 days, N is past due but
                    ' not required, and C10 was characterized 10 days ago. Keys are ordered by
                    ' their position in names.
                    Assert.Equal({names(0), names(1), names(4), names(5)}, found.Keys.OrderBy(Function(n) Array.IndexOf(names, n)).ToArray())
                    Assert.EndsWith("The following assets' calibrations have expired:", found(names(0)))
                    Assert.EndsWith("The following assets' calibrations will expire this week:", found(names(1)))
                    Assert.Contains("missing or have expired", found(names(4)))
                    Assert.Contains("characterization tables for the following assets will expire this week", found(names(5)))
                Finally
                    Dim infos As New DataTable
                    station.QueryRecordFromTable(infos, "SELECT * FROM CharDataInfo")
                    Dim charTrans = GetType(frmCharacterizationUtility).GetNestedType("CharacterizationTransaction", RunningProgram.Any)
                    ' Deletes the characterization rows of this test's assets, found by the
                    ' AssetIDs kept in ids.
                    For Each r In infos.Rows.Cast(Of DataRow).Where(Function(x) ids.ContainsValue(CLng(x("AssetID"))))
                        charTrans.GetMethod("DeleteDataAndInfo").Invoke(Activator.CreateInstance(charTrans, GeStationDataMdbPath()), {CLng(r("InfoID"))})
                    Next
                    DeleteLocalAssets(names)
                End Try
            End Sub)
    End Sub

    <Fact>
    Public Sub AssetUtility_WithAssetTrackingSavesTheNewAssetAtThisStationInTheNetworkFile()
        Dim asset = NewAssetNumber()
        MakeMETrack({New Object() {asset, "Maker", "MG3692C", "Synthesizer", "SN9", "1: REQUIRED", Date.Today.AddDays(60)}})
        Using boxes As New MessageBoxes()
            Try
                RunningProgram.Run(
                    Sub(program)
                        ' The network asset file: Assets as on the station, where each asset is, and the groups.
                        Dim network As New DataSet
                        Dim assets As New DataTable
                        ' The NULL=NULL query gives the station Assets schema with no rows.
                        Call New Transaction(GeStationDataMdbPath()).QueryRecordFromTable(assets, "SELECT * FROM Assets WHERE NULL=NULL", CommandBehavior.KeyInfo)
                        assets.TableName = "Assets"
                        network.Tables.Add(assets)
                        Dim locations = network.Tables.Add("Locations")
                        locations.Columns.Add("LocationID", GetType(Integer)).AutoIncrement = True
                        locations.Columns("LocationID").Unique = True
                        locations.Columns.Add("LocationDescription", GetType(String)).MaxLength = 50
                        Dim links = network.Tables.Add("AssetLocation")
                        For Each c In {"AssetID", "Location", "PrevLocation"}
                            links.Columns.Add(c, GetType(Integer))
                        Next
                        network.Tables.Add("Groups").Columns.Add("GroupName", GetType(String)).MaxLength = 20
                        Directory.CreateDirectory(GetDirAllAssetsFromSettings())
                        Assert.True(New Builder().CreateAccessDBFromDataset(network, GetAllAssetsMdbPath()))
                        Dim allAssets As New Transaction(GetAllAssetsMdbPath())
                        ' One group is added. The grid's Group dropdown is then expected to list a
                        ' blank entry followed by it.
                        AddRow(allAssets, "Groups", Nothing, "GroupName", "Sources")

                        Dim groups As String() = Nothing
                        WithAssetSettings(True, Sub() AssetUtility(program, Sub(f)
                                                                                groups = CType(Ctl(Of DataGridView)(f, "dgvAssets").Columns("Group"), DataGridViewComboBoxColumn).Items.Cast(Of String).ToArray()
                                                                                Ctl(Of TextBox)(f, "txtAsset").Text = asset
                                                                                Handle(f, "btnAdd_Click")
                                                                                Handle(f, "btnAccept_Click")
                                                                            End Sub), assetTracking:=True)
                        Assert.Empty(boxes.Texts)
                        Assert.Equal({" ", "Sources"}, groups)
                        Dim found As New DataTable
                        ' Joins each asset link to its asset number and its location's
                        ' description, together with the previous location.
                        allAssets.QueryRecordFromTable(found, "SELECT Assets.AssetNumber AS AssetNumber, Locations.LocationDescription AS Station, AssetLocation.PrevLocation AS Prev FROM (Assets INNER JOIN AssetLocation ON Assets.AssetID = AssetLocation.AssetID) INNER JOIN Locations ON Locations.LocationID = AssetLocation.Location")
                        Dim link = found.Rows.Cast(Of DataRow).Single()
                        ' Prev is compared as a string because the column is an integer.
                        Assert.Equal({asset, "STATION-1", "0"}, {link("AssetNumber"), link("Station"), link("Prev").ToString()})
                        ' The asset is also saved in the station file.
                        Assert.Single(StationAsset(asset))
                    End Sub)
            Finally
                DeleteLocalAssets(asset)
            End Try
        End Using
    End Sub

End Class
